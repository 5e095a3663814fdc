Imports System.Reflection

''' <summary>
''' Runs every Fact of this assembly on the main (STA) thread, as the program runs its forms, each
''' on a fresh database and terminal, and ends with the line "N passed, N failed". An argument
''' runs only the tests whose name holds it.
''' </summary>
Public Module Programa

    ''' <summary>
    ''' WinForms controls opened by the tests need a single-threaded apartment.
    ''' </summary>
    <STAThread>
    Public Function Main(ByVal args As String()) As Integer
        Dim aprovados, reprovados As Integer
        ' Only public types are scanned, sorted by name, so the run order is the same each time.
        For Each tipo In GetType(Programa).Assembly.GetTypes().Where(Function(t) t.IsPublic).OrderBy(Function(t) t.Name)
            For Each metodo In tipo.GetMethods().Where(Function(m) m.IsDefined(GetType(FactAttribute), False))
                Dim nome As String = tipo.Name & "." & metodo.Name
                ' String.Contains is ordinal and case-sensitive, so "configtestes" matches
                ' nothing.
                If args.Length > 0 AndAlso Not nome.Contains(args(0)) Then Continue For
                Try
                    ' Each test gets a fresh environment, and Encerrar runs in Finally even when
                    ' the test fails; an exception thrown by Preparar itself is not caught and
                    ' ends the run.
                    Ambiente.Preparar()
                    metodo.Invoke(Activator.CreateInstance(tipo), Nothing)
                    aprovados += 1
                    Console.WriteLine("PASS " & nome)
                Catch ex As TargetInvocationException
                    reprovados += 1
                    Console.WriteLine("FAIL " & nome & ": " & ex.InnerException.ToString())
                Finally
                    Ambiente.Encerrar()
                End Try
            Next
        Next
        Console.WriteLine("{0} passed, {1} failed", aprovados, reprovados)
        ' The exit code is 0 only when nothing failed, including a filter that matched no test.
        Return If(reprovados = 0, 0, 1)
    End Function

End Module

<AttributeUsage(AttributeTargets.Method)>
Public Class FactAttribute
    Inherits Attribute
End Class

Public Class Assert

    Public Shared Sub Equal(Of T)(ByVal esperado As T, ByVal obtido As T)
        If Object.Equals(esperado, obtido) Then Return
        ' When Object.Equals fails, two arrays still match if their elements are equal in order,
        ' e.g. {"a","b"} against the array File.ReadAllLines returns.
        If TypeOf esperado Is Array AndAlso TypeOf obtido Is Array AndAlso CType(CObj(esperado), Array).Cast(Of Object).SequenceEqual(CType(CObj(obtido), Array).Cast(Of Object)) Then Return
        Throw New Exception(String.Format("Esperado: <{0}>, obtido: <{1}>", Texto(esperado), Texto(obtido)))
    End Sub

    Private Shared Function Texto(ByVal valor As Object) As String
        If TypeOf valor Is Array Then Return String.Join(", ", CType(valor, Array).Cast(Of Object))
        ' Nothing is printed as the word "Nothing" so that a missing value shows up in the failure
        ' text.
        Return If(valor, "Nothing").ToString()
    End Function

    Public Shared Sub [True](ByVal condicao As Boolean, Optional ByVal mensagem As String = "Esperado: True")
        If Not condicao Then Throw New Exception(mensagem)
    End Sub

    Public Shared Sub [False](ByVal condicao As Boolean)
        [True](Not condicao, "Esperado: False")
    End Sub

    Public Shared Sub Contains(ByVal parte As String, ByVal texto As String)
        [True](texto IsNot Nothing AndAlso texto.Contains(parte), String.Format("<{0}> não contém <{1}>", texto, parte))
    End Sub

    Public Shared Sub IsType(Of T)(ByVal objeto As Object)
        ' The type must match exactly, so a subclass fails; for Nothing the null-conditional
        ' leaves the obtained name empty.
        [True](objeto IsNot Nothing AndAlso objeto.GetType() Is GetType(T), String.Format("Esperado o tipo {0}, obtido {1}", GetType(T).Name, objeto?.GetType().Name))
    End Sub

End Class
