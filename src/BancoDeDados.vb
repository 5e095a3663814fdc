Imports System.Text

''' <summary>
''' Wraps a database connection chosen from an optional config file beside the application, exposing
''' query and SQL-formatting helpers plus load and save of a device's backslash-separated settings
''' string.
''' </summary>
Public Class BancoDeDados
    ''' <summary>
    ''' The field initializer runs before the constructor body, which then adjusts this path.
    ''' </summary>
    Private AppPath As String = Application.StartupPath
    Sub New()

        If AppPath.EndsWith("\") = False Then AppPath &= "\"
        ' Files are looked up one folder above the startup folder: a startup path of C:\App\bin
        ' becomes C:\App\bin\..\ after the trailing backslash is ensured.
        AppPath &= "..\"
    End Sub
    ''' <summary>
    ''' Each helper builds a new connection through RetornaConexao, so every call rereads the config
    ''' file.
    ''' </summary>
    Function RetornaTabela(ByVal ComandoSQL As String) As DataTable
        Return Me.RetornaConexao().RetornaTabela(ComandoSQL, 0)
    End Function
    Function DataSQL(ByVal Data As Date) As String
        Return Me.RetornaConexao().DataSQL(Data)
    End Function
    Function BooleanSQL(ByVal Valor As Boolean) As String
        Return Me.RetornaConexao().BooleanSQL(Valor)
    End Function
    Function ValorSQL(ByVal Valor As String) As String
        Return Me.RetornaConexao().ValorSQL(Valor)
    End Function

    Function AntiSQLIn(ByVal Texto As String) As Boolean
        Return Me.RetornaConexao().AntiSQLIn(Texto)
    End Function

    ''' <summary>
    ''' Without bc_config.ini an Access connection to psec.dat is returned; otherwise each line of
    ''' the file is parsed as KEY: value, and the resulting database type picks the connection
    ''' class.
    ''' </summary>
    Function RetornaConexao() As Secullum.DBA.IDBConnection
        Dim retorno As Secullum.DBA.IDBConnection = Nothing
        If System.IO.File.Exists(AppPath & "bc_config.ini") Then
             'Rotina dos novos bancos de dados
            Dim Servidor As String
            Dim Con As String
            Dim Nome_Bancos As String
            Dim Tipo_banco As Byte
            Dim Provedor_Microsoft As Boolean
            Dim leitor As New System.IO.StreamReader(AppPath & "bc_config.ini")
            Using leitor
                Tipo_banco = 0
                Servidor = ""
                Con = ""
                Nome_Bancos = "PontoSecullum4"
                While (Not leitor.EndOfStream)
                    Dim str As String = leitor.ReadLine
                    ' Blank lines and lines whose first character is # are ignored, which also
                    ' keeps Substring(0, 1) from running on an empty string.
                    If (Not str.Trim = "") AndAlso (Not str.Substring(0, 1) = "#") Then
                        If str.ToUpper.StartsWith("TIPO_BANCO") Then
                            ' A TIPO_BANCO value matching none of the three names leaves the
                            ' previous type, which starts at 0 (Access).
                            If str.Substring(str.IndexOf(":"c) + 1).ToUpper.Trim = "ACCESS" Then
                                Tipo_banco = 0
                            ElseIf str.Substring(str.IndexOf(":"c) + 1).ToUpper.Trim = "SQL SERVER" Then
                                Tipo_banco = 1
                            ElseIf str.Substring(str.IndexOf(":"c) + 1).ToUpper.Trim = "ORACLE" Then
                                Tipo_banco = 2
                            End If
                        ElseIf str.ToUpper.StartsWith("SERVIDOR-X") Then
                            Servidor = Descodifica_BCConfig(str.Substring(str.IndexOf(":"c) + 1).Trim)
                        ElseIf str.ToUpper.StartsWith("SERVIDOR") Then
                            Servidor = str.Substring(str.IndexOf(":"c) + 1).Trim
                        ElseIf str.ToUpper.StartsWith("CONEXAO-X") Then
                            Con = Descodifica_BCConfig(str.Substring(str.IndexOf(":"c) + 1).Trim)
                        ElseIf str.ToUpper.StartsWith("CONEXAO") Then
                            Con = str.Substring(str.IndexOf(":"c) + 1).Trim
                        ElseIf str.ToUpper.StartsWith("NOME_BANCOS") Then
                            Nome_Bancos = str.Substring(str.IndexOf(":"c) + 1).Trim
                        ElseIf str.ToUpper.StartsWith("PROVEDOR") Then
                            If str.Substring(str.IndexOf(":"c) + 1).ToUpper.Trim = "MICROSOFT" Then
                                Provedor_Microsoft = True
                            End If
                        End If
                    End If
                End While
                ' Access ignores the server and connection entries, and any type other than 0 or 1
                ' falls to the Oracle branch.
                If Tipo_banco = 0 Then
                    retorno = New Secullum.DBA.clsACCESS("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPath & "psec.dat;")
                ElseIf Tipo_banco = 1 Then
                    retorno = New Secullum.DBA.clsSQLSERVER("Data Source=" & Servidor & ";Initial Catalog=" & Nome_Bancos & ";" & Con)
                Else
                    ' The MICROSOFT provider only changes the Oracle case, adding Unicode=True to
                    ' the connection string.
                    If Tipo_banco = 2 And Provedor_Microsoft Then
                        retorno = New Secullum.DBA.clsMS_ORACLE("Data Source=" & Servidor & ";Unicode=True;" & Con)
                    Else
                        retorno = New Secullum.DBA.clsORACLE("Data Source=" & Servidor & ";" & Con)
                    End If
                End If
                leitor.Close()
            End Using
        Else
            retorno = New Secullum.DBA.clsACCESS("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPath & "psec.dat;")
        End If

        Return retorno
    End Function
    ''' <summary>
    ''' Reads the text three digits at a time and subtracts 43 from each group to get a character
    ''' code, so "108" yields code 65; any one or two leftover trailing characters are dropped.
    ''' </summary>
    Function Descodifica_BCConfig(ByVal texto As String) As String
        Dim DEletra As String
        Dim Retorno As String = ""
        While (Len(texto) >= 3)
            DEletra = Mid(texto, 1, 3)
            DEletra = (CInt(DEletra) - 43).ToString
            Retorno &= Chr(CInt(DEletra))
            texto = Mid(texto, 4)
        End While
        Return Retorno
    End Function

    ''' <summary>
    ''' Returns a default Configuracoes when the device row is missing or its config is null.
    ''' </summary>
    Function ObterConfiguracao(codigo As Integer) As Comunicacao.Configuracoes
        Dim configuracao As String = String.Empty
        Dim retorno As New Comunicacao.Configuracoes

        Using dt = RetornaConexao.RetornaTabela($"SELECT config FROM equipamentos WHERE codigo = '{codigo}'", 0)
            If dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0)(0)) Then
                configuracao = dt.Rows(0)(0).ToString()
            Else
                Return retorno
            End If
        End Using

        ' Field order must match SalvarConfiguracao. Because the saved string ends with a
        ' backslash, Split gives one extra empty element: 13 saved fields produce 14 elements.
        Dim parametros = configuracao.Split("\"c)
        retorno.IP = parametros(0)
        retorno.Porta = Convert.ToInt32(parametros(1))
        retorno.ChaveComunicacao = Convert.ToUInt32(parametros(2))
        ' Unparseable daylight-saving dates become DateTime.MinValue instead of failing.
        retorno.VeraoDataInicio = If(IsDate(parametros(3)), Convert.ToDateTime(parametros(3)), DateTime.MinValue)
        retorno.VeraoDataFim = If(IsDate(parametros(4)), Convert.ToDateTime(parametros(4)), DateTime.MinValue)
        retorno.ComunicacaoUSB = Convert.ToBoolean(parametros(5))
        retorno.BarrasDigitos = Convert.ToDecimal(parametros(6))
        retorno.Usuario = parametros(7)
        retorno.Senha = parametros(8)
        ' A blank provisional number is read as 0.
        retorno.NumeroProvisorio = If(String.IsNullOrWhiteSpace(parametros(9)), 0, Convert.ToInt32(parametros(9)))
        retorno.NSR = Convert.ToInt32(parametros(10))
        ' These count checks let older strings with fewer fields load; with the 14 elements of a
        ' current save, both optional fields are read.
        If parametros.Count > 12 Then retorno.TipoFormatoRFID = CType(parametros(11), Comunicacao.TipoRfid)
        If parametros.Count > 13 Then retorno.BloquearRegistroPorTeclado = Convert.ToBoolean(parametros(12))

        Return retorno
    End Function

    ''' <summary>
    ''' Joins the fields with backslashes in the exact order ObterConfiguracao reads them, then
    ''' updates the config column of the matching device row.
    ''' </summary>
    Sub SalvarConfiguracao(codigo As Integer, configuracao As Comunicacao.Configuracoes)
        ' A single connection object is kept because the update steps below must all run on the
        ' same instance, and each RetornaConexao call creates a new one.
        Dim acesso As Secullum.DBA.IDBConnection = RetornaConexao()
        Dim sb As New StringBuilder
        sb.AppendLine(configuracao.IP)
        sb.AppendLine(configuracao.Porta.ToString())
        sb.AppendLine(configuracao.ChaveComunicacao.ToString())
        sb.AppendLine(configuracao.VeraoDataInicio.ToString())
        sb.AppendLine(configuracao.VeraoDataFim.ToString())
        sb.AppendLine(configuracao.ComunicacaoUSB.ToString())
        sb.AppendLine(configuracao.BarrasDigitos.ToString())
        sb.AppendLine(configuracao.Usuario)
        sb.AppendLine(configuracao.Senha)
        sb.AppendLine(configuracao.NumeroProvisorio.ToString())
        sb.AppendLine(configuracao.NSR.ToString())
        sb.AppendLine(CInt(configuracao.TipoFormatoRFID).ToString())
        sb.AppendLine(configuracao.BloquearRegistroPorTeclado.ToString())
        ' AppendLine ends every field, including the last, with a newline, so the replacement
        ' leaves a trailing backslash.
        Dim configCompleta = sb.ToString.Replace(Environment.NewLine, "\")

        acesso.Inicia_Update("equipamentos")
        acesso.Insere_Campo("config", configCompleta, Secullum.DBA.TiposCampos.Automatico)
        acesso.Insere_Where("codigo", codigo, Secullum.DBA.TiposCampos.Automatico, "=")
        acesso.Atualiza()
    End Sub

End Class
