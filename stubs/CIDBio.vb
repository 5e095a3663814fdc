' Stand-in for the iDBio desktop reader's SDK (ControliD.CIDBio), which can't be had here, as the
' reader itself is missing. The finger on the reader is the image that REPIDX_DEDO names; with none
' set, no reader is connected.
Namespace ControliD

    Public Enum RetCode
        Success = 0
        ErrorNoDevice = 1
        ErrorNotInitialized = 2
        ErrorNoFinger = 3
        ErrorMergeFailed = 4
    End Enum

    Public Class CIDBio

        Private Shared s_iniciado As Boolean

        Public Shared Function Init() As RetCode
            Dim dados As Byte() = Nothing
            s_iniciado = ImagemDedo.LerImagem(dados, 0, 0)
            Return If(s_iniciado, RetCode.Success, RetCode.ErrorNoDevice)
        End Function

        Public Shared Function Terminate() As RetCode
            s_iniciado = False
            Return RetCode.Success
        End Function

        Public Function DeleteAllTemplates() As RetCode
            Return If(s_iniciado, RetCode.Success, RetCode.ErrorNotInitialized)
        End Function

        ''' <summary>
        ''' Reads the finger's image and gives it with its template (Base64) and quality.
        ''' </summary>
        Public Function CaptureImageAndTemplate(ByRef template As String, ByRef imagem As Byte(), ByRef largura As UInteger,
                                                ByRef altura As UInteger, ByRef qualidade As Integer) As RetCode
            If Not s_iniciado Then Return RetCode.ErrorNotInitialized
            Dim l, a As Integer
            Dim bytesTemplate As Byte() = Nothing
            If Not ImagemDedo.LerImagem(imagem, l, a) Then Return RetCode.ErrorNoDevice
            largura = CUInt(l)
            altura = CUInt(a)
            If Not ImagemDedo.ExtrairTemplate(imagem, l, a, bytesTemplate, qualidade) Then Return RetCode.ErrorNoFinger
            template = Convert.ToBase64String(bytesTemplate)
            Return RetCode.Success
        End Function

        Public Function MergeTemplates(ByVal template1 As String, ByVal template2 As String, ByVal template3 As String, ByRef juntado As String) As RetCode
            Dim bytes As Byte() = Nothing
            If Not ImagemDedo.JuntarTemplates({Convert.FromBase64String(template1), Convert.FromBase64String(template2), Convert.FromBase64String(template3)}, bytes) Then
                Return RetCode.ErrorMergeFailed
            End If
            juntado = Convert.ToBase64String(bytes)
            Return RetCode.Success
        End Function

    End Class

End Namespace
