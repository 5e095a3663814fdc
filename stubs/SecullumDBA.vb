' Stand-in for the maker's database library (Secullum.DBA), which can't be had here. Every class
' takes the program's SQL to a local SQLite engine (Mono.Data.Sqlite): clsACCESS opens the file
' its connection string names as Data Source, and clsSQLSERVER, clsORACLE and clsMS_ORACLE, which
' stand in for database servers that can't be had here, open <database name>.db beside psec.dat.
' Access's UCASE is supplied as a function, and a text compared with "= 'literal'" is compared
' without regard to case, as Access and SQL Server compare it.
Imports System.Data.Common
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Secullum.DBA

    Public Enum TiposCampos
        Automatico
    End Enum

    Public Interface IDBConnection
        Function RetornaTabela(ByVal comandoSQL As String, ByVal maximoRegistros As Integer, ByVal ParamArray parametros() As Object) As DataTable
        Function Executa(ByVal comandoSQL As String, ByVal ParamArray parametros() As Object) As Integer
        Function DataSQL(ByVal data As Date) As String
        Function BooleanSQL(ByVal valor As Boolean) As String
        Function ValorSQL(ByVal valor As String) As String
        Function AntiSQLIn(ByVal texto As String) As Boolean
        Sub Inicia_Update(ByVal tabela As String)
        Sub Insere_Campo(ByVal campo As String, ByVal valor As Object, ByVal tipo As TiposCampos)
        Sub Insere_Where(ByVal campo As String, ByVal valor As Object, ByVal tipo As TiposCampos, ByVal operador As String)
        Function Atualiza() As Integer
    End Interface

    <SqliteFunction(Name:="UCASE", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class FuncaoUCase
        Inherits SqliteFunction

        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If args(0) Is Nothing OrElse IsDBNull(args(0)) Then Return args(0)
            Return args(0).ToString().ToUpperInvariant()
        End Function
    End Class

    ''' <summary>
    ''' The SQLite connection behind every class. Values of the UPDATE builder and of Executa and
    ''' RetornaTabela's parameters travel as @p0, @p1...
    ''' </summary>
    Public MustInherit Class clsSQLITE
        Implements IDBConnection

        Private ReadOnly m_arquivo As String
        Private m_tabela As String
        Private ReadOnly m_campos As New List(Of KeyValuePair(Of String, Object))
        Private ReadOnly m_where As New List(Of Tuple(Of String, Object, String))

        Shared Sub New()
            SqliteFunction.RegisterFunction(GetType(FuncaoUCase))
        End Sub

        Protected Sub New(ByVal arquivo As String)
            m_arquivo = Path.GetFullPath(arquivo.Replace("\"c, Path.DirectorySeparatorChar))
        End Sub

        ''' <summary>
        ''' Reads one key of a "key=value;" connection string, "" when it is absent.
        ''' </summary>
        Protected Shared Function ValorConexao(ByVal conexao As String, ByVal chave As String) As String
            Dim construtor As New DbConnectionStringBuilder()
            construtor.ConnectionString = conexao
            Dim valor As Object = Nothing
            If construtor.TryGetValue(chave, valor) Then Return valor.ToString()
            Return ""
        End Function

        ''' <summary>
        ''' A server's database is the file name.db in the folder above the program's, beside psec.dat.
        ''' </summary>
        Protected Shared Function ArquivoServidor(ByVal nome As String) As String
            Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", nome & ".db")
        End Function

        Private Function Abrir() As SqliteConnection
            If Not File.Exists(m_arquivo) Then Throw New FileNotFoundException("Banco de dados não encontrado", m_arquivo)
            Dim conexao As New SqliteConnection("Data Source=" & m_arquivo & ";Version=3;")
            conexao.Open()
            Return conexao
        End Function

        Private Shared Function CriarComando(ByVal conexao As SqliteConnection, ByVal sql As String, ByVal parametros() As Object) As SqliteCommand
            Dim comando As New SqliteCommand(Regex.Replace(sql, "=\s*'(?:[^']|'')*'", "$0 COLLATE NOCASE"), conexao)
            For i As Integer = 0 To parametros.Length - 1
                comando.Parameters.AddWithValue("@p" & i, If(parametros(i), DBNull.Value))
            Next
            Return comando
        End Function

        Public Function RetornaTabela(ByVal comandoSQL As String, ByVal maximoRegistros As Integer, ByVal ParamArray parametros() As Object) As DataTable Implements IDBConnection.RetornaTabela
            Using conexao = Abrir(), comando = CriarComando(conexao, comandoSQL, parametros), adaptador As New SqliteDataAdapter(comando)
                Dim tabela As New DataTable()
                adaptador.Fill(0, maximoRegistros, tabela)

                ' Binary columns come back typed Object, holding Byte(): Mono's DataGridView leaves
                ' Byte() columns out of the columns it makes, and the forms hide them by name.
                Dim retorno As DataTable = tabela.Clone()
                For Each coluna As DataColumn In retorno.Columns
                    If coluna.DataType Is GetType(Byte()) Then coluna.DataType = GetType(Object)
                Next
                For Each linha As DataRow In tabela.Rows
                    retorno.ImportRow(linha)
                Next
                Return retorno
            End Using
        End Function

        Public Function Executa(ByVal comandoSQL As String, ByVal ParamArray parametros() As Object) As Integer Implements IDBConnection.Executa
            Using conexao = Abrir(), comando = CriarComando(conexao, comandoSQL, parametros)
                Return comando.ExecuteNonQuery()
            End Using
        End Function

        Public Function DataSQL(ByVal data As Date) As String Implements IDBConnection.DataSQL
            Return "'" & data.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "'"
        End Function

        Public Function BooleanSQL(ByVal valor As Boolean) As String Implements IDBConnection.BooleanSQL
            Return If(valor, "1", "0")
        End Function

        ''' <summary>
        ''' A number typed with a decimal comma, written with a point for SQL.
        ''' </summary>
        Public Function ValorSQL(ByVal valor As String) As String Implements IDBConnection.ValorSQL
            Return valor.Replace(",", ".")
        End Function

        ''' <summary>
        ''' True when the text carries what could break out of a SQL literal.
        ''' </summary>
        Public Function AntiSQLIn(ByVal texto As String) As Boolean Implements IDBConnection.AntiSQLIn
            Return texto.Contains("'") OrElse texto.Contains(";") OrElse texto.Contains("--")
        End Function

        Public Sub Inicia_Update(ByVal tabela As String) Implements IDBConnection.Inicia_Update
            m_tabela = tabela
            m_campos.Clear()
            m_where.Clear()
        End Sub

        Public Sub Insere_Campo(ByVal campo As String, ByVal valor As Object, ByVal tipo As TiposCampos) Implements IDBConnection.Insere_Campo
            m_campos.Add(New KeyValuePair(Of String, Object)(campo, valor))
        End Sub

        Public Sub Insere_Where(ByVal campo As String, ByVal valor As Object, ByVal tipo As TiposCampos, ByVal operador As String) Implements IDBConnection.Insere_Where
            m_where.Add(Tuple.Create(campo, valor, operador))
        End Sub

        Public Function Atualiza() As Integer Implements IDBConnection.Atualiza
            Dim sql As New StringBuilder("UPDATE " & m_tabela & " SET ")
            Dim valores As New List(Of Object)
            For Each campo In m_campos
                If valores.Count > 0 Then sql.Append(", ")
                sql.Append(campo.Key & " = @p" & valores.Count)
                valores.Add(campo.Value)
            Next
            For Each condicao In m_where
                sql.Append(If(valores.Count = m_campos.Count, " WHERE ", " AND "))
                sql.Append(condicao.Item1 & " " & condicao.Item3 & " @p" & valores.Count)
                valores.Add(condicao.Item2)
            Next
            Return Executa(sql.ToString(), valores.ToArray())
        End Function
    End Class

    Public Class clsACCESS
        Inherits clsSQLITE

        Public Sub New(ByVal conexao As String)
            MyBase.New(ValorConexao(conexao, "Data Source"))
        End Sub
    End Class

    Public Class clsSQLSERVER
        Inherits clsSQLITE

        Public Sub New(ByVal conexao As String)
            MyBase.New(ArquivoServidor(ValorConexao(conexao, "Initial Catalog")))
        End Sub
    End Class

    Public Class clsORACLE
        Inherits clsSQLITE

        Public Sub New(ByVal conexao As String)
            MyBase.New(ArquivoServidor(ValorConexao(conexao, "Data Source")))
        End Sub
    End Class

    Public Class clsMS_ORACLE
        Inherits clsORACLE

        Public Sub New(ByVal conexao As String)
            MyBase.New(conexao)
        End Sub
    End Class

End Namespace
