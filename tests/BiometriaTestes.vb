''' <summary>
''' Tests the fingerprint maintenance form and the classes behind it against the SQLite database and
''' a simulated terminal. Each test reads its outcome in three places: database rows through Sql,
''' the terminal's state file lines through Terminal, and message box texts through Caixas. On the
''' terminal, a USR= line stands for a person and a TPL= line for one template, both keyed by
''' document. Handlers are driven by name through Clicar or reflection, and grids are read through
''' their DataTable sources.
''' </summary>
Public Class BiometriaTestes

    ''' <summary>
    ''' Template(7) as Base64 is the form a template takes on a TPL= line, and the receiving tests
    ''' compare stored bytes against it.
    ''' </summary>
    Private Shared ReadOnly Base64 As String = Convert.ToBase64String(Template(7))

    Private Shared Function Digitais() As String()
        Return Sql("SELECT template_codigo FROM funcionarios_digitais ORDER BY template_codigo").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString()).ToArray()
    End Function

    Private Shared Function TemplatesNoTerminal(ByVal documento As String) As Integer
        ' The "|" after the document keeps a longer document that shares the prefix from being
        ' counted.
        Return Terminal().Count(Function(l) l.StartsWith("TPL=" & documento & "|"))
    End Function

    Private Shared Sub Selecionar(ByVal grade As DataGridView, ByVal ParamArray linhas As Integer())
        ' The grid is cleared first so that only the given rows end up selected.
        grade.ClearSelection()
        For Each linha In linhas
            grade.Rows(linha).Selected = True
        Next
    End Sub

    Private Sub CadastrarOutrasEmpresas()
        Sql("INSERT INTO funcionarios (id, nome, pis, n_identificador, senha_equipamento, master, n_provisorio, empresa_id) VALUES (2, 'OUTRA EMPRESA', '20987654327', '2', '0', 0, '', 2)")
        Sql("INSERT INTO funcionarios (id, nome, pis, n_identificador, senha_equipamento, master, n_provisorio, empresa_id) VALUES (3, 'ANA RELACIONADA', '11111111116', '3', '0', 0, '', 3)")
        ' Employee 1 sits in company 1. This row pairs equipment 1 with company 3, and the first
        ' test expects company 3's employee to be listed and company 2's to be left out. The four
        ' prints use byte values 1 to 4, so each template can be told apart by its bytes.
        Sql("INSERT INTO equips_empresas VALUES (1, 3)")
        GuardarDigital(1, PIS & " - 1", 1, 1)
        GuardarDigital(1, PIS & " - 2", 2, 2)
        GuardarDigital(2, "20987654327 - 1", 1, 3)
        GuardarDigital(3, "11111111116 - 1", 1, 4)
    End Sub

    <Fact>
    Public Sub ListaDoSistemaTrazAsEmpresasDoEquipamentoEApagaAsSelecionadas()
        CadastrarOutrasEmpresas()
        Dim form = Abrir(Of frmMANUTENCAO_BIOMETRIA)()
        Dim tabela = CType(form.dgvDIGITAIS_SISTEMA.DataSource, DataTable)
        ' Rows come ordered by name. Row 2 is finger 2 of employee 1, shown as letter B with its
        ' template as Base64 text.
        Assert.Equal({"ANA RELACIONADA", "JOSE DA SILVA", "JOSE DA SILVA"}, tabela.Rows.Cast(Of DataRow).Select(Function(r) r("nome").ToString()).ToArray())
        Assert.Equal("B", tabela.Rows(2)("dedoLetra"))
        Assert.Equal(Convert.ToBase64String(Template(2)), tabela.Rows(2)("template"))

        ' A click selects every fingerprint of that employee.
        Selecionar(form.dgvDIGITAIS_SISTEMA, 1)
        ' The current cell on row 1 tells SelecionarDigitaisFuncionario which employee to take. It
        ' is private and takes no arguments, hence the reflection call, and it widens the
        ' selection to both of that employee's rows.
        form.dgvDIGITAIS_SISTEMA.CurrentCell = form.dgvDIGITAIS_SISTEMA.Rows(1).Cells("nome")
        form.GetType().GetMethod("SelecionarDigitaisFuncionario", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, Nothing)
        Assert.Equal(2, form.dgvDIGITAIS_SISTEMA.SelectedRows.Count)
        Clicar(form, "btnAPAGAR_LOCAL_Click")
        ' Only employee 1's prints are removed. Company 2's row stays in the table although it was
        ' never listed, and the label counts the one row left in the grid.
        Assert.Equal({"11111111116 - 1", "20987654327 - 1"}, Digitais())
        Assert.Equal("1", form.lblT_LOCAL.Text)
    End Sub

    <Fact>
    Public Sub EnviarListarEApagarNoTerminal()
        CadastrarOutrasEmpresas()
        Dim form = Abrir(Of frmMANUTENCAO_BIOMETRIA)()
        Selecionar(form.dgvDIGITAIS_SISTEMA, 1, 2)
        Clicar(form, "btnENVIAR_Click")
        Assert.Equal(0, Caixas.Count)
        ' Two prints of one employee give a single USR= line, whose second field is the name, and
        ' two TPL= lines.
        Assert.Equal("JOSE DA SILVA", Terminal().Single(Function(l) l.StartsWith("USR=")).Split("|"c)(1))
        Assert.Equal(2, TemplatesNoTerminal(PIS))

        Dim equipamento = CType(form.dgvDIGITAIS_EQUIPAMENTO.DataSource, DataTable)
        ' The equipment grid gives one row per document, with that document's template count.
        Assert.Equal(2, equipamento.Rows(0)("numeroDigitais"))
        Assert.Equal(PIS, equipamento.Rows(0)("documento"))

        Selecionar(form.dgvDIGITAIS_EQUIPAMENTO, 0)
        Clicar(form, "btnAPAGAR_Click")
        Assert.Equal(0, TemplatesNoTerminal(PIS))
        Assert.Equal("0", form.lblT_EQUIP.Text)
    End Sub

    <Fact>
    Public Sub ReceberDoTerminalGuardaNoSistemaEAvisaDosDesconhecidos()
        GuardarDigital(1, PIS & " - 1", 1, 9)
        AdicionarAoTerminal("USR=" & PIS & "|JOSE|123|||0|0", "TPL=" & PIS & "|" & Base64, "TPL=" & PIS & "|" & Convert.ToBase64String(Template(8)),
                            "USR=55555555555|ESTRANHO|5|||0|0", "TPL=55555555555|" & Base64)
        Dim form = Abrir(Of frmMANUTENCAO_BIOMETRIA)()
        Clicar(form, "btnLISTAR_Click")
        Assert.Equal("2", form.lblT_EQUIP.Text)
        Clicar(form, "btnMARCAR_EQUIP_Click")
        Clicar(form, "btnRECEBER_Click")
        ' The unknown document is named in the one message box and is not stored. The stored
        ' finger 1 template (bytes 9) is replaced by the terminal's first template, and the second
        ' template becomes finger 2.
        Assert.Contains("55555555555", Caixas.Single())
        Assert.Equal({PIS & " - 1", PIS & " - 2"}, Digitais())
        Assert.Equal(Base64, Convert.ToBase64String(Sql("SELECT template FROM funcionarios_digitais WHERE dedo = 1").Rows(0)(0)))
        Assert.Equal("2", form.lblT_LOCAL.Text)
    End Sub

    <Fact>
    Public Sub EnviarDigitaisRecusaPisGrandeEFuncionarioQueNaoEstaNoBanco()
        Dim digitais As New DataTable
        digitais.Columns.Add("documento")
        digitais.Columns.Add("template")
        digitais.Rows.Add("99999999999999999999", Base64)
        Dim com As New Comunicacao(1)
        ' A 20-digit PIS is refused before sending, with its own message. An 11-digit PIS that is
        ' missing from funcionarios fails with the generic error and writes no templates to the
        ' terminal.
        Assert.Equal("Pessoas com número PIS maior do que o esperado pelo equipamento: 99999999999999999999", com.EnviarDigitais(digitais).MsgErro)
        digitais.Rows(0)(0) = "55555555555"
        Assert.Contains("Houve um erro ao enviar biometrias", com.EnviarDigitais(digitais).MsgErro)
        Assert.Equal(0, TemplatesNoTerminal("55555555555"))
    End Sub

    <Fact>
    Public Sub DocumentoPelaPortaria671EhOCpfComMascara()
        Dim digitais As New FuncionariosDigitais
        ' The quote and dashes after the PIS are gone from the condition. With Portaria 671 the
        ' document is the CPF, stored masked as 123.456.789-09 yet found from its bare digits,
        ' while a PIS no longer matches.
        Assert.Equal("pis = '" & PIS & "'", digitais.RetornarCondicaoPorTipoDocumento(PIS & "'--"))
        Assert.Equal(1, digitais.RetornarIdFuncionario(PIS))
        UsaPortaria671 = True
        Assert.Equal("cpf", digitais.RetornarTipoDocumentoSelect())
        Assert.True(digitais.VerificarDocumento(CPF))
        Assert.False(digitais.VerificarDocumento(PIS))
    End Sub

    <Fact>
    Public Sub ResultadosDaGravacaoQueNaoSaoSucesso()
        Dim digitais As New FuncionariosDigitais
        Dim dados As New FuncionariosDigitais.DadosDigital With {.FuncionarioID = 1, .Dedo = 1, .Template = Template(1), .TemplateCodigo = PIS & " - 1"}
        ' Adding the same record twice gives DigitalJaExiste, id 99 has no row, and a code holding
        ' a quote and a semicolon is refused before anything is written.
        Assert.Equal(FuncionariosDigitais.ResultadoGravacaoDigital.Sucesso, digitais.IncluirDigital(dados))
        Assert.Equal(FuncionariosDigitais.ResultadoGravacaoDigital.DigitalJaExiste, digitais.IncluirDigital(dados))
        Assert.Equal(FuncionariosDigitais.ResultadoGravacaoDigital.RegistroNaoEncontrado, digitais.AlterarDigital(99, dados))
        dados.TemplateCodigo = "1'; DROP TABLE x"
        Assert.Equal(FuncionariosDigitais.ResultadoGravacaoDigital.TemplateCodigoCaracsInvalidos, digitais.IncluirDigital(dados))

        Dim id = CInt(Sql("SELECT id FROM funcionarios_digitais").Rows(0)(0))
        dados.TemplateCodigo = PIS & " - 3"
        dados.Dedo = 3
        Assert.Equal(FuncionariosDigitais.ResultadoGravacaoDigital.Sucesso, digitais.AlterarDigital(id, dados))
        ' After the print is moved to finger 3, the employee's last finger reads 3.
        Assert.Equal(3, digitais.RetornarUltimaDigital(1))
        Dim lido As FuncionariosDigitais.DadosDigital = Nothing
        digitais.LocalizarDigital(id, lido)
        Assert.Equal(PIS & " - 3", lido.TemplateCodigo)
    End Sub

    <Fact>
    Public Sub SalvarDigitalSubstituiAsDoFuncionarioEIgnoraDesconhecidos()
        GuardarDigital(1, PIS & " - 1", 1, 9)
        GuardarDigital(1, PIS & " - 2", 2, 9)
        Dim recebidas As New DataTable
        recebidas.Columns.Add("documento", GetType(String))
        recebidas.Columns.Add("template", GetType(Byte()))
        recebidas.Columns.Add("dedo", GetType(Integer))
        recebidas.Rows.Add(PIS, Template(5), 1)
        recebidas.Rows.Add("55555555555", Template(6), 1)
        ' Employee 1's two stored prints give way to the one received for finger 1. The row for an
        ' unknown document is skipped without an exception.
        Call New FuncionariosDigitais().SalvarDigital(recebidas)
        Assert.Equal({PIS & " - 1"}, Digitais())
        Assert.Equal(1, New FuncionariosDigitais().RetornarUltimaDigital(1))
    End Sub

End Class
