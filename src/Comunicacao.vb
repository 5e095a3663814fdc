' Drives a time-clock device, and in some paths a local fingerprint reader, through a RepCid
' connection object kept in m_comRepIDX. Most public operations share one pattern: open the
' connection with Conectar, do their reads or writes, and call Desconectar in a Finally block.
' Failures come back to the caller as a RetornoComunicacao value instead of an exception, and
' caught exceptions are also logged with GravaErro. Settings are loaded once in the constructor,
' from a line-based file or else from the database, and the saved NSR is updated in the database
' after records are read. Fixed-width text files under _appPath carry company and employee data in
' and collected punches and sent PIS lists out. Long loops stop early through the shared
' m_cancelar flag, which Cancelar sets.
Imports System.IO
Imports System.IO.File
Imports Controlid
Imports System.Text
Imports Controlid.iDClass

''' <summary>
''' Each instance is bound to one equipment number, which keys the database fallback for settings
''' and every SalvarConfiguracao call. The RepCid object is created on the first connection attempt
''' and reused after that.
''' </summary>
Public Class Comunicacao

#Region "Variáveis - Classes"

    ''' <summary>
    ''' Cancelar sets this flag. EnviarFuncionarios, ReceberRegistros, ListarDigitais,
    ''' ReceberDigitais, ApagarDigitais and EnviarDigitais set it back to False when they start and
    ''' check it once per item inside their loops. A Cancelar issued before one of these calls
    ''' begins is therefore lost.
    ''' </summary>
    Dim m_cancelar As Boolean
    ''' <summary>
    ''' Created lazily by TentarConectar. The Finally blocks only disconnect it and never set it to
    ''' Nothing, so the same object is reused on later connections, keeping its ConnectTimeout and
    ''' any iDClass credentials already assigned to it.
    ''' </summary>
    Dim m_comRepIDX As RepCid
    ''' <summary>
    ''' Used in two places: ReceberDigitais saves the received templates through it, and
    ''' EnviarFuncionarioDoBanco uses it to build the document column and WHERE condition.
    ''' </summary>
    Dim m_funcionariosDigitais As New FuncionariosDigitais
    ''' <summary>
    ''' Must be created before CarregarConfiguracoes runs, because the settings fall back to the
    ''' database when the file is missing or unreadable.
    ''' </summary>
    Dim m_bancoDados As BancoDeDados

#End Region

