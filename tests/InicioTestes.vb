Public Class InicioTestes

    <Fact>
    Public Sub ArgumentosIncorretosSaoRegistradosEModoDesconhecidoEncerra()
        ' CADDIG without the employee id ends in the Catch; /coleta makes the message go to log.txt.
        Assert.Equal(0, Executar("1 CADDIG /coleta"))
        Assert.Equal("Parâmetros incorretos", UltimaMensagem())
        Assert.True(File.Exists(Arquivo("Log-Erros.txt")))

        File.Delete(Arquivo("log.txt"))
        Assert.Equal(0, Executar("1 NADA"))
        Assert.False(File.Exists(Arquivo("log.txt")))
    End Sub

End Class
