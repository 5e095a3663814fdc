Imports System.Drawing

Public Class FutronicFS80

    ''' <summary>
    ''' IntPtr.Zero means no device is open.
    ''' </summary>
    Private m_scanner As IntPtr

    ''' <summary>
    ''' Time out da captura
    ''' </summary>
    ''' <remarks></remarks>
    Const TIMEOUT_CAPTURA As Integer = 10

    <System.Runtime.InteropServices.DllImport("ftrScanAPI.dll", EntryPoint:="ftrScanIsFingerPresent")> _
    Private Shared Function ftrScanIsFingerPresent(ByVal ftrHandle As IntPtr, ByRef pFrameParameters As _FTRSCAN_FRAME_PARAMETERS) As Boolean
    End Function

    <System.Runtime.InteropServices.DllImport("ftrScanAPI.dll", EntryPoint:="ftrScanOpenDevice")> _
    Private Shared Function ftrScanOpenDevice() As IntPtr
    End Function

    <System.Runtime.InteropServices.DllImport("ftrScanAPI.dll", EntryPoint:="ftrScanCloseDevice")> _
    Private Shared Sub ftrScanCloseDevice(ByVal ftrHandle As IntPtr)
    End Sub

    <System.Runtime.InteropServices.DllImport("ftrScanAPI.dll", EntryPoint:="ftrScanGetImageSize")> _
    Private Shared Function ftrScanGetImageSize(ByVal ftrHandle As IntPtr, ByRef pImageSize As _FTRSCAN_IMAGE_SIZE) As Boolean
    End Function

    <System.Runtime.InteropServices.DllImport("ftrScanAPI.dll", EntryPoint:="ftrScanGetFrame")> _
    Private Shared Function ftrScanGetFrame(ByVal ftrHandle As IntPtr, ByVal pBuffer As Byte(), ByRef pFrameParameters As _FTRSCAN_FRAME_PARAMETERS) As Boolean
    End Function

    ''' <summary>
    ''' Passed by reference to the native library, so field order and types must not change. The
    ''' field names are never read.
    ''' </summary>
    Private Structure _FTRSCAN_FAKE_REPLICA_PARAMETERS

        Private bCalculated As Boolean
        Private nCalculatedSum1 As Integer
        Private nCalculatedSumFuzzy As Integer
        Private nCalculatedSumEmpty As Integer
        Private nCalculatedSum2 As Integer
        Private dblCalculatedTremor As Double
        Private dblCalculatedValue As Double

    End Structure

    ''' <summary>
    ''' Layout must match the native frame structure. Reserved has the same type as
    ''' FakeReplicaParams.
    ''' </summary>
    Private Structure _FTRSCAN_FRAME_PARAMETERS

        Private nContrastOnDose2 As Integer
        Private nContrastOnDose4 As Integer
        Private nDose As Integer
        Private nBrightnessOnDose1 As Integer
        Private nBrightnessOnDose2 As Integer
        Private nBrightnessOnDose3 As Integer
        Private nBrightnessOnDose4 As Integer
        Private FakeReplicaParams As _FTRSCAN_FAKE_REPLICA_PARAMETERS
        Private Reserved As _FTRSCAN_FAKE_REPLICA_PARAMETERS

    End Structure

    ''' <summary>
    ''' Filled by ftrScanGetImageSize. The pixel loop reads one byte per pixel, so nImageSize must
    ''' be at least nWidth * nHeight.
    ''' </summary>
    Private Structure _FTRSCAN_IMAGE_SIZE

        Public nWidth As Int32
        Public nHeight As Int32
        Public nImageSize As Int32

    End Structure

    Public Function CapturarDigital(ByRef imagem As ImagemDigital) As Boolean
        ' Reset first so a failed or timed-out call never returns a previous capture.
        imagem = New ImagemDigital

        If IniciarScanner() = False Then Return False

        Dim inicio As TimeSpan = New TimeSpan(Now.Ticks)

        Try
            While (Now.Subtract(inicio)).Second < TIMEOUT_CAPTURA
                ''enquanto estiver dentro do timeout da captura
                ''verifica se existe dedo presente no scanner

                If TemDedoPresente() Then
                    ''quando existir captura a imagem do dedo
                    imagem = BuscarImagem()
                    ''aguarda 200ms para as próximas capturas
                    Threading.Thread.Sleep(200)
                    ' Only one capture per call: stop at the first finger detected.
                    Exit While
                End If

            End While
        Finally
            ' The device is closed on every path after a successful open, including timeout
            ' and a failed capture.
            FinalizarScanner()
        End Try

        ' Success means a bitmap was captured. After a timeout, Imagem is still Nothing.
        Return imagem.Imagem IsNot Nothing

    End Function

    Private Function IniciarScanner() As Boolean
        ''inicia a conexão com o leitor
        If EstaConectado() = False Then m_scanner = ftrScanOpenDevice()

        Return EstaConectado()
    End Function

    Private Function EstaConectado() As Boolean
        Return Me.m_scanner <> IntPtr.Zero
    End Function

    Private Sub FinalizarScanner()
        ''finaliza a conexão com o leitor
        If EstaConectado() Then
            ftrScanCloseDevice(m_scanner)
            ' Clear the handle so the next capture reopens the device.
            m_scanner = IntPtr.Zero
        End If
    End Sub

    Private Function TemDedoPresente() As Boolean
        ''verifica se existe um dedo no leitor
        Dim frameParameters As New _FTRSCAN_FRAME_PARAMETERS

        TemDedoPresente = ftrScanIsFingerPresent(Me.m_scanner, frameParameters)

    End Function

    Private Function BuscarImagem() As ImagemDigital
        ' For a structure, Nothing is the default value, so Imagem is Nothing and the caller
        ' reports failure, as it does when the size query or the frame read fails.
        If EstaConectado() = False Then Return Nothing

        Dim imagem As New ImagemDigital
        Dim sFrameParameters As New _FTRSCAN_FRAME_PARAMETERS
        Dim imageSize = New _FTRSCAN_IMAGE_SIZE

        ''obtém o tamanho e as dimensões da imagem no dispositivo
        If Not ftrScanGetImageSize(Me.m_scanner, imageSize) Then Return Nothing

        ''cria o buffer para armazenar os dados da imagem
        Dim szBuffer As Byte() = New Byte(imageSize.nImageSize - 1) {}

        ''obtém o buffer da imagem do sensor
        If Not ftrScanGetFrame(Me.m_scanner, szBuffer, sFrameParameters) Then Return Nothing

        ''cria um bitmap com as dimensões da imagem
        Dim bmp As New Bitmap(imageSize.nWidth, imageSize.nHeight)

        ''para cada coluna da imagem (largura)
        For x As Integer = 0 To imageSize.nWidth - 1
            ''captura a linha da imagem (altura)
            For y As Integer = 0 To imageSize.nHeight - 1
                ''obtém o pixel da imagem
                Dim intensity As Integer = 255 - szBuffer(y * imageSize.nWidth + x)
                ''pinta o bitmap com o preto ao branco
                bmp.SetPixel(x, y, Color.FromArgb(intensity, intensity, intensity))
            Next
        Next

        imagem.Imagem = bmp
        imagem.Largura = imageSize.nWidth
        imagem.Altura = imageSize.nHeight
        ' Dados keeps the raw sensor bytes. Only the bitmap is inverted, e.g. raw 0 is drawn as
        ' 255 (white) and raw 200 as 55.
        imagem.Dados = szBuffer

        Return imagem
    End Function

    ''' <summary>
    ''' Estrutura que armazena os dados da imagem digital
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure ImagemDigital
        Public Imagem As Bitmap
        Public Largura As Int32
        Public Altura As Int32
        Public Dados As Byte()
    End Structure

End Class
