' Part of the stand-ins for the fingerprint devices (the terminal's template extraction and the
' desktop readers), which these machines lack. The finger on a reader is a grayscale PGM image
' named by the environment variable REPIDX_DEDO; a template is "ICRS21", a quality byte and the
' mean of each of 8 x 8 blocks of the image.
Imports System.IO
Imports System.Text

Friend Module ImagemDedo

    Private ReadOnly Prefixo As Byte() = Encoding.ASCII.GetBytes("ICRS21")
    Private Const BLOCOS As Integer = 8
    Private Const DIFERENCA_MAXIMA As Integer = 12

    ''' <summary>
    ''' Reads the binary PGM (P5) that REPIDX_DEDO names; False when it is unset or unreadable.
    ''' </summary>
    Public Function LerImagem(ByRef dados As Byte(), ByRef largura As Integer, ByRef altura As Integer) As Boolean
        Dim arquivo As String = Environment.GetEnvironmentVariable("REPIDX_DEDO")
        If String.IsNullOrEmpty(arquivo) OrElse Not File.Exists(arquivo) Then Return False

        Dim bytes As Byte() = File.ReadAllBytes(arquivo)
        Dim campos As New List(Of String)
        Dim posicao As Integer = 0
        While campos.Count < 4 AndAlso posicao < bytes.Length
            Dim campo As New StringBuilder
            While posicao < bytes.Length AndAlso Not Char.IsWhiteSpace(ChrW(bytes(posicao)))
                campo.Append(ChrW(bytes(posicao)))
                posicao += 1
            End While
            If campo.Length > 0 Then campos.Add(campo.ToString())
            posicao += 1
        End While

        If campos.Count < 4 OrElse campos(0) <> "P5" Then Return False
        largura = CInt(campos(1))
        altura = CInt(campos(2))
        If bytes.Length - posicao < largura * altura Then Return False
        dados = New Byte(largura * altura - 1) {}
        Array.Copy(bytes, posicao, dados, 0, dados.Length)
        Return True
    End Function

    ''' <summary>
    ''' Builds the template of a raw image; False where the image is even, with no finger on it.
    ''' </summary>
    Public Function ExtrairTemplate(ByVal dados As Byte(), ByVal largura As Integer, ByVal altura As Integer, ByRef template As Byte(), ByRef qualidade As Integer) As Boolean
        If dados Is Nothing OrElse largura < BLOCOS OrElse altura < BLOCOS OrElse dados.Length < largura * altura Then Return False

        Dim media As Double = 0
        For i As Integer = 0 To largura * altura - 1
            media += dados(i)
        Next
        media /= largura * altura
        Dim variancia As Double = 0
        For i As Integer = 0 To largura * altura - 1
            variancia += (dados(i) - media) ^ 2
        Next
        Dim desvio As Double = Math.Sqrt(variancia / (largura * altura))
        If desvio < 8 Then Return False

        qualidade = CInt(Math.Min(100, desvio * 100 / 64))
        Dim caracteristicas(BLOCOS * BLOCOS - 1) As Byte
        For by As Integer = 0 To BLOCOS - 1
            For bx As Integer = 0 To BLOCOS - 1
                Dim soma As Long = 0, quantidade As Integer = 0
                For y As Integer = by * altura \ BLOCOS To (by + 1) * altura \ BLOCOS - 1
                    For x As Integer = bx * largura \ BLOCOS To (bx + 1) * largura \ BLOCOS - 1
                        soma += dados(y * largura + x)
                        quantidade += 1
                    Next
                Next
                caracteristicas(by * BLOCOS + bx) = CByte(soma \ quantidade)
            Next
        Next

        template = Prefixo.Concat({CByte(qualidade)}).Concat(caracteristicas).ToArray()
        Return True
    End Function

    ''' <summary>
    ''' Merges three templates of one finger into their mean; False where any two differ by more
    ''' than DIFERENCA_MAXIMA on average, or one is not a template.
    ''' </summary>
    Public Function JuntarTemplates(ByVal templates As Byte()(), ByRef juntado As Byte()) As Boolean
        Dim tamanho As Integer = Prefixo.Length + 1 + BLOCOS * BLOCOS
        For Each t In templates
            If t Is Nothing OrElse t.Length <> tamanho OrElse Not t.Take(Prefixo.Length).SequenceEqual(Prefixo) Then Return False
        Next

        For a As Integer = 0 To templates.Length - 1
            For b As Integer = a + 1 To templates.Length - 1
                Dim diferenca As Integer = 0
                For i As Integer = Prefixo.Length + 1 To tamanho - 1
                    diferenca += Math.Abs(CInt(templates(a)(i)) - templates(b)(i))
                Next
                If diferenca > DIFERENCA_MAXIMA * BLOCOS * BLOCOS Then Return False
            Next
        Next

        juntado = CType(templates(0).Clone(), Byte())
        juntado(Prefixo.Length) = templates.Max(Function(t) t(Prefixo.Length))
        For i As Integer = Prefixo.Length + 1 To tamanho - 1
            Dim posicao As Integer = i
            juntado(i) = CByte(templates.Sum(Function(t) CInt(t(posicao))) \ templates.Length)
        Next
        Return True
    End Function

End Module
