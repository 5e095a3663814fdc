Imports System.Threading
Imports System.Text
Imports System.IO

Public Class frmBOBINA

    Private Sub frmBOBINA_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown

        ' Delete the previous run's results first, because the writer below appends and would
        ' otherwise mix old and new lines.
        If File.Exists(modPRINCIPAL._appPath & "status_bobina.txt") Then
            File.Delete(modPRINCIPAL._appPath & "status_bobina.txt")
        End If

        ''executa em segundo plano
        Dim th As New Thread(Sub()
                                 ''para cada equipamento na lista
                                 For Each numRep In modPRINCIPAL._listaEquipamentosBobina

                                     Dim com As New Comunicacao(numRep)

                                     Dim statusBobina As String = ""

                                     ''consulta a quantidade disponível na bobina
                                     Dim ret = com.RetornarStatusBobina(statusBobina)

                                     ''após a consulta, escreve resultado no arquivo de msgs da bobina
                                     Using sw As New StreamWriter(modPRINCIPAL._appPath & "status_bobina.txt", True, Encoding.Default)

                                         ' One line per terminal as "number|status". It is written
                                         ' even when the query fails, and then the status is
                                         ' whatever the call left in statusBobina.
                                         sw.WriteLine("{0}|{1}", numRep, statusBobina)
                                         sw.Close()

                                     End Using

                                     ''se ocorreu erro na conexão, exibe mensagem
                                     If ret.Erro Then Me.Invoke(Sub() modPRINCIPAL.Mensagem(ret.MsgErro, MsgBoxStyle.Critical))

                                 Next
                             End Sub)


        th.Start()

        ''aguarda finalização da consulta retornando o feedback visual a cada 50ms
        While th.IsAlive

            ' This handler runs on the UI thread. Pumping messages keeps the marquee moving and
            ' lets the worker's Me.Invoke calls run; without it those calls would block forever.
            Application.DoEvents()
            Thread.Sleep(50)

        End While

        ' The whole application ends once every terminal has been queried.
        Application.Exit()

    End Sub

End Class