#Region "Structures e enums"

    ''' <summary>
    ''' Result codes of the connect calls. OK is 1, so the other members are 2 to 5. TentarConectar
    ''' checks only for OK and turns every other value into a message with
    ''' RetornarMensagemErroConexao.
    ''' </summary>
    Enum ErrosRep
        OK = 1
        ErroConexao
        ErroAutenticacao
        ErroNaoOcioso
        ErroOutro
    End Enum

    ''' <summary>
    ''' Decides how the provisional number of an employee is sent. Configuracoes.NumeroProvisorio
    ''' holds it as an Integer and is cast to this enum, so a value with no matching Case (including
    ''' 0) leaves the barcode and RFID taken from the identifier.
    ''' </summary>
    Enum NProvisorio As Byte
        NaoUtilizar = 0
        EnviarComoBarras = 1
        EnviarComoRFID = 2
    End Enum

    ''' <summary>
    ''' Chosen by ConsultarConfiguracoesHamster. Any stored value other than 1 selects the Futronic
    ''' path, which needs a device connection to extract and merge templates.
    ''' </summary>
    Enum TipoBiometria
        Futronic = 0
        IdBio = 1
    End Enum

    Enum TipoComunicacao As Byte
        TCPIP = 0
    End Enum

    ''' <summary>
    ''' Chooses the branch of RetornarNumeroLidoRfId that turns a badge identifier into the RFID
    ''' number.
    ''' </summary>
    Enum TipoRfid
        FormatoSimples = 0
        FormatoDecimal = 1
    End Enum

    ''' <summary>
    ''' Returned by almost every public method. Erro False means success. EstiloMsg is set only by
    ''' TentarConectar and ReceberRegistros and otherwise keeps its default. Because this is a
    ''' Structure, "retorno = Conectar()" replaces every field at once.
    ''' </summary>
    Structure RetornoComunicacao
        Dim Erro As Boolean
        Dim MsgErro As String
        Dim EstiloMsg As MsgBoxStyle
    End Structure

#End Region

#Region "Classes"

    ''' <summary>
    ''' The initial values below apply only to an instance that is not filled from the settings
    ''' file. The file branch of CarregarConfiguracoes overwrites everything except TipoComunicacao,
    ''' TipoFormatoRFID and BloquearRegistroPorTeclado.
    ''' </summary>
    Class Configuracoes
        Property IP As String
        ''' <summary>
        ''' The same port serves the https URL for iDClass models and the plain connection for the
        ''' other models.
        ''' </summary>
        Property Porta As Integer = 443
        ''' <summary>
        ''' Passed only to the non-iDClass RepCid.Conectar call.
        ''' </summary>
        Property ChaveComunicacao As UInteger = 0
        Property VeraoDataInicio As Date
        Property VeraoDataFim As Date
        Property ComunicacaoUSB As Boolean
        ''' <summary>
        ''' FormatarBarras keeps this many rightmost digits of a barcode, converting the value to
        ''' Int32 for the Substring offset.
        ''' </summary>
        Property BarrasDigitos As Decimal = 10
        Property Usuario As String = "admin"
        Property Senha As String = "admin"
        ''' <summary>
        ''' Cast to NProvisorio wherever an employee is sent.
        ''' </summary>
        Property NumeroProvisorio As Integer
        ''' <summary>
        ''' On load this is replaced by RetornaUltimoNSR, not read from the file. ReceberRegistros
        ''' starts reading at NSR + 1 and stores the last NSR it read.
        ''' </summary>
        Property NSR As Integer = 0 ' NSR feito na leitura dos Registros
        Property TipoComunicacao As TipoComunicacao
        Property TipoFormatoRFID As TipoRfid
        ''' <summary>
        ''' When True, the identifier sent as the user code becomes "0", while barcode and RFID are
        ''' still derived from the real identifier.
        ''' </summary>
        Property BloquearRegistroPorTeclado As Boolean
    End Class

#End Region

#Region "Variáveis"

    Private _Configuracao As Configuracoes
    ''' <summary>
    ''' EnviarDataHora, EnviarEmpresa and EnviarFuncionarios call Conectar only while this is False,
    ''' and they clear it in their Finally blocks. TentarConectar sets it to False before each
    ''' attempt and to True only after a successful connect.
    ''' </summary>
    Private _Conectado As Boolean

#End Region

#Region "Propriedades"

    Public Property Configuracao() As Configuracoes
        Set(ByVal Value As Configuracoes)
            _Configuracao = Value
        End Set
        Get
            Return _Configuracao
        End Get
    End Property

    Public Property Conectado() As Boolean
        Set(ByVal Value As Boolean)
            _Conectado = Value
        End Set
        Get
            Return _Conectado
        End Get
    End Property

    Private ReadOnly Property IpComunicacaoIdClass As String
        Get
            Return String.Format("https://{0}:{1}", Configuracao.IP, Configuracao.Porta)
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Stores the equipment number before anything reads settings, then creates the database access
    ''' that CarregarConfiguracoes may need as a fallback.
    ''' </summary>
    Sub New(ByVal numeroEquipamento As Integer)

        _numeroEquipamento = numeroEquipamento
        m_bancoDados = New BancoDeDados()

        Configuracao = CarregarConfiguracoes()

    End Sub

    ''' <summary>
    ''' Reads the settings file one line per field, in this fixed order: IP, port, key,
    ''' daylight-saving start, daylight-saving end, USB flag, barcode digits, user, password,
    ''' provisional mode. The NSR comes from RetornaUltimoNSR instead of the file. A missing file,
    ''' or any exception while parsing (such as a non-numeric port), is logged and the settings are
    ''' loaded from the database for this equipment instead.
    ''' </summary>
    Function CarregarConfiguracoes() As Configuracoes
        Try
            Dim caminho As String = RetornaCaminhoArquivoConfigs()
            If File.Exists(caminho) Then
                Dim configuracoes As New Configuracoes()
                Using leitor As New StreamReader(caminho, Encoding.Default)
                    configuracoes.IP = leitor.ReadLine()
                    configuracoes.Porta = Convert.ToInt32(leitor.ReadLine())
                    configuracoes.ChaveComunicacao = Convert.ToUInt32(leitor.ReadLine())
                    Dim dataInicio As String = leitor.ReadLine()
                    ' A blank or non-date line leaves the date at Nothing (DateTime.MinValue),
                    ' which EnviarConfigs reads as "no daylight saving".
                    configuracoes.VeraoDataInicio = If(IsDate(dataInicio), Convert.ToDateTime(dataInicio), Nothing)
                    Dim dataFim As String = leitor.ReadLine()
                    configuracoes.VeraoDataFim = If(IsDate(dataFim), Convert.ToDateTime(dataFim), Nothing)
                    ' An unparsable line leaves ComunicacaoUSB False without throwing. The
                    ' provisional mode below behaves the same way and falls back to 0.
                    Boolean.TryParse(leitor.ReadLine(), configuracoes.ComunicacaoUSB)
                    ' CDec throws on a non-numeric line, which moves the whole load to the
                    ' database fallback.
                    configuracoes.BarrasDigitos = CDec(leitor.ReadLine())
                    configuracoes.Usuario = leitor.ReadLine()
                    configuracoes.Senha = leitor.ReadLine()
                    Int32.TryParse(leitor.ReadLine(), configuracoes.NumeroProvisorio)
                    configuracoes.NSR = Convert.ToInt32(RetornaUltimoNSR())
                    leitor.Close()
                End Using
                Return configuracoes
            End If
        Catch ex As Exception
            GravaErro(ex)
        End Try
        ' Reached when the file does not exist or when reading it threw.
        Return m_bancoDados.ObterConfiguracao(_numeroEquipamento)

    End Function

    ''' <summary>
    ''' Connects, sets the device clock from the PC clock, then sends the daylight-saving period.
    ''' Only the daylight-saving call reports a result, through its out flag, and a False flag there
    ''' becomes an error.
    ''' </summary>
    Public Function EnviarConfigs() As RetornoComunicacao

        Dim retorno As New RetornoComunicacao()

        Try
            retorno = Conectar()
            If retorno.Erro Then Return retorno

            Dim erro As Boolean

            ' Enviar Data Hora
            m_comRepIDX.GravarDataHora(Date.Now())

            ' Enviar Info Inverno/Verão
            If Configuracao.VeraoDataInicio <> Nothing Then
                m_comRepIDX.GravarConfigHVerao(Configuracao.VeraoDataInicio.Year, Configuracao.VeraoDataInicio.Month, Configuracao.VeraoDataInicio.Day, _
                                               Configuracao.VeraoDataFim.Year, Configuracao.VeraoDataFim.Month, Configuracao.VeraoDataFim.Day, erro)
            Else
                ' With no start date loaded, six zeros are sent for both dates.
                m_comRepIDX.GravarConfigHVerao(0, 0, 0, 0, 0, 0, erro)
            End If


            ' The out flag is read as success: False means the device rejected the period.
            If Not erro Then
                retorno.MsgErro = "Falha ao enviar horário de verão"
                retorno.Erro = True
            End If

        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao enviar as configurações" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then m_comRepIDX.Desconectar()
        End Try

        Return retorno

    End Function

    ''' <summary>
    ''' Opens its own connection, reads the device info block and keeps only the last NSR. The
    ''' connection is closed again in Finally, so callers such as ReceberRegistros have to reconnect
    ''' afterwards.
    ''' </summary>
    Public Function RetornaUltimoNSREquipamento(ByRef nsr As Integer) As RetornoComunicacao

        Dim retorno As New RetornoComunicacao()

        Dim tamanhoBobina, papelRestante, ultimoNSR As UInteger
        Dim tempoTotalLigado, quantidadeCortes, papelAcumulado As UInteger
        Dim serialNumber As String = ""

        Try
            retorno = Conectar()
            If retorno.Erro Then Return retorno

            m_comRepIDX.LerInfo(serialNumber, tamanhoBobina, papelRestante, tempoTotalLigado, quantidadeCortes, papelAcumulado, ultimoNSR)

            ' CInt throws OverflowException for values above Int32.MaxValue. The Catch below turns
            ' that into an error result.
            nsr = CInt(ultimoNSR)

        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao receber o último NSR" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then m_comRepIDX.Desconectar()
        End Try

        Return retorno
    End Function

    ''' <summary>
    ''' Connects and creates a fresh two-column table (Propriedade, Valor), then hands the open
    ''' connection to one of the two readers. Each reader disconnects in its own Finally. The REST
    ''' path runs only for an iDClass model whose VersaoFW equals exactly "318 - 618".
    ''' </summary>
    Public Function ReceberStatus(ByRef dataTableSTATUS As DataTable) As RetornoComunicacao

        Dim retorno As New RetornoComunicacao()

        retorno = Conectar()
        If retorno.Erro Then Return retorno

        dataTableSTATUS = New DataTable()
        dataTableSTATUS.Columns.Add("Propriedade", GetType(String))
        dataTableSTATUS.Columns.Add("Valor", GetType(String))

        If EhModeloRepiDClass AndAlso m_comRepIDX.VersaoFW = "318 - 618" Then
            Return ReceberStatusIdClass(dataTableSTATUS)
        End If

        Return ReceberStatusIdx(dataTableSTATUS)
    End Function

    ''' <summary>
    ''' Expects the connection to be open already, as ReceberStatus leaves it, and closes it when
    ''' done. A second call without Conectar in between therefore works on a closed connection.
    ''' </summary>
    Public Function ReceberStatusIdx(ByRef dataTableSTATUS As DataTable) As RetornoComunicacao

        Dim retorno As New RetornoComunicacao()

        Dim tamanhoBobina, papelRestante, ultimoNSR As UInteger
        Dim tempoTotalLigado, quantidadeCortes, papelAcumulado As UInteger
        Dim serialNumber As String = ""

        Try
            m_comRepIDX.LerInfo(serialNumber, tamanhoBobina, papelRestante, tempoTotalLigado, quantidadeCortes, papelAcumulado, ultimoNSR)

            AdicionarLinhaDataTable(dataTableSTATUS, "Número Serial", serialNumber)
            AdicionarLinhaDataTable(dataTableSTATUS, "Tamanho da Bobina", tamanhoBobina.ToString())
            AdicionarLinhaDataTable(dataTableSTATUS, "Restante da Bobina", papelRestante.ToString())
            ' The total powered-on time is formatted by HoraMinutos after CInt, which would throw
            ' for values above Int32.MaxValue.
            AdicionarLinhaDataTable(dataTableSTATUS, "Tempo Total Ligado", HoraMinutos(CInt(tempoTotalLigado)))
            AdicionarLinhaDataTable(dataTableSTATUS, "Quantidade de Cortes", quantidadeCortes.ToString())
            AdicionarLinhaDataTable(dataTableSTATUS, "Papel Acumulado", papelAcumulado.ToString())
            AdicionarLinhaDataTable(dataTableSTATUS, "NSR Atual", ultimoNSR.ToString())

        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao enviar as configurações" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then m_comRepIDX.Desconectar()
        End Try

        Return retorno
    End Function

    ''' <summary>
    ''' Makes one "get_system_information" REST call with the session held by the open RepCid object
    ''' and turns the fields into rows. Paper lengths arrive in tenths and are shown with a comma
    ''' decimal.
    ''' </summary>
    Public Function ReceberStatusIdClass(ByRef dataTableSTATUS As DataTable) As RetornoComunicacao

        Dim retorno As New RetornoComunicacao()

        Try
            Dim result = RestJSON.SendJson(Of InfoResult)(IpComunicacaoIdClass, "get_system_information", m_comRepIDX.iDClassSession)

            AdicionarLinhaDataTable(dataTableSTATUS, "Usuários Cadastrados", result.UserCount.ToString())
            AdicionarLinhaDataTable(dataTableSTATUS, "Digitais Cadastradas", result.TemplateCount.ToString())
            AdicionarLinhaDataTable(dataTableSTATUS, "Tempo Ligado (h)", result.Ticks.ToString())
            AdicionarLinhaDataTable(dataTableSTATUS, "Tempo Total Ligado (h)", result.UpTime.ToString())
            ' For example, CoilPaper 1234 becomes "123,4".
            AdicionarLinhaDataTable(dataTableSTATUS, "Restante da Bobina (m)", ConverterUltimoNumeroDecimal(result.CoilPaper.ToString()))
            AdicionarLinhaDataTable(dataTableSTATUS, "Total Impresso (m)", ConverterUltimoNumeroDecimal(result.TotalPaper.ToString()))
            AdicionarLinhaDataTable(dataTableSTATUS, "Quantidade de Cortes", result.Cuts.ToString())
            ' A missing (null) flag counts as False, so it is shown as "Erro" for paper status and
            ' "Não" for low paper.
            AdicionarLinhaDataTable(dataTableSTATUS, "Status Papel", If(result.PaperOK.GetValueOrDefault(), "Ok", "Erro"))
            AdicionarLinhaDataTable(dataTableSTATUS, "Pouco Papel", If(result.LowPaper.GetValueOrDefault(), "Sim", "Não"))
            AdicionarLinhaDataTable(dataTableSTATUS, "Memória Usada", result.UsoMemory.ToString())
            AdicionarLinhaDataTable(dataTableSTATUS, "Uso MRP", result.UsoMRP.ToString() & "%")
            AdicionarLinhaDataTable(dataTableSTATUS, "NSR Atual", result.LastNSR.ToString())

        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao enviar as configurações" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then m_comRepIDX.Desconectar()
        End Try

        Return retorno
    End Function

    ''' <summary>
    ''' Same connection and model dispatch as ReceberStatus, but returns a one-line summary of the
    ''' paper roll instead of a table.
    ''' </summary>
    Public Function RetornarStatusBobina(ByRef mensagem As String) As RetornoComunicacao

        Dim retorno As New RetornoComunicacao()

        retorno = Conectar()
        If retorno.Erro Then Return retorno

        If EhModeloRepiDClass AndAlso m_comRepIDX.VersaoFW = "318 - 618" Then
            retorno = ReceberStatusBobinaIdClass(mensagem)
        Else
            retorno = ReceberStatusBobinaIdx(mensagem)
        End If

        Return retorno

    End Function

    ''' <summary>
    ''' Example: LowPaper True, PaperOK False, Cuts 5, CoilPaper 123 gives "Pouco Papel, Papel com
    ''' Erro, 5 cortes (12,3 m.)". With both flags fine, the text starts with a single space.
    ''' </summary>
    Private Function ReceberStatusBobinaIdClass(ByRef status As String) As RetornoComunicacao

        Dim retorno As New RetornoComunicacao()

        Try
            Dim result = RestJSON.SendJson(Of InfoResult)(IpComunicacaoIdClass, "get_system_information", m_comRepIDX.iDClassSession)

            Dim pouco As String = If(result.LowPaper.GetValueOrDefault(), "Pouco Papel,", "")
            Dim erro As String = If(result.PaperOK.GetValueOrDefault(), "", "Papel com Erro, ")
            status = String.Format("{0} {1}{2} cortes ({3} m.)", pouco, erro, result.Cuts, ConverterUltimoNumeroDecimal(result.CoilPaper.ToString()))

        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao enviar as configurações" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then m_comRepIDX.Desconectar()
        End Try

        Return retorno
    End Function

    ''' <summary>
    ''' Remaining and total paper are divided by 10. For example, remaining 1234 and size 3000 with
    ''' 5 cuts gives "5 cortes (123,4 m. de 300 m.)", with the decimal separator taken from the
    ''' current culture.
    ''' </summary>
    Private Function ReceberStatusBobinaIdx(ByRef status As String) As RetornoComunicacao

        Dim retorno As New RetornoComunicacao()

        Dim tamanhoBobina, papelRestante, ultimoNSR As UInteger
        Dim tempoTotalLigado, quantidadeCortes, papelAcumulado As UInteger
        Dim serialNumber As String = ""

        Try
            m_comRepIDX.LerInfo(serialNumber, tamanhoBobina, papelRestante, tempoTotalLigado, quantidadeCortes, papelAcumulado, ultimoNSR)

            status = String.Format("{0} cortes ({1} m. de {2} m.)", quantidadeCortes, Convert.ToDouble(papelRestante) / 10, Convert.ToDouble(tamanhoBobina) / 10)

        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao enviar as configurações" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then m_comRepIDX.Desconectar()
        End Try

        Return retorno

    End Function

    ''' <summary>
    ''' Reuses a connection left open with Conectado True, sends the PC's current date and time, and
    ''' always closes the connection and clears Conectado afterwards.
    ''' </summary>
    Public Function EnviarDataHora() As RetornoComunicacao

        Dim retorno As New RetornoComunicacao()

        Try
            If Not Conectado Then
                retorno = Conectar()
                If retorno.Erro Then Return retorno
            End If
            m_comRepIDX.GravarDataHora(Date.Now)

        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao enviar data e hora " & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then
                m_comRepIDX.Desconectar()
                Conectado = False
            End If
        End Try

        Return retorno
    End Function

    ''' <summary>
    ''' Reads only the first line of emp_sai.txt and sends it to the device as the employer. The
    ''' file is parsed before any connection is made, so a malformed line fails without touching the
    ''' device.
    ''' </summary>
    Public Function EnviarEmpresa() As RetornoComunicacao

        Dim retorno As New RetornoComunicacao()

        Try
            Dim tipo As Integer ' Tipo = 1 - CPF, 2 - CNPJ

            Dim endereco As String
            Dim razaosocial As String
            Dim documento As String
            Dim cei As String
            Dim linha As String

            ' Carrega dados da empresas
            Using leitorEmpresa As New StreamReader(_appPath & "emp_sai.txt", System.Text.Encoding.Default)

                linha = leitorEmpresa.ReadLine()

                leitorEmpresa.Close()
            End Using

            ' Fixed-width layout: character 0 is the type ("0" gives 1, anything else 2), 1-14 the
            ' document, 71-170 the company name, 271-282 the CEI and 286-435 the address. A line
            ' shorter than 436 characters, or an empty file, throws here and ends in the Catch.
            If linha.Substring(0, 1) = "0" Then
                tipo = 1
            Else
                tipo = 2
            End If

            endereco = Tira_Acentos(linha.Substring(286, 150).Trim())
            razaosocial = Tira_Acentos(linha.Substring(71, 100).Trim())
            documento = linha.Substring(1, 14).Trim()
            cei = linha.Substring(271, 12).Trim()

            ' A blank or non-numeric CEI is sent as "0".
            If String.IsNullOrEmpty(cei) OrElse Not IsNumeric(cei) Then cei = "0"

            If Not Conectado Then
                retorno = Conectar()
                If retorno.Erro Then Return retorno
            End If
            Dim erro As Boolean
            m_comRepIDX.GravarEmpregador(documento, tipo, cei, endereco, razaosocial, erro)
            ' The out flag means success, so False is reported as a failure.
            If Not erro Then
                retorno.MsgErro = "Falha ao enviar empresa"
                retorno.Erro = True
            End If

        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao enviar empresa " & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then
                m_comRepIDX.Desconectar()
                Conectado = False
            End If
        End Try

        Return retorno
    End Function

    ''' <summary>
    ''' Processes fun_sai.txt line by line. With an empty dispositivo, each employee is written to
    ''' or removed from the connected device. Otherwise the users are collected and written to
    ''' usuarios.dat under that path, with no device connection. The PIS of every line handled is
    ''' gathered and written to envio_ok.txt at the end. A validation or write failure returns at
    ''' once, so envio_ok.txt is not rewritten, while employees already sent stay on the device.
    ''' </summary>
    Public Function EnviarFuncionarios(ByVal dispositivo As String, ByVal codigoEquipamento As Integer) As RetornoComunicacao

        Dim retorno As New RetornoComunicacao()
        Dim nome, identificador, pis, acao, senha, linhaUsr As String
        Dim barras As String
        Dim acesso As Integer = 0
        Dim erro As Boolean
        Dim listaPis As New List(Of String)
        Dim dispositivoInformado As Boolean = Not String.IsNullOrEmpty(dispositivo)
        Dim listaUsuarios = New List(Of CidUsuario)()
        Try

            m_cancelar = False

            ' In file mode no connection is opened, so m_comRepIDX may still be Nothing, which the
            ' Finally checks for.
            If Not Conectado AndAlso Not dispositivoInformado Then
                retorno = Conectar()
                If retorno.Erro Then Return retorno
            End If

            Dim pessoa As CidUsuario

            Using leitor = New StreamReader(_appPath & "fun_sai.txt", System.Text.Encoding.Default)
                While Not leitor.EndOfStream

                    ' Verifica se foi solicitado para cancelar o envio
                    If (m_cancelar) Then
                        Mensagem("Processo cancelado", MsgBoxStyle.Exclamation)
                        Exit While
                    End If

                    linhaUsr = leitor.ReadLine()

                    ' Fixed-width layout: 0-19 identifier, 24-73 name, 74-93 PIS, 94 access S/N,
                    ' 95 action, 96-101 password, 105 onward the provisional number. A line
                    ' shorter than 105 characters throws, which fails the whole batch.
                    identificador = linhaUsr.Substring(0, 20).Trim

                    nome = Tira_Acentos(linhaUsr.Substring(24, 50).Trim())
                    pis = Somente_Numeros(linhaUsr.Substring(74, 20).Trim())
                    ' Action "E" removes the employee. Any other character creates or updates it.
                    acao = linhaUsr.Substring(95, 1)
                    senha = linhaUsr.Substring(96, 6)
                    Dim numeroProvisorio As String = linhaUsr.Substring(105)

                    If linhaUsr.Substring(94, 1).ToUpper() = "S" Then
                        acesso = 1 ' Autorizado
                    Else
                        acesso = 0 ' Bloqueado
                    End If

                    ' An all-zero password is sent empty. Otherwise leading zeros are dropped, so
                    ' "001234" becomes "1234". Non-digit text makes Integer.Parse throw and fails
                    ' the batch.
                    If Integer.Parse(senha) = 0 Then
                        senha = String.Empty
                    Else
                        senha = TiraZerosEsquerda(senha)
                    End If

                    ' Verifica se CPF está correto
                    If UsaPortaria671 AndAlso Not ValidarCPF(pis) Then

                        retorno.MsgErro = "Não foi possível enviar funcionários, pois existem CPFs inválidos."
                        retorno.Erro = True
                        Return retorno
                    End If

                    'Verificar tamanho do Pis
                    If ConsistirPisNumeroGrande(pis) Then
                        retorno.MsgErro = "Pessoas com número PIS maior do que o esperado pelo equipamento: " & pis
                        retorno.Erro = True
                        Return retorno
                    End If

                    ' Computed before the action check, so removal lines also need an identifier
                    ' that FormatarBarras accepts.
                    barras = FormatarBarras(identificador)

                    If acao <> "E" Then

                        If Not ValidaNIdentificador(identificador) Then
                            retorno.MsgErro = "Não foi possível enviar funcionários. O N° Identificador deve conter somente números positivos, com valor máximo de " & ChrW(&H202D) & "2.147.483.647" & ChrW(&H202C) & "."
                            retorno.Erro = True
                            Return retorno
                        End If

                        ' The RFID comes from the identifier by default. The provisional modes
                        ' below may replace either the barcode or the RFID, but never both.
                        Dim rfid As UInteger = RetornarNumeroLidoRfId(identificador)

                        ' Verificar o número provisório
                        Select Case CType(Configuracao.NumeroProvisorio, NProvisorio)

                            Case NProvisorio.EnviarComoBarras
                                ' For example, a provisional number "123" is padded to 20
                                ' characters ("0…0123") before FormatarBarras keeps its rightmost
                                ' BarrasDigitos characters.
                                numeroProvisorio = numeroProvisorio.PadLeft(20, "0"c)
                                barras = FormatarBarras(numeroProvisorio)
                            Case NProvisorio.EnviarComoRFID
                                numeroProvisorio = numeroProvisorio.PadLeft(20, "0"c)
                                rfid = RetornarNumeroLidoRfId(numeroProvisorio)
                        End Select

                        ' Verifica se a marcação está bloqueada por teclado
                        If Configuracao.BloquearRegistroPorTeclado Then
                            identificador = "0"
                        End If

                        ' File mode: Priv is always 0 and the S/N access flag is not written.
                        ' Convert.ToUInt64 throws for an empty PIS.
                        If dispositivoInformado Then
                            pessoa = New CidUsuario()
                            pessoa.PIS = Convert.ToUInt64(pis)
                            pessoa.Nome = nome
                            pessoa.Codigo = CUInt(identificador)
                            pessoa.Senha = senha
                            pessoa.Barras = barras
                            pessoa.RFID = rfid
                            pessoa.Priv = 0
                            listaUsuarios.Add(pessoa)
                        Else

                            ' Enviar "Funcionario/Pessoa" (name, bars, etc...)

                            ' Se o modelo não for iDClass as configurações padrão são passadas por parâmetros.
                            ' No envio via iDClass as configurações padrão são definidas no corpo de envio do usuário.
                            ' Por padrão nos modelos iDClass o envio de fotos e os grupos são passados no json do usuário 
                            ' e não existe interferência populando os parâmetros com outro valor. 
                            ' O parâmetro permission(grupo do usuário) é populado com o valor de privilegio apenas.
                            If EhModeloRepiDClass Then
                                Dim grupos As String() = Nothing
                                ' iDClass receives the identifier both as the Long user id and as
                                ' the Int code. grupos is passed as Nothing, and the access flag
                                ' goes in the permission slot.
                                m_comRepIDX.iDClass_GravarUsuario(Convert.ToInt64(pis), nome, CLng(identificador), CInt(identificador), senha, barras, rfid,
                                                                  acesso, grupos, erro)
                            Else
                                ' Other models receive the RFID as an Integer, so CInt throws for
                                ' values above Int32.MaxValue.
                                m_comRepIDX.GravarUsuario(Convert.ToInt64(pis), nome, CInt(identificador), senha, barras, CInt(rfid), acesso, erro)
                            End If

                            ' On a failed write the connection is closed and the method returns at
                            ' once. The Finally then calls Desconectar a second time.
                            If Not erro Then
                                retorno.MsgErro = "Falha ao enviar funcionários"
                                retorno.Erro = True
                                m_comRepIDX.Desconectar()
                                Conectado = False
                                Return retorno
                            End If
                        End If
                        ' A PIS is recorded only after its write succeeded, or always in file
                        ' mode.
                        listaPis.Add(pis)

                    Else

                        ' In file mode a removal only records the PIS. Because only non-removal
                        ' lines enter listaUsuarios, the removed user is left out of usuarios.dat.
                        If dispositivoInformado Then
                            listaPis.Add(pis)
                        Else

                            'apaga funcionário do REPI caso tenha sido excluido no CC

                            If m_comRepIDX.LerDadosUsuario(Convert.ToInt64(pis), nome, CInt(identificador), senha, barras, CInt(identificador), 0) Then

                                m_comRepIDX.RemoverUsuario(Convert.ToInt64(pis), erro)

                                If Not erro Then
                                    retorno.MsgErro = "Falha ao apagar funcionários"
                                    retorno.Erro = True
                                    m_comRepIDX.Desconectar()
                                    Conectado = False
                                    Return retorno
                                End If

                                listaPis.Add(pis)

                            End If
                        End If
                    End If

                End While
            End Using

            ' Both files are created fresh (FileMode.Create truncates them), and both writers are
            ' closed even if GravarDados throws. digitais.dat is deleted right after, so only
            ' usuarios.dat stays on the target path.
            If dispositivoInformado Then

                Dim arquivoUsuariosIV As New System.IO.FileStream(dispositivo & "usuarios.dat", System.IO.FileMode.Create)
                Dim escritaUsuariosIV As New System.IO.BinaryWriter(arquivoUsuariosIV)

                Dim arquivoDigitaisIV As New System.IO.FileStream(dispositivo & "digitais.dat", System.IO.FileMode.Create)
                Dim escritaDigitaisIV As New System.IO.BinaryWriter(arquivoDigitaisIV)

                Try
                    RepCidUsbUserManagement.GravarDados(listaUsuarios, escritaUsuariosIV, escritaDigitaisIV)
                Finally
                    escritaUsuariosIV.Close()
                    escritaDigitaisIV.Close()
                End Try

                System.IO.File.Delete(dispositivo & "digitais.dat")

            End If

            ' envio_ok.txt is overwritten, not appended, with one PIS per line. It is empty when
            ' no line was handled.
            Using writer = New StreamWriter(_appPath & "envio_ok.txt", False, System.Text.Encoding.Default)

                For Each pisEnviado As String In listaPis
                    writer.WriteLine(pisEnviado)
                Next

            End Using

        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao enviar funcionários " & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then
                m_comRepIDX.Desconectar()
                Conectado = False
            End If
        End Try

        Return retorno
    End Function

    ''' <summary>
    ''' Network mode: an empty device path and this instance's equipment number.
    ''' </summary>
    Public Function EnviarFuncionarios() As RetornoComunicacao
        Return EnviarFuncionarios(String.Empty, _numeroEquipamento)
    End Function

    ''' <summary>
    ''' Reads the device's last NSR first, on its own connection, then reconnects and reads the AFD
    ''' records after the saved NSR. Punch records go to registros.txt, and the NSR of the last
    ''' record read is stored in the database.
    ''' </summary>
    Public Function ReceberRegistros() As RetornoComunicacao

        Dim retorno As New RetornoComunicacao()

        'declara as variaveis
        Dim registro As String = ""
        Dim nsr As String = ""
        Dim dataHora As String = ""
        Dim pis As String = ""
        Dim quantidadeRegistros As Integer = 0
        Dim nsrEquipamento As Integer = 0
        ' Taken once at the start. Configuracao.NSR is changed only by the saves below.
        Dim nsrAtual As Integer = Configuracao.NSR
        Dim ultimoNsrLido As String = String.Empty
        Try

            'zera variaveis
            m_cancelar = False

            retorno = RetornaUltimoNSREquipamento(nsrEquipamento)
            If retorno.Erro Then Return retorno

            retorno = Conectar()
            If retorno.Erro Then Return retorno

            'Caso já tenha lido os NSRs
            If nsrAtual >= nsrEquipamento Then
                Configuracao.NSR = nsrEquipamento
                m_bancoDados.SalvarConfiguracao(_numeroEquipamento, Configuracao)
                retorno.Erro = True
                retorno.MsgErro = "Não há registros a receber"
                retorno.EstiloMsg = MsgBoxStyle.Exclamation
                Return retorno
            End If

            ' registros.txt is overwritten on each run that finds new records.
            Using writer As New StreamWriter(_appPath & "registros.txt", False, System.Text.Encoding.Default)

                m_comRepIDX.BuscarAFD(nsrAtual + 1) 'for maior ou igual em vez de maior será repetido

                While m_comRepIDX.LerAFD(registro)

                    ' Verifica se foi solicitado para cancelar o envio
                    If (m_cancelar) Then
                        ' After a cancel the loop ends, but the NSR of the records already read is
                        ' still saved below, so the next run continues after them.
                        retorno.Erro = True
                        retorno.MsgErro = "Processo cancelado"
                        retorno.EstiloMsg = MsgBoxStyle.Exclamation
                        Exit While
                    End If

                    ' AFD layout: 0-8 NSR, 9 record type. Type "3" also has 10-21 date and time
                    ' and 22-33 PIS, written back as one 34-character line (9+1+12+12). A shorter
                    ' type-3 line throws and skips the NSR save.
                    Dim tipo As String = registro.Substring(9, 1)

                    If tipo = "3" Then
                        nsr = registro.Substring(0, 9)
                        dataHora = registro.Substring(10, 12)
                        pis = registro.Substring(22, 12)
                        writer.Write(nsr)
                        writer.Write(tipo)
                        writer.Write(dataHora)
                        writer.WriteLine(pis)
                    End If

                    ' Every record type advances ultimoNsrLido, so the saved NSR moves past
                    ' non-punch records as well.
                    ultimoNsrLido = registro.Substring(0, 9)
                    quantidadeRegistros = quantidadeRegistros + 1

                End While

            End Using

            If quantidadeRegistros > 0 Then
                ' For example, "000000123" becomes "123" and then 123.
                Configuracao.NSR = Convert.ToInt32(TiraZerosEsquerda(ultimoNsrLido)) ' Salva o último NSR lido
                m_bancoDados.SalvarConfiguracao(_numeroEquipamento, Configuracao)
            End If

        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao receber marcações " & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then m_comRepIDX.Desconectar()
        End Try

        Return retorno
    End Function

    ''' <summary>
    ''' Adds three columns to the caller's table, so a table that already has them makes Columns.Add
    ''' throw. One row is added per device user with at least one fingerprint, holding the PIS, the
    ''' name and the template count. If connecting fails, the method returns before any column is
    ''' added.
    ''' </summary>
    Public Function ListarDigitais(ByRef tabelaDigitais As DataTable) As RetornoComunicacao

        Dim retorno As New RetornoComunicacao()

        Dim pis As Long
        Dim nome As String = ""
        Dim senha As String = ""
        Dim barras As String = ""
        Dim idUsuario, privilegio, verifica, tamNome As Integer
        Dim numeroTemplate, numeroDigitais As Integer

        Try
            retorno = Conectar()
            m_cancelar = False
            If retorno.Erro Then Return retorno

            tabelaDigitais.Columns.Add("documento", GetType(String))
            tabelaDigitais.Columns.Add("nome", GetType(String))
            tabelaDigitais.Columns.Add("numeroDigitais", GetType(Integer))

            ' Users are read only when CarregarUsuarios returns True. Otherwise the table keeps
            ' its columns and no rows.
            If m_comRepIDX.CarregarUsuarios(True, numeroTemplate) Then

                While m_comRepIDX.LerUsuario(pis, nome, idUsuario, senha, barras, privilegio, verifica, tamNome)

                    If m_cancelar Then
                        Exit While
                    End If

                    numeroDigitais = 0

                    ' The count is reset to 0 before each call, so a user for whom the call sets
                    ' nothing is skipped instead of reusing the previous count.
                    m_comRepIDX.CarregarTemplatesUsuario(pis, numeroDigitais)

                    If numeroDigitais > 0 Then
                        tabelaDigitais.Rows.Add(CStr(pis), nome, numeroDigitais)
                    End If

                End While

            End If

        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao listar biometrias" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then m_comRepIDX.Desconectar()
        End Try

        Return retorno
    End Function

    ''' <summary>
    ''' For each PIS in the list, reads every template stored on the device and decodes it from
    ''' base64 to bytes. All rows are saved in one SalvarDigital call after the loop, so an
    ''' exception saves nothing, while a cancel still saves the rows collected so far.
    ''' </summary>
    Public Function ReceberDigitais(ByVal listaDigitaisReceber As List(Of String)) As RetornoComunicacao

        Dim retorno As New RetornoComunicacao()

        Dim qtdDigitais As Integer
        Dim templateRepiStr As String
        Dim templateRepiBytes As Byte()
        Dim digitais As New DataTable()

        digitais.Columns.Add("documento", GetType(String))
        digitais.Columns.Add("template", GetType(Byte()))
        digitais.Columns.Add("dedo", GetType(Integer))

        templateRepiStr = String.Empty

        Try
            retorno = Conectar()
            m_cancelar = False
            If retorno.Erro Then Return retorno

            For indice As Integer = 0 To listaDigitaisReceber.Count - 1

                If m_cancelar Then
                    Exit For
                End If

                ' Convert.ToInt64 throws for a non-numeric entry, which fails the whole operation
                ' before anything is saved.
                m_comRepIDX.CarregarTemplatesUsuario(Convert.ToInt64(listaDigitaisReceber(indice)), qtdDigitais)

                ' The "dedo" column holds the 1-based read order on the device, not a finger
                ' identity.
                For digitalAtual As Integer = 1 To qtdDigitais

                    m_comRepIDX.LerTemplateStr(templateRepiStr)

                    templateRepiBytes = Convert.FromBase64String(templateRepiStr)

                    digitais.Rows.Add(listaDigitaisReceber(indice), templateRepiBytes, digitalAtual)

                Next

            Next

            m_funcionariosDigitais.SalvarDigital(digitais) ' Salva digitais

        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao receber biometrias" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then m_comRepIDX.Desconectar()
        End Try

        Return retorno

    End Function

    ''' <summary>
    ''' Erases all templates of each listed PIS and stops at the first failure. Erasures done before
    ''' the failure stay done, and an entry that is not numeric throws.
    ''' </summary>
    Public Function ApagarDigitais(ByVal listaDigitaisApagar As List(Of String)) As RetornoComunicacao

        Dim retorno As New RetornoComunicacao()

        Dim erro As Boolean

        Try
            retorno = Conectar()
            m_cancelar = False
            If retorno.Erro Then Return retorno

            For indice As Integer = 0 To listaDigitaisApagar.Count - 1

                If m_cancelar Then
                    Exit For
                End If

                m_comRepIDX.ApagarTemplatesUsuario(Convert.ToInt64(listaDigitaisApagar(indice)), erro)

                If Not erro Then
                    retorno.MsgErro = "Falha ao apagar biometrias."
                    retorno.Erro = True
                    Exit For
                End If

            Next

        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao apagar biometrias" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then m_comRepIDX.Desconectar()
        End Try

        Return retorno
    End Function

    ''' <summary>
    ''' Sends template rows (documento, template) to the device. For each document, the device's
    ''' existing templates are erased once, before its first row. An employee missing from the
    ''' device is first created from the database, and then nothing is erased. Rows of one document
    ''' must be adjacent: coming back to an earlier document erases the templates just sent for it.
    ''' </summary>
    Public Function EnviarDigitais(ByVal listaDigitaisEnviar As DataTable) As RetornoComunicacao

        Dim retorno As New RetornoComunicacao()
        Dim templateRepi As String = String.Empty
        Dim templateRepiBase64 As String = String.Empty
        Dim documento As String = String.Empty
        Dim ultimoDocumento As String = String.Empty
        Dim documentoJaApagadoDigitais As Boolean

        Dim nome As String = String.Empty
        Dim senha As String = String.Empty
        Dim barras As String = String.Empty
        Dim identificador, privilegio, verifica As Integer
        Dim envioOk As Boolean

        Try
            retorno = Conectar()
            m_cancelar = False
            If retorno.Erro Then Return retorno

            For Each digital As DataRow In listaDigitaisEnviar.Rows

                documento = Somente_Numeros(CStr(digital("documento")))

                ' A PIS too large for the device ends the whole send, leaving earlier rows sent.
                If ConsistirPisNumeroGrande(documento) Then
                    retorno.MsgErro = "Pessoas com número PIS maior do que o esperado pelo equipamento: " & documento
                    retorno.Erro = True
                    Return retorno
                End If

                ' Text starting with this 8-character marker is sent unchanged. Any other text is
                ' encoded as ASCII bytes in base64. Text shorter than 8 characters makes Substring
                ' throw.
                If digital("template").ToString().Substring(0, 8) = "SUNSUzIx" Then
                    'Caso seja um template SUPREMA
                    templateRepiBase64 = digital("template").ToString()
                Else
                    'Codifica template para base64
                    templateRepi = digital("template").ToString()
                    templateRepiBase64 = Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(templateRepi))
                End If

                ' True here means "erase pending": it is set on the first row of a new document.
                If documento <> ultimoDocumento Then
                    documentoJaApagadoDigitais = True
                End If

                ultimoDocumento = documento

                If m_cancelar Then
                    Exit For
                End If

                ' Verifica se existe funcionário cadastrado no equipamento
                If Not m_comRepIDX.LerDadosUsuario(Convert.ToInt64(documento), nome, identificador, senha, barras, privilegio, verifica) Then

                    ' Caso não exista, envia funcionário do banco para o equipamento
                    envioOk = EnviarFuncionarioDoBanco(documento)

                    If Not envioOk Then
                        retorno.MsgErro = "Falha ao enviar funcionários"
                        retorno.Erro = True
                        m_comRepIDX.Desconectar()
                        Conectado = False
                        Return retorno
                    End If

                    ' A user just created has no templates, so the erase is skipped.
                    documentoJaApagadoDigitais = False

                End If


                ' Na primeira biometria de cada PIS, as digitais existentes no equipamento são apagadas previamente, para então continuar as gravações
                If documentoJaApagadoDigitais Then

                    ApagarBiometriasFuncionario(documento)

                    documentoJaApagadoDigitais = False

                End If

                ' Envia digitais
                m_comRepIDX.GravarTemplateUsuarioStr(Convert.ToInt64(documento), templateRepiBase64, envioOk)

                If Not envioOk Then
                    retorno.MsgErro = "Falha ao enviar biometrias."
                    retorno.Erro = True
                    Exit For
                End If



            Next

        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao enviar biometrias" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then
                m_comRepIDX.Desconectar()
                Conectado = False
            End If
        End Try

        Return retorno
    End Function

    ''' <summary>
    ''' Only sets the flag. It takes effect at the next per-item check inside a running loop of one
    ''' of the batch methods.
    ''' </summary>
    Public Sub Cancelar()
        m_cancelar = True
    End Sub

    ''' <summary>
    ''' Makes up to three attempts in a row with no pause between them and returns on the first
    ''' success. After three failures it returns the last attempt's error.
    ''' </summary>
    Public Function Conectar() As RetornoComunicacao

        Dim retorno As New RetornoComunicacao()

        For tentativa As Integer = 1 To 3

            retorno = TentarConectar()

            If Not retorno.Erro Then Return retorno

        Next
        Return retorno
    End Function

    ''' <summary>
    ''' Captures one finger. With the IdBio reader setting, a local reader returns the image,
    ''' template and quality, and no device connection is opened. Otherwise a Futronic scanner
    ''' captures raw pixels and the connected device extracts the template. In that path the quality
    ''' is written only for iDClass models, from RestJSON.LastQuality, and the caller's value stays
    ''' unchanged for other models.
    ''' </summary>
    Public Function CapturarDigital(ByRef template As Byte(), ByRef imagem As Bitmap, ByRef qualidade As Integer) As RetornoComunicacao

        Dim retorno As New RetornoComunicacao()

        Try

            If ConsultarConfiguracoesHamster() = TipoBiometria.IdBio Then

                Dim imagemDigital As Idbio.ImagemDigital = Nothing

                Dim leitorIdBio = New Idbio()

                ' Returns before any capture, and FinalizarScanner is not called in this case.
                If Not leitorIdBio.VerificarDispositivoConectado() Then
                    retorno.Erro = True
                    retorno.MsgErro = "Falha ao conectar com o leitor biométrico."
                    Return retorno
                End If

                leitorIdBio.CapturarDigital(imagemDigital)

                imagem = leitorIdBio.ImageBufferToBitmap(imagemDigital.imageBuf, imagemDigital.largura, imagemDigital.altura)

                template = Convert.FromBase64String(imagemDigital.template)

                qualidade = imagemDigital.qualidade

                ' Reached only when the capture succeeds. An exception above skips it.
                leitorIdBio.FinalizarScanner()

            Else

                Dim futronic = New FutronicFS80()

                Dim templateExtraido As Byte() = Nothing

                Dim DedoCapturado As FutronicFS80.ImagemDigital = New FutronicFS80.ImagemDigital()

                retorno = Conectar()

                If retorno.Erro Then Return retorno

                If Not futronic.CapturarDigital(DedoCapturado) Then
                    retorno.Erro = True
                    retorno.MsgErro = "Não foi possível capturar digital."
                    Return retorno
                End If

                If Not m_comRepIDX.ExtractTemplate(DedoCapturado.Dados, DedoCapturado.Largura, DedoCapturado.Altura, templateExtraido) Then
                    retorno.Erro = True
                    retorno.MsgErro = "Erro ao extrair template."
                    Return retorno
                End If

                ' The size limit: a 60-byte template is rejected, a 61-byte one is accepted.
                If templateExtraido.Length <= 60 Then
                    retorno.Erro = True
                    retorno.MsgErro = "Qualidade do template insuficiente."
                    Return retorno
                End If

                imagem = DedoCapturado.Imagem
                template = templateExtraido

                If EhModeloRepiDClass Then
                    qualidade = RestJSON.LastQuality
                End If

            End If

        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao capturar digital" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then m_comRepIDX.Desconectar()
        End Try
        Return retorno
    End Function

    ''' <summary>
    ''' Merges three captures of the same finger into one template: locally for IdBio readers, or
    ''' through a device connection otherwise. Both paths report a merge failure with the same
    ''' message.
    ''' </summary>
    Public Function JuntarTemplates(ByVal template1 As Byte(), ByVal template2 As Byte(), ByVal template3 As Byte(), ByRef template_juntada As Byte()) As RetornoComunicacao

        Dim retorno As New RetornoComunicacao()

        Try

            If ConsultarConfiguracoesHamster() = TipoBiometria.IdBio Then

                Dim leitorIdBio As New Idbio()

                If Not leitorIdBio.MergeTemplates(template1, template2, template3, template_juntada) Then

                    retorno.Erro = True
                    retorno.MsgErro = "As digitais não conferem ou a qualidade está muito baixa. Tente novamente."
                    Return retorno

                End If

            Else

                retorno = Conectar()
                If retorno.Erro Then Return retorno

                If Not m_comRepIDX.JoinTemplates(template1, template2, template3, template_juntada) Then
                    retorno.Erro = True
                    retorno.MsgErro = "As digitais não conferem ou a qualidade está muito baixa. Tente novamente."
                    Return retorno
                End If

            End If

        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao montar template" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then m_comRepIDX.Desconectar()
        End Try

        Return retorno
    End Function

