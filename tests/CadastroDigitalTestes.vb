''' <summary>
''' Tests the fingerprint enrolment form for employee 1, whose captures come from the PGM image that
''' ColocarDedo names in REPIDX_DEDO. Cadastrar runs a whole enrolment, and each test reads the
''' form's grid through its DataTable, message boxes through Caixas and the terminal through its
''' state file. The second test adds the ControlidHamster config, which takes the IdBio path and
''' checks template quality.
''' </summary>
Public Class CadastroDigitalTestes

    Private Shared Function Abrir() As frmFUNCIONARIO_DIGITAIS
        ' This is set before the form opens, since the form shows the employee with that id, and
        ' the first test expects employee 1's name.
        FuncionarioIDBio = 1
        Return Ambiente.Abrir(Of frmFUNCIONARIO_DIGITAIS)()
    End Function

    Private Shared Function Grade(ByVal form As frmFUNCIONARIO_DIGITAIS) As DataTable
        Return CType(form.dgvGRADE.DataSource, DataTable)
    End Function

    ''' <summary>
    ''' Incluir, three captures (the finger changes to the second's from the second on) and OK.
    ''' </summary>
    Private Shared Sub Cadastrar(ByVal form As frmFUNCIONARIO_DIGITAIS, ByVal primeiro As Integer, ByVal segundo As Integer,
                                 Optional ByVal divisor As Integer = 1)
        Clicar(form, "btnINCLUIR_Click")
        ColocarDedo(primeiro, divisor)
        Clicar(form, "cmdCAPTURAR_Click")
        ColocarDedo(segundo, divisor)
        Clicar(form, "cmdCAPTURAR_Click")
        Clicar(form, "cmdCAPTURAR_Click")
        ' The panel must hold six controls after the three captures, before OK is pressed.
        Assert.Equal(6, form.pnlDIG_CAPS.Controls.Count)
        Clicar(form, "cmdCAP_OK_Click")
    End Sub

    <Fact>
    Public Sub CadastroPeloFutronicComOTerminal()
        Dim form = Abrir()
        Assert.Equal("JOSE DA SILVA", form.lblNOME.Text)
        Cadastrar(form, 2, 2)
        Assert.Equal(0, Caixas.Count)
        ' Matching captures give one row: code PIS - 1, finger A, and a template whose Base64
        ' opens with SUNSUzIx, the "ICRS21" header.
        Assert.Equal(PIS & " - 1", Grade(form).Rows(0)("template_codigo"))
        Assert.Equal("A", Grade(form).Rows(0)("dedo_nome"))
        Assert.Equal("SUNSUzIx", Grade(form).Rows(0)("template").ToString().Substring(0, 8))

        Cadastrar(form, 2, 5)
        ' Patterns 2 and 5 differ, so the enrolment is refused and the grid keeps its one row.
        Assert.Equal("As digitais não conferem ou a qualidade está muito baixa. Tente novamente.", Caixas.Single())
        Assert.Equal(1, Grade(form).Rows.Count)

        ' With no image named, the reader has nothing to read and the capture fails.
        Environment.SetEnvironmentVariable("REPIDX_DEDO", Nothing)
        Clicar(form, "btnINCLUIR_Click")
        Clicar(form, "cmdCAPTURAR_Click")
        Assert.Equal("Não foi possível capturar digital.", Caixas.Last())
    End Sub

    <Fact>
    Public Sub CadastroPeloIdBioComQualidadeEExclusoes()
        Sql("INSERT INTO configs VALUES ('ControlidHamster', '1')")
        Dim form = Abrir()
        Clicar(form, "btnINCLUIR_Click")
        Clicar(form, "cmdCAPTURAR_Click")
        ' No image is named yet, so the IdBio capture reports a failed connection.
        Assert.Equal("Falha ao conectar com o leitor biométrico.", Caixas.Single())

        Cadastrar(form, 3, 3)
        Cadastrar(form, 4, 4, divisor:=4)
        Assert.Equal(1, Caixas.Count)
        Assert.Equal({"A", "B"}, Grade(form).Rows.Cast(Of DataRow).Select(Function(r) r("dedo_nome").ToString()).ToArray())
        ' Divisor 4 makes the second finger fainter, so its quality is lower than the first's yet
        ' still above zero.
        Assert.True(CInt(Grade(form).Rows(0)("template_qualidade")) > CInt(Grade(form).Rows(1)("template_qualidade")))
        Assert.True(CInt(Grade(form).Rows(1)("template_qualidade")) > 0)
        Cadastrar(form, 3, 6)
        Assert.Equal("As digitais não conferem ou a qualidade está muito baixa. Tente novamente.", Caixas.Last())

        Clicar(form, "btnEXCLUIR_Click")
        form.optEXC_ULTIMO.Checked = True
        Clicar(form, "btnEXC_OK_Click")
        Assert.Equal({"A"}, Grade(form).Rows.Cast(Of DataRow).Select(Function(r) r("dedo_nome").ToString()).ToArray())
        Clicar(form, "btnEXCLUIR_Click")
        form.optEXC_TODAS.Checked = True
        Clicar(form, "btnEXC_OK_Click")
        Assert.Equal(0, Grade(form).Rows.Count)
    End Sub

    <Fact>
    Public Sub EnviarApagarEReceberDoTerminal()
        GuardarDigital(1, PIS & " - 1", 1, 1)
        GuardarDigital(1, PIS & " - 2", 2, 2)
        Dim form = Abrir()
        ' Only row 0 is selected, yet both of the employee's prints reach the terminal.
        form.dgvGRADE.Rows(0).Selected = True
        form.optCOM_ATUALIZAR.Checked = True
        Clicar(form, "btnCOM_OK_Click")
        Assert.Equal(2, Terminal().Count(Function(l) l.StartsWith("TPL=" & PIS & "|")))

        AdicionarAoTerminal("TPL=" & PIS & "|" & Convert.ToBase64String(Template(3)))
        form.optCOM_RECEBER.Checked = True
        Clicar(form, "btnCOM_OK_Click")
        ' The two prints sent plus the one appended make three rows after receiving.
        Assert.Equal(3, Grade(form).Rows.Count)

        form.optCOM_EXCLUIR.Checked = True
        Clicar(form, "btnCOM_OK_Click")
        ' Deleting clears every TPL= line without a message box.
        Assert.Equal(0, Terminal().Count(Function(l) l.StartsWith("TPL=")))
        Assert.Equal(0, Caixas.Count)
    End Sub

End Class
