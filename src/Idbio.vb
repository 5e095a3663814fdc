' Wraps a fingerprint reader through the ControliD CIDBio library: it captures an image with its
' template, turns raw grayscale buffers into bitmaps, and merges three templates into one.
' CapturarDigital initializes the library, clears its stored templates, and then captures through
' BuscarImagem into an ImagemDigital record. Nothing in the capture path calls Terminate, so
' FinalizarScanner has to be called afterwards. VerificarDispositivoConectado only probes for the
' device: it initializes and terminates straight away.
Imports ControliD

Public Class Idbio

    Private m_idbio As New CIDBio()

    Public Function MergeTemplates(ByVal template1 As Byte(), ByVal template2 As Byte(), ByVal template3 As Byte(), ByRef mergedTemplate As Byte()) As Boolean
        Dim base64Template1 As String = Convert.ToBase64String(template1)
        Dim base64Template2 As String = Convert.ToBase64String(template2)
        Dim base64Template3 As String = Convert.ToBase64String(template3)
        Dim templateUnido As String = String.Empty
        Dim code As RetCode = Me.m_idbio.MergeTemplates(base64Template1, base64Template2, base64Template3, templateUnido)
        ' mergedTemplate is filled from whatever string the library returned, before the return
        ' code is checked.
        mergedTemplate = Convert.FromBase64String(templateUnido)
        If code = RetCode.Success Then
            Return True
        End If
        Return False
    End Function

    Public Function CapturarDigital(ByRef digital As Idbio.ImagemDigital) As Boolean
        digital = Nothing
        ' If Init fails, digital stays Nothing, and the caller must not read its fields.
        If IniciarScanner() = False Then Return False

        digital = BuscarImagem()

        ' Success is judged only by whether an image buffer came back, not by the retorno code.
        Return digital.imageBuf IsNot Nothing
    End Function

    Public Function VerificarDispositivoConectado() As Boolean
        Dim code As RetCode = CIDBio.Init()
        ' Terminate runs whatever Init returned, so the library is always left closed after this
        ' check.
        CIDBio.Terminate()
        Return code = RetCode.Success
    End Function

    Public Function ImageBufferToBitmap(ByVal imageBuf As Byte(), ByVal largura As UInteger, ByVal altura As UInteger) As System.Drawing.Bitmap
        Dim bmp As System.Drawing.Bitmap = New Bitmap(CInt(largura), CInt(altura))
        Dim pixelColor As Color = New Color()

        For x As Integer = 0 To bmp.Width - 1
            For y As Integer = 0 To bmp.Height - 1
                ' The buffer is row-major, one byte per pixel. For example, with width 3, pixel
                ' (2,1) reads byte 2+3*1=5. That byte fills R, G and B alike, which gives gray.
                pixelColor = Color.FromArgb(imageBuf(x + bmp.Width * y), imageBuf(x + bmp.Width * y), imageBuf(x + bmp.Width * y))
                bmp.SetPixel(x, y, pixelColor)
            Next
        Next


        Return bmp
    End Function

    Public Function FinalizarScanner() As Boolean
        If CIDBio.Terminate() = RetCode.Success Then
            Return True
        End If
        Return False
    End Function

    Public Function BuscarImagem() As Idbio.ImagemDigital
        Dim base64String As String = String.Empty
        Dim imageBuf As Byte() = Nothing
        Dim width As UInteger = 0
        Dim height As UInteger = 0
        Dim qualidade As Integer = 0
        ' These locals exist only as ByRef targets; their values come back inside the returned
        ' record.
        Return CapturarImagemETemplate(base64String, imageBuf, width, height, qualidade)
    End Function

    Private Function CapturarImagemETemplate(ByRef base64String As String, ByRef imageBuf As Byte(), ByRef width As UInteger, ByRef height As UInteger, ByRef qualidade As Integer) As Idbio.ImagemDigital
        Dim imagem As Idbio.ImagemDigital = New Idbio.ImagemDigital()
        ' retorno keeps the library's code, and the other fields are copied whether or not it
        ' succeeded.
        imagem.retorno = Me.m_idbio.CaptureImageAndTemplate(base64String, imageBuf, width, height, qualidade)
        imagem.template = base64String
        imagem.imageBuf = imageBuf
        imagem.largura = width
        imagem.altura = height
        imagem.qualidade = qualidade
        Return imagem
    End Function

    Private Function IniciarScanner() As Boolean
        If CIDBio.Init() = RetCode.Success Then
            ' Every successful start clears the library's stored templates before any capture.
            Me.m_idbio.DeleteAllTemplates()
            Return True
        End If
        Return False
    End Function

    Public Class ImagemDigital
        Public retorno As RetCode
        Public template As String
        Public imageBuf As Byte()
        Public largura As UInteger
        Public altura As UInteger
        Public qualidade As Integer
    End Class

End Class