#Region "Métodos privados"

    ''' <summary>
    ''' One connection attempt. A host name is first resolved through DNS for the plain connection,
    ''' while iDClass uses the https URL built from the raw IP text. Credentials are copied onto the
    ''' RepCid object only when both user and password are non-empty; otherwise whatever login and
    ''' password it already holds are used. Exceptions here are turned into messages and not logged.
    ''' </summary>
    Private Function TentarConectar() As RetornoComunicacao

        Dim retorno As New RetornoComunicacao()

        Dim ip As String = Configuracao.IP

        Try

            Conectado = False

            Dim enderecoIp As System.Net.IPAddress = Nothing

            If Not System.Net.IPAddress.TryParse(ip, enderecoIp) Then
                ' Uses the first address DNS returns. A lookup failure raises SocketException,
                ' reported as "IP inválido".
                ip = System.Net.Dns.GetHostEntry(Configuracao.IP).AddressList(0).ToString()
            End If

            'Conecta
            If m_comRepIDX Is Nothing Then
                m_comRepIDX = New RepCid()
                ' Set only when the object is created. A reused object keeps its value.
                m_comRepIDX.ConnectTimeout = 10000
            End If

            If EhModeloRepiDClass AndAlso Not String.IsNullOrEmpty(Configuracao.Usuario) AndAlso
                Not String.IsNullOrEmpty(Configuracao.Senha) Then

                m_comRepIDX.iDClassLogin = Configuracao.Usuario
                m_comRepIDX.iDClassPassword = Configuracao.Senha


            End If

            Dim retornoConexao As ErrosRep

            If EhModeloRepiDClass Then
                retornoConexao = m_comRepIDX.iDClass_Conectar(IpComunicacaoIdClass, m_comRepIDX.iDClassLogin, m_comRepIDX.iDClassPassword)
            Else
                retornoConexao = m_comRepIDX.Conectar(ip, Configuracao.Porta, Configuracao.ChaveComunicacao)
            End If

            If retornoConexao <> ErrosRep.OK Then
                retorno.Erro = True
                retorno.MsgErro = RetornarMensagemErroConexao(retornoConexao)
                retorno.EstiloMsg = MsgBoxStyle.Critical
                Return retorno
            End If

            Conectado = True

        Catch socketEx As System.Net.Sockets.SocketException
            retorno.Erro = True
            retorno.MsgErro = "IP inválido"
            retorno.EstiloMsg = MsgBoxStyle.Critical

        Catch ex As Exception
            retorno.Erro = True
            retorno.MsgErro = "Houve um erro inesperado"
            retorno.EstiloMsg = MsgBoxStyle.Critical
        End Try
        Return retorno
    End Function

    ''' <summary>
    ''' Loads one employee from the funcionarios table by document and writes it to the device, with
    ''' the same barcode, RFID, provisional-number and keypad rules as EnviarFuncionarios. The
    ''' "master" column is passed where EnviarFuncionarios passes the S/N access flag. The returned
    ''' Boolean is the write's out flag (True means success), not an access setting.
    ''' </summary>
    Private Function EnviarFuncionarioDoBanco(ByVal documento As String) As Boolean

        Dim sDoc As Long
        Dim sNome As String
        Dim sNIdentificador As String
        Dim sSenha As String
        Dim sBarras As String
        Dim sNProv As String
        Dim nPrivilegio As Integer
        Dim rfid As UInteger
        Dim acesso As Boolean
        Dim usuarios As DataTable

        usuarios = m_bancoDados.RetornaTabela(String.Format("select {0} as documento, nome, n_identificador, senha_equipamento, master, n_provisorio from funcionarios where {1}",
                                                       m_funcionariosDigitais.RetornarTipoDocumentoSelect(),
                                                       m_funcionariosDigitais.RetornarCondicaoPorTipoDocumento(documento)))

        ' Only the first row is used. With no matching row, Rows(0) throws to the caller.
        sDoc = Convert.ToInt64(Somente_Numeros(usuarios.Rows(0)("documento")))
        sNome = usuarios.Rows(0)("nome").ToString()
        ' The identifier is padded to 20 characters, so the RFID's last-8-characters branch always
        ' has enough characters, and FormatarBarras cuts the barcode from the right.
        sNIdentificador = usuarios.Rows(0)("n_identificador").ToString().PadLeft(20, "0"c)
        sBarras = FormatarBarras(sNIdentificador)
        sSenha = TiraZerosEsquerda(usuarios.Rows(0)("senha_equipamento").ToString())
        nPrivilegio = Convert.ToInt32(usuarios.Rows(0)("master"))
        sNProv = usuarios.Rows(0)("n_provisorio").ToString().PadLeft(20, "0"c)
        rfid = RetornarNumeroLidoRfId(sNIdentificador)

        ' Verificar o número provisório
        Select Case CType(Configuracao.NumeroProvisorio, NProvisorio)

            Case NProvisorio.EnviarComoBarras
                sBarras = FormatarBarras(sNProv)
            Case NProvisorio.EnviarComoRFID
                rfid = RetornarNumeroLidoRfId(sNProv)
        End Select

        ' Verifica se a marcação está bloqueada por teclado
        If Configuracao.BloquearRegistroPorTeclado Then
            sNIdentificador = "0"
        End If

        ' Se o modelo não for iDClass as configurações padrão são passadas por parâmetros.
        ' No envio via iDClass as configurações padrão são definidas no corpo de envio do usuário.
        ' Por padrão nos modelos iDClass o envio de fotos e os grupos são passados no json do usuário 
        ' e não existe interferência populando os parâmetros com outro valor. 
        ' O parâmetro permission(grupo do usuário) é populado com o valor de privilegio apenas.
        If EhModeloRepiDClass Then
            Dim grupos As String() = Nothing
            m_comRepIDX.iDClass_GravarUsuario(sDoc, sNome, CLng(sNIdentificador), CInt(sNIdentificador), sSenha, sBarras, rfid,
                                              nPrivilegio, grupos, acesso)
        Else
            m_comRepIDX.GravarUsuario(sDoc, sNome, Convert.ToInt32(sNIdentificador), sSenha, sBarras, CInt(rfid), nPrivilegio, acesso)
        End If

        Return acesso
    End Function

    ''' <summary>
    ''' ErroOutro and any value not listed fall through to the generic message. An authentication
    ''' error gets different wording for iDClass models, whose login also uses user and password.
    ''' </summary>
    Private Function RetornarMensagemErroConexao(ByVal retornoConexao As ErrosRep) As String

        Select Case retornoConexao
            Case ErrosRep.ErroConexao
                Return "Houve um erro ao conectar com o equipamento."
            Case ErrosRep.ErroAutenticacao
                Return If(EhModeloRepiDClass, "Erro ao comunicar. Verifique se usuário, senha e chave de comunicação estão corretos.", "Erro na chave de comunicação.")
            Case ErrosRep.ErroNaoOcioso
                Return "Não foi possível comunicar com o equipamento, verifique se ele está sendo utilizado."
            Case Else
                Return "Houve um erro na comunicação."
        End Select
    End Function

    ' Função usada para retornar o número lido do CrachaDePRoximidade
    Private Function RetornarNumeroLidoRfId(ByVal nIdentificador As String) As UInteger

        Dim codigo1, codigo2 As Integer
        codigo1 = 0
        codigo2 = 0

        ' Decimal format: the whole identifier is the RFID, for example "00000000000000012345"
        ' gives 12345. An empty identifier gives 0.
        If Configuracao.TipoFormatoRFID = TipoRfid.FormatoDecimal Then

            TiraZerosEsquerda(nIdentificador)

            If (String.IsNullOrEmpty(nIdentificador)) Then
                Return 0
            Else
                Return CUInt(nIdentificador)
            End If

        Else

            Dim codigosSeparados As String()

            ' Separa os numeros da string

            If (nIdentificador.Contains(",")) Then

                codigosSeparados = nIdentificador.Split(","c)

                codigo1 = CInt(codigosSeparados(0))
                codigo2 = CInt(codigosSeparados(1))

            Else

                ' Retorna somente os últimos 8 digitos
                nIdentificador = nIdentificador.Substring(nIdentificador.Length - 8)

                codigo1 = CInt(nIdentificador.Substring(0, 3))
                codigo2 = CInt(nIdentificador.Substring(3))

            End If

            Return CUInt(codigo1 * 65536 + codigo2)

        End If

    End Function

    ''' <summary>
    ''' Keeps the rightmost BarrasDigitos characters. With 10 digits, "00000000000000012345" becomes
    ''' "0000012345" and keeps its leading zeros. A value that is zero or not numeric becomes empty,
    ''' so no barcode is sent.
    ''' </summary>
    Private Function FormatarBarras(ByVal barras As String) As String

        If barras.Length > Configuracao.BarrasDigitos Then barras = barras.Substring(Convert.ToInt32(barras.Length - Configuracao.BarrasDigitos))

        Dim barrasInt As Long
        Long.TryParse(barras, barrasInt)

        If barrasInt = 0 Then
            barras = String.Empty
        End If
        Return barras
    End Function

    ''' <summary>
    ''' Works on the connection that is already open and does not connect or disconnect. The out
    ''' flag means success. Failures come back in the result instead of being thrown.
    ''' </summary>
    Private Function ApagarBiometriasFuncionario(ByVal documento As String) As RetornoComunicacao

        Dim retorno As New RetornoComunicacao()

        Dim erro As Boolean

        Try
            m_comRepIDX.ApagarTemplatesUsuario(Convert.ToInt64(documento), erro)
            If Not erro Then
                retorno.MsgErro = "Houve um erro ao apagar biometrias."
                retorno.Erro = True
            End If

        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao apagar biometrias" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        End Try

        Return retorno
    End Function

    ''' <summary>
    ''' Treats the last digit as tenths and inserts a comma before it: "1234" becomes "123,4". A
    ''' single digit comes back unchanged, so "5" stays "5".
    ''' </summary>
    Private Function ConverterUltimoNumeroDecimal(ByVal numero As String) As String

        If numero.Length = 1 Then Return numero

        Return numero.Substring(0, numero.Length - 1) & "," & numero.Substring(numero.Length - 1)
    End Function

    ''' <summary>
    ''' Reads the reader type from the configs table, matching the name case-insensitively through
    ''' ucase. A missing row leaves 0 and selects Futronic, and only 1 selects IdBio. A non-numeric
    ''' value throws to the caller's Catch.
    ''' </summary>
    Private Function ConsultarConfiguracoesHamster() As TipoBiometria

        Dim consulta As DataTable = m_bancoDados.RetornaTabela("select valor from configs where ucase(nome) = 'CONTROLIDHAMSTER'")

        Dim valorTipoHamster As Integer
        If consulta.Rows.Count <> 0 Then valorTipoHamster = Convert.ToInt32(consulta.Rows(0)(0).ToString())

        If valorTipoHamster = TipoBiometria.IdBio Then
            Return TipoBiometria.IdBio
        Else
            Return TipoBiometria.Futronic
        End If

    End Function

#End Region

End Class
