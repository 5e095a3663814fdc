''' <summary>
''' Checks what frmCONFIG, frmENVIAR, Executar and Comunicacao send to and read from the equipment,
''' whose received data is read back through Terminal as "key=value" lines. Employee and company
''' input comes from the fixed-width fun_sai.txt and emp_sai.txt files; results appear as terminal
''' lines, registros.txt, envio_ok.txt and messages. Funcionario builds those input lines, Usuario
''' splits the terminal's USR lines into fields, and Configurar edits the stored config of equipment
''' 1. Configurar must run before the Comunicacao instance under test is created.
''' </summary>
Public Class TerminalTestes

    Private Shared Function Valor(ByVal chave As String, Optional ByVal porta As Integer = 1818) As String
        ' Returns the text after the first "key=" line, e.g. "horario_verao=2030-11-01|2031-02-20"
        ' gives "2030-11-01|2031-02-20"; First throws if the terminal holds no such line.
        Return Terminal(porta).First(Function(l) l.StartsWith(chave & "=")).Substring(chave.Length + 1)
    End Function

    <Fact>
    Public Sub EnviarMandaDataHoraEHorarioDeVeraoEChaveErradaEhRecusada()
        Dim form = Abrir(Of frmCONFIG)()
        form.chkVERAO.Checked = True
        form.mskVERAO_INI.Text = "01/11/2030"
        form.mskVERAO_FIM.Text = "20/02/2031"
        Clicar(form, "btnENVIAR_Click")
        Assert.Equal("Configurações enviadas com sucesso", UltimaMensagem())
        ' The form's dd/MM/yyyy dates reach the terminal as yyyy-MM-dd.
        Assert.Equal("2030-11-01|2031-02-20", Valor("horario_verao"))
        Assert.Equal(Now.ToString("yyyy-MM-dd"), Valor("data_hora").Substring(0, 10))

        ' Changes stay on the same form, so the wrong key "9" is still set when the IP is changed
        ' below.
        form.txtCHAVECOMUNICACAO.Text = "9"
        Clicar(form, "btnENVIAR_Click")
        Assert.Equal("Erro na chave de comunicação.", UltimaMensagem())

        form.txtENDERECOIP.Text = "10.0.0.1"
        Clicar(form, "btnENVIAR_Click")
        Assert.Equal("Houve um erro ao conectar com o equipamento.", UltimaMensagem())
    End Sub

    <Fact>
    Public Sub StatusDoIdxEDoIdClass()
        AdicionarAoTerminal("AFD=0000000073150120270800012345678919")
        Dim form = Abrir(Of frmCONFIG)()
        Clicar(form, "lnkSTATUS_LinkClicked")
        Assert.Equal("Status recebido com sucesso", UltimaMensagem())
        Dim status = CType(form.dgvSTATUS.DataSource, DataTable)
        ' These values are what status reports with only the one record added above.
        Assert.Equal("3000", status.Select("Propriedade = 'Tamanho da Bobina'")(0)(1))
        Assert.Equal("7", status.Select("Propriedade = 'NSR Atual'")(0)(1))

        EhModeloRepiDClass = True
        ' Port 443 here differs from the 1818 default used elsewhere.
        Sql("UPDATE equipamentos SET config = '127.0.0.1\443\0\\\False\10\admin\admin\0\0\0\False\'")
        form = Abrir(Of frmCONFIG)()
        Clicar(form, "lnkSTATUS_LinkClicked")
        status = CType(form.dgvSTATUS.DataSource, DataTable)
        Assert.Equal("300,0", status.Select("Propriedade = 'Restante da Bobina (m)'")(0)(1))
        Assert.Equal("Não", status.Select("Propriedade = 'Pouco Papel'")(0)(1))
        Assert.Equal("0", status.Select("Propriedade = 'Usuários Cadastrados'")(0)(1))

        form.txtSENHA.Text = "errada"
        Clicar(form, "lnkSTATUS_LinkClicked")
        Assert.Equal("Erro ao comunicar. Verifique se usuário, senha e chave de comunicação estão corretos.", UltimaMensagem())
    End Sub

    Private Shared Function Funcionario(ByVal identificador As String, ByVal nome As String, ByVal documento As String,
                                        Optional ByVal acao As String = "I", Optional ByVal provisorio As String = "") As String
        ' Layout: identifier zero-padded to 20 (columns 0–19), 4 spaces, name padded to 50,
        ' document padded to 20, "S", the action ("I" includes, "E" deletes), "000000", 3 spaces,
        ' then the provisional number. Longer values are not cut, so a 20-character document keeps
        ' the layout.
        Return identificador.PadLeft(20, "0"c) & "    " & nome.PadRight(50) & documento.PadRight(20) & "S" & acao & "000000   " & provisorio
    End Function

    Private Shared Function Usuario(ByVal documento As String) As String()
        Dim linha = Terminal().FirstOrDefault(Function(l) l.StartsWith("USR=" & documento & "|"))
        ' The USR line's fields after the prefix, or Nothing when the document is not on the
        ' terminal; tests use field 1 as the name, 2 as the identifier, 4 as barcode and 5 as
        ' RFID.
        Return If(linha Is Nothing, Nothing, linha.Substring(4).Split("|"c))
    End Function

    Private Shared Sub Configurar(ByVal alterar As Action(Of Comunicacao.Configuracoes))
        ' Reads, alters and saves in one step; a Comunicacao built earlier would not see the
        ' change.
        Dim config = New BancoDeDados().ObterConfiguracao(1)
        alterar(config)
        Call New BancoDeDados().SalvarConfiguracao(1, config)
    End Sub

    <Fact>
    Public Sub DataHoraSemAtendimento()
        Assert.Equal(0, Executar("1 ENV /datahora"))
        Assert.Equal("Data e hora enviadas com sucesso", UltimaMensagem())
        Assert.Equal(Now.ToString("yyyy-MM-dd"), Valor("data_hora").Substring(0, 10))
    End Sub

    <Fact>
    Public Sub EnviarEmpresaDoEmpSai()
        ' Fields: type "1", document padded to 70, name to 200, a 15-wide number and a 150-wide
        ' address. The terminal gets them reordered with accents removed ("AÇÚCAR" becomes
        ' "ACUCAR").
        File.WriteAllText(Arquivo("emp_sai.txt"), ("1" & "12345678000199".PadRight(70) & "EMPRESA AÇÚCAR LTDA".PadRight(200) & "123456789012".PadRight(15) & "RUA DAS FLORES, 10".PadRight(150)) & vbCrLf)
        ' With _silence cleared, message boxes are read from Caixas rather than UltimaMensagem.
        _silence = False
        Dim form = Abrir(Of frmENVIAR)()
        Clicar(form, "lnkEMPRESA_LinkClicked")
        Assert.Equal("Empresa enviada com sucesso", Caixas.Last())
        Assert.Equal("12345678000199|2|123456789012|RUA DAS FLORES, 10|EMPRESA ACUCAR LTDA", Valor("empregador"))
    End Sub

    <Fact>
    Public Sub EnviarFuncionariosIncluiEApagaEListaEmEnvioOk()
        _silence = False
        Dim form = Abrir(Of frmENVIAR)()
        File.WriteAllLines(Arquivo("fun_sai.txt"), {Funcionario("123", "JOSÉ DA SILVA", PIS), Funcionario("7", "MARIA", "20987654327")})
        Clicar(form, "lnkFUNCIONARIOS_LinkClicked")
        Assert.Equal("Funcionários enviados com sucesso", Caixas.Last())
        Assert.Equal("JOSE DA SILVA", Usuario(PIS)(1))
        Assert.Equal("7", Usuario("20987654327")(2))

        ' Deleting "11111111116", which was never on the terminal, does not fail the send;
        ' envio_ok.txt still lists only "20987654327".
        File.WriteAllLines(Arquivo("fun_sai.txt"), {Funcionario("7", "MARIA", "20987654327", "E"), Funcionario("8", "NINGUEM", "11111111116", "E")})
        Configurar(Sub(c) c.ComunicacaoUSB = True)
        Assert.Equal(0, Executar("1 ENV /lista"))
        Assert.Equal("Funcionários enviados com sucesso", UltimaMensagem())
        Assert.True(Usuario("20987654327") Is Nothing)
        Assert.Equal("20987654327", File.ReadAllText(Arquivo("envio_ok.txt")).Trim())
    End Sub

    <Fact>
    Public Sub FunSaiRecusaCpfPisEIdentificadorInvalidos()
        Dim com As New Comunicacao(1)
        File.WriteAllLines(Arquivo("fun_sai.txt"), {Funcionario("1", "A", "99999999999999999999")})
        Assert.Equal("Pessoas com número PIS maior do que o esperado pelo equipamento: 99999999999999999999", com.EnviarFuncionarios().MsgErro)
        File.WriteAllLines(Arquivo("fun_sai.txt"), {Funcionario("-5", "A", PIS)})
        Assert.Contains("O N° Identificador deve conter somente números positivos", com.EnviarFuncionarios().MsgErro)
        File.WriteAllLines(Arquivo("fun_sai.txt"), {Funcionario("1", "A", "12345678900")})
        ' The same 11-digit document is refused as an invalid CPF only once UsaPortaria671 is set.
        UsaPortaria671 = True
        Assert.Equal("Não foi possível enviar funcionários, pois existem CPFs inválidos.", com.EnviarFuncionarios().MsgErro)
        ' A line too short for the layout ends in the generic error, not an exception.
        File.WriteAllLines(Arquivo("fun_sai.txt"), {"curta"})
        Assert.Contains("Houve um erro ao enviar funcionários", com.EnviarFuncionarios().MsgErro)
        ' None of the rejected sends reached the terminal or wrote envio_ok.txt.
        Assert.True(Usuario("12345678900") Is Nothing)
        Assert.False(File.Exists(Arquivo("envio_ok.txt")))
    End Sub

    <Fact>
    Public Sub FormatosDeBarrasERfid()
        File.WriteAllLines(Arquivo("fun_sai.txt"), {Funcionario("12345678", "A", PIS, provisorio:="999")})
        Assert.False(New Comunicacao(1).EnviarFuncionarios().Erro)
        Assert.Equal("0012345678", Usuario(PIS)(4))
        ' By default the identifier "12345678" is zero-padded to 10 for the barcode, and the RFID
        ' is 123 * 65536 + 45678 = 8106606.
        Assert.Equal((123 * 65536 + 45678).ToString(), Usuario(PIS)(5))

        Configurar(Sub(c)
                       ' With 4 digits the barcode keeps the last four, "5678"; decimal RFID sends
                       ' the identifier as is.
                       c.BarrasDigitos = 4
                       c.TipoFormatoRFID = Comunicacao.TipoRfid.FormatoDecimal
                   End Sub)
        Assert.False(New Comunicacao(1).EnviarFuncionarios().Erro)
        Assert.Equal("5678", Usuario(PIS)(4))
        Assert.Equal("12345678", Usuario(PIS)(5))

        Configurar(Sub(c)
                       ' BarrasDigitos stays 4, so the provisional number "999" becomes "0999";
                       ' the keyboard block turns field 2 into "0".
                       c.NumeroProvisorio = Comunicacao.NProvisorio.EnviarComoBarras
                       c.BloquearRegistroPorTeclado = True
                   End Sub)
        Assert.False(New Comunicacao(1).EnviarFuncionarios().Erro)
        Assert.Equal("0999", Usuario(PIS)(4))
        Assert.Equal("0", Usuario(PIS)(2))

        Configurar(Sub(c) c.NumeroProvisorio = Comunicacao.NProvisorio.EnviarComoRFID)
        Assert.False(New Comunicacao(1).EnviarFuncionarios().Erro)
        Assert.Equal("999", Usuario(PIS)(5))
    End Sub

    <Fact>
    Public Sub UsbGravaUsuariosDatNoDispositivo()
        Dim dispositivo = Arquivo("usb") & "/"
        Directory.CreateDirectory(dispositivo)
        File.WriteAllLines(Arquivo("fun_sai.txt"), {Funcionario("123", "JOSE", PIS), Funcionario("7", "MARIA", "20987654327", "E")})
        Assert.False(New Comunicacao(1).EnviarFuncionarios(dispositivo, 1).Erro)
        ' Only the included employee is written, as semicolon-separated fields; the deleted one is
        ' absent here but still listed in envio_ok.txt.
        Assert.Equal(PIS & ";JOSE;123;;0000000123;123;0", File.ReadAllLines(dispositivo & "usuarios.dat").Single())
        Assert.False(File.Exists(dispositivo & "digitais.dat"))
        ' Both Replace calls turn LF or CRLF endings into CRLF, so the check does not depend on
        ' how the file ends its lines.
        Assert.Equal(PIS & vbCrLf & "20987654327" & vbCrLf, File.ReadAllText(Arquivo("envio_ok.txt")).Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf))
        ' Writing to the device must leave the terminal untouched.
        Assert.Equal(0, Terminal().Length)
    End Sub

    <Fact>
    Public Sub ReceberMarcacoesSemAtendimento()
        ' The "XXXX" record has no PIS and must not reach registros.txt.
        AdicionarAoTerminal("AFD=0000000013150120270800" & "0" & PIS, "AFD=0000000024150120270805XXXX", "AFD=0000000033150120271200" & "0" & PIS)
        Assert.Equal(0, Executar("1 REC /coleta"))
        Assert.Equal("Marcações recebidas com sucesso", UltimaMensagem())
        Assert.Equal({"0000000013150120270800" & "0" & PIS, "0000000033150120271200" & "0" & PIS}, File.ReadAllLines(Arquivo("registros.txt")))
        ' A second collection finds nothing new.
        Assert.Equal(0, Executar("1 REC /coleta"))
        Assert.Equal("Não há registros a receber", UltimaMensagem())
    End Sub

    <Fact>
    Public Sub ReceberRegistrosComecaDepoisDoUltimoNsrLido()
        AdicionarAoTerminal("AFD=0000000013150120270800" & "0" & PIS, "AFD=0000000033150120271200" & "0" & PIS, "AFD=0000000044150120271300")
        ' Only records after NSR 1 are read; of those, just the one ending in PIS is written, and
        ' the stored NSR becomes 4.
        Configurar(Sub(c) c.NSR = 1)
        Dim com As New Comunicacao(1)
        Assert.False(com.ReceberRegistros().Erro)
        Assert.Equal({"0000000033150120271200" & "0" & PIS}, File.ReadAllLines(Arquivo("registros.txt")))
        Assert.Equal(4, New BancoDeDados().ObterConfiguracao(1).NSR)

        Dim retorno = com.ReceberRegistros()
        ' The same instance returns a warning style rather than an error when nothing new remains.
        Assert.Equal(MsgBoxStyle.Exclamation, retorno.EstiloMsg)
        Assert.Equal("Não há registros a receber", retorno.MsgErro)
    End Sub

    <Fact>
    Public Sub StatusDaBobinaDeCadaEquipamento()
        ' The second equipment answers on port 1819, so each code reads its own terminal.
        Sql("INSERT INTO equipamentos (id, codigo, empresa_id, config) VALUES (2, 2, 1, '127.0.0.1\1819\0\\\False\10\admin\admin\0\0\0\False\')")
        Assert.Equal(0, Executar("bob=1,2"))
        Assert.Equal({"1|0 cortes (300 m. de 300 m.)", "2|0 cortes (300 m. de 300 m.)"}, File.ReadAllLines(Arquivo("status_bobina.txt")))
        Assert.Equal(0, Executar("bob=1 /iDClass"))
        ' The /iDClass option writes a different format: remaining length only, with a decimal
        ' place.
        Assert.Equal({"1| 0 cortes (300,0 m.)"}, File.ReadAllLines(Arquivo("status_bobina.txt")))
    End Sub

End Class
