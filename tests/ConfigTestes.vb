''' <summary>
''' Exercises frmCONFIG and the Comunicacao/BancoDeDados layer against the database and the legacy
''' .cfg files. Each test sets up state through the Sql helper or files, drives the form by setting
''' its controls and clicking its handlers, and checks either the message shown or the stored config
''' column. The stored config is one string of backslash-separated fields, so tests compare only its
''' prefix: IP, port and then communication key. Tests that insert a second equipment also set
''' _numeroEquipamento so that the form opens that row.
''' </summary>
Public Class ConfigTestes

    Private Shared Function Configuracao(Optional ByVal codigo As Integer = 1) As String
        ' Reads the raw config string of one equipment by codigo; Rows(0) throws if no row has
        ' that codigo.
        Return Sql("SELECT config FROM equipamentos WHERE codigo = " & codigo).Rows(0)(0).ToString()
    End Function

    <Fact>
    Public Sub ConcluirSalvaNoBancoEAsConfiguracoesVoltamNaProximaAbertura()
        Dim form = Abrir(Of frmCONFIG)()
        Assert.Equal("127.0.0.1", form.txtENDERECOIP.Text)
        form.txtENDERECOIP.Text = "127.0.0.2"
        form.txtPORTA.Text = "1900"
        form.txtCHAVECOMUNICACAO.Text = "77"
        form.txtNSR.Text = "15"
        form.cboNPROVISORIO.SelectedIndex = 2
        Clicar(form, "btnCONCLUIR_Click")
        Assert.Equal("127.0.0.2\1900\77\", Configuracao().Substring(0, 18))

        ' Reopening the form is what proves the fields came back from the saved row.
        form = Abrir(Of frmCONFIG)()
        Assert.Equal("127.0.0.2", form.txtENDERECOIP.Text)
        Assert.Equal("1900", form.txtPORTA.Text)
        Assert.Equal("77", form.txtCHAVECOMUNICACAO.Text)
        Assert.Equal("15", form.txtNSR.Text)
        Assert.Equal(2, form.cboNPROVISORIO.SelectedIndex)
    End Sub

    <Fact>
    Public Sub EquipamentoSemConfigAbreComOPadraoEConcluirSalva()
        Sql("INSERT INTO equipamentos (id, codigo, empresa_id) VALUES (2, 2, 1)")
        _numeroEquipamento = 2
        Dim form = Abrir(Of frmCONFIG)()
        ' An equipment with no config opens with an empty IP.
        Assert.Equal("", form.txtENDERECOIP.Text)
        form.txtENDERECOIP.Text = "127.0.0.1"
        form.txtPORTA.Text = "1818"
        Clicar(form, "btnCONCLUIR_Click")
        ' 9 + 1 + 4 + 1 = 15 characters: IP and port, each followed by its separator.
        Assert.Equal("127.0.0.1\1818\", Configuracao(2).Substring(0, 15))
    End Sub

    <Fact>
    Public Sub CampoInvalidoDaSuaMensagemENaoSalva()
        ' Taken before any click so that the final check covers all three rejected attempts.
        Dim antes = Configuracao()
        Dim form = Abrir(Of frmCONFIG)()
        form.txtENDERECOIP.Text = " "
        Clicar(form, "btnCONCLUIR_Click")
        Assert.Equal("Preencha o IP corretamente", UltimaMensagem())

        form.txtENDERECOIP.Text = "127.0.0.1"
        form.txtNSR.Text = "x"
        Clicar(form, "btnCONCLUIR_Click")
        Assert.Equal("Preencha o campo Último NSR corretamente", UltimaMensagem())

        form.txtNSR.Text = "0"
        form.chkVERAO.Checked = True
        ' The start date is 10 days ahead and the end date 5 days ahead, so start comes after end
        ' and the form must refuse.
        form.mskVERAO_INI.Text = Now.AddDays(10).ToString("dd/MM/yyyy")
        form.mskVERAO_FIM.Text = Now.AddDays(5).ToString("dd/MM/yyyy")
        Clicar(form, "btnCONCLUIR_Click")
        Assert.Equal("A data inicial do horário de verão deve ser menor do que a data final", UltimaMensagem())
        Assert.Equal(antes, Configuracao())
    End Sub

    <Fact>
    Public Sub ArquivoCfgAntigoTemPrecedenciaEOUltimoNsrVemDoSeuArquivo()
        ' Positions matter: the third line gives the key (5), the sixth the USB flag and the
        ' seventh the barcode digits (8).
        File.WriteAllLines(Arquivo("000001.cfg"), {"127.0.0.9", "1818", "5", "", "", "True", "8", "admin", "admin", "1"})
        File.WriteAllLines(Arquivo("UltimoNSR000001.cfg"), {"42"})
        Dim config = New Comunicacao(1).Configuracao
        Assert.Equal("127.0.0.9", config.IP)
        Assert.Equal(5UI, config.ChaveComunicacao)
        Assert.True(config.ComunicacaoUSB)
        Assert.Equal(8D, config.BarrasDigitos)
        Assert.Equal(42, config.NSR)

        ' A blank barcode-digits line discards the file in favour of the database.
        File.WriteAllLines(Arquivo("000001.cfg"), {"127.0.0.9", "1818", "5", "", "", "True", "", "admin", "admin", "1"})
        Assert.Equal("127.0.0.1", New Comunicacao(1).Configuracao.IP)
    End Sub

    <Fact>
    Public Sub ControleDeRecursosPelaDataBaseDoBanco()
        Dim bd As New BancoDeDados
        ' With no registro_sistema_config row the check passes; a base of 2017/11 fails it for
        ' 2017/12, 2018/01 passes, and 2016/01 passes only once RegMensalidade is 'Ano'.
        Assert.True(TestarControleRecursos("2017/12", bd))
        Sql("INSERT INTO registro_sistema_config VALUES ('2017/11')")
        Assert.False(TestarControleRecursos("2017/12", bd))
        Sql("UPDATE registro_sistema_config SET data_base_controle_recursos = '2018/01'")
        Assert.True(TestarControleRecursos("2017/12", bd))
        Sql("UPDATE registro_sistema_config SET data_base_controle_recursos = '2016/01'")
        Sql("INSERT INTO configs VALUES ('RegMensalidade', 'Ano')")
        Assert.True(TestarControleRecursos("2017/12", bd))

        ' This updates every configs row, here only RegMensalidade, and that alone hides the
        ' provisional-number combo.
        Sql("UPDATE configs SET valor = 'false'")
        Dim form = Abrir(Of frmCONFIG)()
        Assert.False(form.cboNPROVISORIO.Visible)
    End Sub

    <Fact>
    Public Sub BcConfigEscolheAClasseDeConexao()
        ' bc_config.ini lives in the parent of Pasta, so deleting it is not needed for the first
        ' assertion: with no file the connection class is Access.
        Dim ini = Path.Combine(Pasta, "..", "bc_config.ini")
        Assert.IsType(Of Secullum.DBA.clsACCESS)(New BancoDeDados().RetornaConexao())
        ' The comment line and the blank line must not stop the TIPO_BANCO key from being found.
        File.WriteAllLines(ini, {"# comentário", "", "TIPO_BANCO: SQL SERVER", "SERVIDOR: local", "NOME_BANCOS: Ponto"})
        Assert.IsType(Of Secullum.DBA.clsSQLSERVER)(New BancoDeDados().RetornaConexao())
        File.WriteAllLines(ini, {"TIPO_BANCO: ORACLE"})
        Assert.IsType(Of Secullum.DBA.clsORACLE)(New BancoDeDados().RetornaConexao())
        ' PROVEDOR switches Oracle to a different connection class.
        File.WriteAllLines(ini, {"TIPO_BANCO: ORACLE", "PROVEDOR: MICROSOFT"})
        Assert.IsType(Of Secullum.DBA.clsMS_ORACLE)(New BancoDeDados().RetornaConexao())
        File.WriteAllLines(ini, {"TIPO_BANCO: ACCESS"})
        ' Back on Access, the seeded database holds exactly one equipment.
        Assert.Equal(1, New BancoDeDados().RetornaTabela("SELECT id FROM equipamentos").Rows.Count)
    End Sub

End Class
