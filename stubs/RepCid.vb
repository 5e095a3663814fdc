' Stand-in for the terminal maker's library (Controlid: RepCid, CidUsuario,
' RepCidUsbUserManagement, iDClass.RestJSON, iDClass.InfoResult) and a simulated REP iDX /
' iDClass terminal behind it; neither can be had here. A terminal answers only at loopback
' addresses. Its state is kept per address and port in the plain file rep_<address>_<port>.txt in
' the program's folder, one "key=value" line each; USR=, TPL= and AFD= lines may repeat:
'   USR=pis|name|code|password|barcode|rfid|privilege   TPL=pis|Base64 template   AFD=AFD line
' A person or a test adds punch records as AFD= lines, for example
'   AFD=0000000013150120270800012345678901   (NSR 1, type 3, 15/01/2027 08:00, PIS 012345678901)
Imports System.Globalization
Imports System.IO
Imports System.Net

Namespace Controlid

    ''' <summary>
    ''' One simulated terminal's state, read from and written to its file.
    ''' </summary>
    Friend Class EstadoRep
        Private Const FIRMWARE_IDX As String = "1.0.0"
        Private Const FIRMWARE_IDCLASS As String = "318 - 618"

        Private ReadOnly m_arquivo As String
        Public ReadOnly Valores As New Dictionary(Of String, String)
        Public ReadOnly Usuarios As New List(Of String())
        Public ReadOnly Templates As New List(Of String())
        Public ReadOnly Afd As New List(Of String)

        ''' <summary>
        ''' Nothing where the address is not a loopback address: no terminal answers there.
        ''' </summary>
        Public Shared Function Abrir(ByVal endereco As String, ByVal porta As Integer, ByVal iDClass As Boolean) As EstadoRep
            Dim ip As IPAddress = Nothing
            If Not endereco.Equals("localhost", StringComparison.OrdinalIgnoreCase) AndAlso
               Not (IPAddress.TryParse(endereco, ip) AndAlso IPAddress.IsLoopback(ip)) Then Return Nothing
            Return New EstadoRep(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, String.Format("rep_{0}_{1}.txt", endereco, porta)), porta, iDClass)
        End Function

        Public Shared Function Abrir(ByVal url As String) As EstadoRep
            Dim uri As New Uri(url)
            Return Abrir(uri.Host, uri.Port, True)
        End Function

        Private Sub New(ByVal arquivo As String, ByVal porta As Integer, ByVal iDClass As Boolean)
            m_arquivo = arquivo
            Valores("chave") = "0"
            Valores("usuario") = "admin"
            Valores("senha") = "admin"
            Valores("firmware") = If(iDClass, FIRMWARE_IDCLASS, FIRMWARE_IDX)
            Valores("serial") = "00014" & porta.ToString("000000000000")
            Valores("bobina") = "3000"
            Valores("papel_restante") = "3000"
            Valores("papel_acumulado") = "0"
            Valores("cortes") = "0"
            Valores("minutos_ligado") = "0"

            If Not File.Exists(arquivo) Then Exit Sub
            For Each linha In File.ReadAllLines(arquivo)
                Dim igual As Integer = linha.IndexOf("="c)
                If igual < 0 Then Continue For
                Dim chave As String = linha.Substring(0, igual).Trim()
                Dim valor As String = linha.Substring(igual + 1)
                Select Case chave
                    Case "USR" : Usuarios.Add(valor.Split("|"c))
                    Case "TPL" : Templates.Add(valor.Split("|"c))
                    Case "AFD" : Afd.Add(valor.Trim())
                    Case Else : Valores(chave) = valor
                End Select
            Next
        End Sub

        Public Function Numero(ByVal chave As String) As UInteger
            Return UInteger.Parse(Valores(chave))
        End Function

        Public Function Usuario(ByVal pis As Long) As String()
            Return Usuarios.Find(Function(u) Long.Parse(u(0)) = pis)
        End Function

        Public Function TemplatesDe(ByVal pis As Long) As List(Of String)
            Return Templates.Where(Function(t) Long.Parse(t(0)) = pis).Select(Function(t) t(1)).ToList()
        End Function

        Public Function UltimoNSR() As UInteger
            Return If(Afd.Count = 0, 0UI, Afd.Max(Function(l) UInteger.Parse(l.Substring(0, 9))))
        End Function

        Public Sub Salvar()
            Dim linhas As New List(Of String)
            linhas.AddRange(Valores.Select(Function(v) v.Key & "=" & v.Value))
            linhas.AddRange(Usuarios.Select(Function(u) "USR=" & String.Join("|", u)))
            linhas.AddRange(Templates.Select(Function(t) "TPL=" & String.Join("|", t)))
            linhas.AddRange(Afd.Select(Function(l) "AFD=" & l))
            File.WriteAllLines(m_arquivo, linhas)
        End Sub
    End Class

    Public Class RepCid

        Public Enum ErrosRep
            OK = 1
            ErroConexao = 2
            ErroAutenticacao = 3
        End Enum

        Private m_estado As EstadoRep
        Private m_leitura As New Queue(Of String)
        Private m_usuarios As New Queue(Of String())

        Public Property ConnectTimeout As Integer
        Public Property iDClassLogin As String
        Public Property iDClassPassword As String
        Public Property iDClassSession As String

        Public ReadOnly Property VersaoFW As String
            Get
                Return m_estado.Valores("firmware")
            End Get
        End Property

        Public Function Conectar(ByVal ip As String, ByVal porta As Integer, ByVal chave As UInteger) As ErrosRep
            Dim estado = EstadoRep.Abrir(ip, porta, False)
            If estado Is Nothing Then Return ErrosRep.ErroConexao
            If estado.Numero("chave") <> chave Then Return ErrosRep.ErroAutenticacao
            m_estado = estado
            Return ErrosRep.OK
        End Function

        Public Function iDClass_Conectar(ByVal url As String, ByVal login As String, ByVal senha As String) As ErrosRep
            Dim estado = EstadoRep.Abrir(url)
            If estado Is Nothing Then Return ErrosRep.ErroConexao
            If estado.Valores("usuario") <> login OrElse estado.Valores("senha") <> senha Then Return ErrosRep.ErroAutenticacao
            iDClassSession = Guid.NewGuid().ToString("N")
            estado.Valores("sessao") = iDClassSession
            estado.Salvar()
            m_estado = estado
            Return ErrosRep.OK
        End Function

        Public Sub Desconectar()
            m_estado = Nothing
        End Sub

        Public Sub GravarDataHora(ByVal dataHora As Date)
            m_estado.Valores("data_hora") = dataHora.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
            m_estado.Salvar()
        End Sub

        ''' <summary>
        ''' All zeros clears the daylight-saving period; otherwise both dates must be valid and in order.
        ''' </summary>
        Public Sub GravarConfigHVerao(ByVal anoInicio As Integer, ByVal mesInicio As Integer, ByVal diaInicio As Integer,
                                      ByVal anoFim As Integer, ByVal mesFim As Integer, ByVal diaFim As Integer, ByRef ok As Boolean)
            Dim texto As String = ""
            If anoInicio <> 0 OrElse anoFim <> 0 Then
                Try
                    Dim inicio As New Date(anoInicio, mesInicio, diaInicio)
                    Dim fim As New Date(anoFim, mesFim, diaFim)
                    ok = inicio <= fim
                    If Not ok Then Exit Sub
                    texto = inicio.ToString("yyyy-MM-dd") & "|" & fim.ToString("yyyy-MM-dd")
                Catch ex As ArgumentOutOfRangeException
                    ok = False
                    Exit Sub
                End Try
            End If
            m_estado.Valores("horario_verao") = texto
            m_estado.Salvar()
            ok = True
        End Sub

        Public Sub GravarEmpregador(ByVal documento As String, ByVal tipo As Integer, ByVal cei As String, ByVal endereco As String,
                                    ByVal razaoSocial As String, ByRef ok As Boolean)
            ok = documento.Length > 0 AndAlso documento.All(AddressOf Char.IsDigit)
            If Not ok Then Exit Sub
            m_estado.Valores("empregador") = String.Join("|", documento, tipo, cei, endereco, razaoSocial)
            m_estado.Salvar()
        End Sub

        ''' <summary>
        ''' Stores the user under the document pis, replacing an earlier one.
        ''' </summary>
        Public Sub GravarUsuario(ByVal pis As Long, ByVal nome As String, ByVal codigo As Long, ByVal senha As String,
                                 ByVal barras As String, ByVal rfid As Long, ByVal privilegio As Integer, ByRef ok As Boolean)
            ok = pis > 0
            If Not ok Then Exit Sub
            m_estado.Usuarios.Remove(m_estado.Usuario(pis))
            m_estado.Usuarios.Add({pis.ToString(), nome.Replace("|", " "), codigo.ToString(), senha, barras, rfid.ToString(), privilegio.ToString()})
            m_estado.Salvar()
        End Sub

        Public Sub iDClass_GravarUsuario(ByVal pis As Long, ByVal nome As String, ByVal matricula As Long, ByVal codigo As Integer, ByVal senha As String,
                                         ByVal barras As String, ByVal rfid As Long, ByVal privilegio As Integer, ByVal grupos As String(), ByRef ok As Boolean)
            GravarUsuario(pis, nome, matricula, senha, barras, rfid, privilegio, ok)
        End Sub

        Public Function LerDadosUsuario(ByVal pis As Long, ByRef nome As String, ByRef codigo As Integer, ByRef senha As String,
                                        ByRef barras As String, ByRef rfid As Integer, ByRef privilegio As Integer) As Boolean
            Dim usuario = m_estado.Usuario(pis)
            If usuario Is Nothing Then Return False
            nome = usuario(1)
            codigo = CInt(usuario(2))
            senha = usuario(3)
            barras = usuario(4)
            rfid = CInt(usuario(5))
            privilegio = CInt(usuario(6))
            Return True
        End Function

        Public Sub RemoverUsuario(ByVal pis As Long, ByRef ok As Boolean)
            ok = m_estado.Usuarios.Remove(m_estado.Usuario(pis))
            m_estado.Templates.RemoveAll(Function(t) Long.Parse(t(0)) = pis)
            m_estado.Salvar()
        End Sub

        Public Function CarregarUsuarios(ByVal completo As Boolean, ByRef quantidade As Integer) As Boolean
            m_usuarios = New Queue(Of String())(m_estado.Usuarios)
            quantidade = m_usuarios.Count
            Return True
        End Function

        Public Function LerUsuario(ByRef pis As Long, ByRef nome As String, ByRef codigo As Integer, ByRef senha As String,
                                   ByRef barras As String, ByRef rfid As Integer, ByRef privilegio As Integer, ByRef tamanhoNome As Integer) As Boolean
            If m_usuarios.Count = 0 Then Return False
            pis = Long.Parse(m_usuarios.Dequeue()(0))
            LerDadosUsuario(pis, nome, codigo, senha, barras, rfid, privilegio)
            tamanhoNome = nome.Length
            Return True
        End Function

        Public Function CarregarTemplatesUsuario(ByVal pis As Long, ByRef quantidade As Integer) As Boolean
            m_leitura = New Queue(Of String)(m_estado.TemplatesDe(pis))
            quantidade = m_leitura.Count
            Return True
        End Function

        Public Function LerTemplateStr(ByRef template As String) As Boolean
            If m_leitura.Count = 0 Then Return False
            template = m_leitura.Dequeue()
            Return True
        End Function

        Public Sub ApagarTemplatesUsuario(ByVal pis As Long, ByRef ok As Boolean)
            ok = m_estado.Usuario(pis) IsNot Nothing
            m_estado.Templates.RemoveAll(Function(t) Long.Parse(t(0)) = pis)
            m_estado.Salvar()
        End Sub

        Public Sub GravarTemplateUsuarioStr(ByVal pis As Long, ByVal template As String, ByRef ok As Boolean)
            ok = m_estado.Usuario(pis) IsNot Nothing
            If Not ok Then Exit Sub
            Convert.FromBase64String(template)
            m_estado.Templates.Add({pis.ToString(), template})
            m_estado.Salvar()
        End Sub

        ''' <summary>
        ''' Starts reading the punch records at NSR nsr.
        ''' </summary>
        Public Function BuscarAFD(ByVal nsr As Integer) As Boolean
            m_leitura = New Queue(Of String)(m_estado.Afd.Where(Function(l) CInt(l.Substring(0, 9)) >= nsr).OrderBy(Function(l) l.Substring(0, 9)))
            Return True
        End Function

        Public Function LerAFD(ByRef registro As String) As Boolean
            If m_leitura.Count = 0 Then Return False
            registro = m_leitura.Dequeue()
            Return True
        End Function

        Public Sub LerInfo(ByRef numeroSerie As String, ByRef tamanhoBobina As UInteger, ByRef papelRestante As UInteger, ByRef minutosLigado As UInteger,
                           ByRef cortes As UInteger, ByRef papelAcumulado As UInteger, ByRef ultimoNSR As UInteger)
            numeroSerie = m_estado.Valores("serial")
            tamanhoBobina = m_estado.Numero("bobina")
            papelRestante = m_estado.Numero("papel_restante")
            minutosLigado = m_estado.Numero("minutos_ligado")
            cortes = m_estado.Numero("cortes")
            papelAcumulado = m_estado.Numero("papel_acumulado")
            ultimoNSR = m_estado.UltimoNSR()
        End Sub

        Public Function ExtractTemplate(ByVal imagem As Byte(), ByVal largura As Integer, ByVal altura As Integer, ByRef template As Byte()) As Boolean
            Return ImagemDedo.ExtrairTemplate(imagem, largura, altura, template, iDClass.RestJSON.LastQuality)
        End Function

        Public Function JoinTemplates(ByVal template1 As Byte(), ByVal template2 As Byte(), ByVal template3 As Byte(), ByRef juntado As Byte()) As Boolean
            Return ImagemDedo.JuntarTemplates({template1, template2, template3}, juntado)
        End Function

    End Class

    Public Class CidUsuario
        Public PIS As ULong
        Public Nome As String
        Public Codigo As UInteger
        Public Senha As String
        Public Barras As String
        Public RFID As UInteger
        Public Priv As Integer
    End Class

    ''' <summary>
    ''' usuarios.dat holds one text line per user: PIS;name;code;password;barcode;rfid;privilege.
    ''' No templates are written.
    ''' </summary>
    Public Class RepCidUsbUserManagement
        Public Shared Sub GravarDados(ByVal usuarios As List(Of CidUsuario), ByVal escritaUsuarios As BinaryWriter, ByVal escritaTemplates As BinaryWriter)
            For Each u In usuarios
                escritaUsuarios.Write(Text.Encoding.UTF8.GetBytes(String.Join(";", u.PIS, u.Nome, u.Codigo, u.Senha, u.Barras, u.RFID, u.Priv) & vbCrLf))
            Next
        End Sub
    End Class

End Namespace

Namespace Controlid.iDClass

    Public Class InfoResult
        Public Property UserCount As Integer
        Public Property TemplateCount As Integer
        Public Property Ticks As UInteger
        Public Property UpTime As UInteger
        Public Property CoilPaper As UInteger
        Public Property TotalPaper As UInteger
        Public Property Cuts As UInteger
        Public Property PaperOK As Boolean?
        Public Property LowPaper As Boolean?
        Public Property UsoMemory As Integer
        Public Property UsoMRP As Integer
        Public Property LastNSR As UInteger
    End Class

    Public Class RestJSON
        Private Const CAPACIDADE_MRP As Integer = 1000000

        ''' <summary>
        ''' Quality of the last template extracted.
        ''' </summary>
        Public Shared LastQuality As Integer

        ''' <summary>
        ''' Answers get_system_information from the terminal at url, for a session it issued.
        ''' </summary>
        Public Shared Function SendJson(Of T)(ByVal url As String, ByVal metodo As String, ByVal sessao As String) As T
            Dim estado = EstadoRep.Abrir(url)
            If estado Is Nothing Then Throw New WebException("Não foi possível conectar ao equipamento")
            If Not estado.Valores.ContainsKey("sessao") OrElse estado.Valores("sessao") <> sessao Then Throw New WebException("Sessão inválida")
            If metodo <> "get_system_information" Then Throw New NotSupportedException(metodo)

            Dim info As New InfoResult()
            info.UserCount = estado.Usuarios.Count
            info.TemplateCount = estado.Templates.Count
            info.Ticks = estado.Numero("minutos_ligado") \ 60UI
            info.UpTime = info.Ticks
            info.CoilPaper = estado.Numero("papel_restante")
            info.TotalPaper = estado.Numero("papel_acumulado")
            info.Cuts = estado.Numero("cortes")
            info.PaperOK = info.CoilPaper > 0
            info.LowPaper = info.CoilPaper * 10 < estado.Numero("bobina")
            info.UsoMemory = estado.Afd.Count
            info.UsoMRP = estado.Afd.Count * 100 \ CAPACIDADE_MRP
            info.LastNSR = estado.UltimoNSR()
            Return CType(CObj(info), T)
        End Function
    End Class

End Namespace
