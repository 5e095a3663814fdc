Imports System.Reflection
Imports Mono.Data.Sqlite

''' <summary>
''' The program's folder as the tests run it: psec.dat in the folder above, a terminal at
''' 127.0.0.1:1818 for equipment 1, module state reset, and message boxes answered Yes and kept.
''' </summary>
Public Module Ambiente

    Public ReadOnly Pasta As String = Application.StartupPath
    Public ReadOnly Banco As String = Path.GetFullPath(Path.Combine(Pasta, "..", "psec.dat"))
    Public Const PIS As String = "12345678919"
    Public Const CPF As String = "12345678909"
    Public ReadOnly Caixas As New List(Of String)
    Private WithEvents s_relogio As New Timer With {.Interval = 50}

    Public Sub Preparar()
        For Each caminho In Directory.GetFiles(Pasta, "*.txt").Concat(Directory.GetFiles(Pasta, "*.cfg"))
            File.Delete(caminho)
        Next
        File.Delete(Path.Combine(Pasta, "..", "bc_config.ini"))
        File.Delete(Banco)
        SqliteConnection.CreateFile(Banco)
        Sql(File.ReadAllText(Path.Combine(Pasta, "psec.sql")))
        Sql("INSERT INTO equipamentos (id, codigo, empresa_id, config) VALUES (1, 1, 1, '127.0.0.1\1818\0\\\False\10\admin\admin\0\0\0\False\')")
        Sql("INSERT INTO funcionarios (id, nome, pis, cpf, n_identificador, senha_equipamento, master, n_provisorio, empresa_id) " &
            "VALUES (1, 'JOSE DA SILVA', '" & PIS & "', '123.456.789-09', '123', '0', 0, '', 1)")

        _appPath = Pasta & "\"
        _numeroEquipamento = 1
        _tipoSistema = Nothing
        _listaEquipamentosBobina.Clear()
        _agendaDataHora = False : _agendaLista = False : _agendaColeta = False
        _silence = True
        EhModeloRepiDClass = False
        UsaPortaria671 = False
        FuncionarioIDBio = 0
        Environment.SetEnvironmentVariable("REPIDX_DEDO", Nothing)
        Caixas.Clear()
        s_relogio.Start()
    End Sub

    Public Sub Encerrar()
        For Each formulario In Application.OpenForms.Cast(Of Form)().ToList()
            formulario.Dispose()
        Next
    End Sub

    Public Function Sql(ByVal comando As String) As DataTable
        Using conexao As New SqliteConnection("Data Source=" & Banco), adaptador As New SqliteDataAdapter(comando, conexao)
            Dim tabela As New DataTable
            adaptador.Fill(tabela)
            Return tabela
        End Using
    End Function

    ''' <summary>
    ''' The last message that Mensagem logged in silent mode.
    ''' </summary>
    Public Function UltimaMensagem() As String
        Dim linha = File.ReadAllLines(Path.Combine(Pasta, "log.txt")).Last()
        Return linha.Substring(linha.IndexOf(" - ") + 3)
    End Function

    Public Function Arquivo(ByVal nome As String) As String
        Return Path.Combine(Pasta, nome)
    End Function

    ''' <summary>
    ''' The simulated terminal's state file lines.
    ''' </summary>
    Public Function Terminal(Optional ByVal porta As Integer = 1818) As String()
        Dim estado = Arquivo("rep_127.0.0.1_" & porta & ".txt")
        Return If(File.Exists(estado), File.ReadAllLines(estado), {})
    End Function

    Public Sub AdicionarAoTerminal(ByVal ParamArray linhas As String())
        File.AppendAllLines(Arquivo("rep_127.0.0.1_1818.txt"), linhas)
    End Sub

    ''' <summary>
    ''' Calls a form's event handler as the click would.
    ''' </summary>
    Public Sub Clicar(ByVal formulario As Form, ByVal manipulador As String)
        formulario.GetType().GetMethod(manipulador, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(formulario, {formulario, Nothing})
    End Sub

    Public Function Abrir(Of T As {Form, New})() As T
        Dim formulario As New T
        formulario.Show()
        Application.DoEvents()
        Return formulario
    End Function

    ''' <summary>
    ''' Starts RepIDX.exe with the arguments as the time-and-attendance system does and waits for it.
    ''' </summary>
    Public Function Executar(ByVal argumentos As String) As Integer
        Using processo = Process.Start(New ProcessStartInfo("mono", "RepIDX.exe " & argumentos) With {.WorkingDirectory = Pasta, .UseShellExecute = False})
            If Not processo.WaitForExit(60000) Then processo.Kill()
            Return processo.ExitCode
        End Using
    End Function

    ''' <summary>
    ''' Writes a binary PGM image and names it as the finger on the reader; each padrao is another finger,
    ''' and a larger divisor a fainter one.
    ''' </summary>
    Public Sub ColocarDedo(ByVal padrao As Integer, Optional ByVal divisor As Integer = 1)
        Dim imagem = Arquivo("dedo" & padrao & ".pgm")
        Using escrita As New BinaryWriter(File.Create(imagem))
            escrita.Write(Text.Encoding.ASCII.GetBytes("P5 64 64 255" & vbLf))
            For y = 0 To 63
                For x = 0 To 63
                    escrita.Write(CByte(((x * padrao + y * (7 - padrao)) * 4 Mod 256) \ divisor))
                Next
            Next
        End Using
        Environment.SetEnvironmentVariable("REPIDX_DEDO", imagem)
    End Sub

    ''' <summary>
    ''' A template as the terminal gives it: "ICRS21" and 65 bytes of valor.
    ''' </summary>
    Public Function Template(ByVal valor As Byte) As Byte()
        Return Text.Encoding.ASCII.GetBytes("ICRS21").Concat(Enumerable.Repeat(valor, 65)).ToArray()
    End Function

    Public Sub GuardarDigital(ByVal funcionario As Integer, ByVal codigo As String, ByVal dedo As Integer, ByVal valor As Byte)
        Sql(String.Format("INSERT INTO funcionarios_digitais (funcionario_id, template_codigo, dedo, template, template_qualidade, tipo_biometria) " &
                          "VALUES ({0}, '{1}', {2}, X'{3}', 80, 15)", funcionario, codigo, dedo, BitConverter.ToString(Template(valor)).Replace("-", "")))
    End Sub

    ''' <summary>
    ''' Answers each message box Yes and keeps its text.
    ''' </summary>
    Private Sub FecharCaixas(ByVal sender As Object, ByVal e As EventArgs) Handles s_relogio.Tick
        For Each caixa In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name.Contains("MessageBox")).ToList()
            Dim texto = caixa.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).FirstOrDefault(Function(c) c.Name = "msgbox_text")
            Caixas.Add(If(texto?.GetValue(caixa)?.ToString(), caixa.Text))
            caixa.DialogResult = DialogResult.Yes
        Next
    End Sub

End Module
