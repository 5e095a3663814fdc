''' <summary>
''' Receives the terminal's punch records into registros.txt on a worker thread while the UI
''' thread waits in a loop that keeps pumping messages.
''' </summary>
Public Class frmRECEBER
    Private _objCOM As Comunicacao
    Private _ret As Comunicacao.RetornoComunicacao

    Private Sub frmRECEBER_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CentralizaObjeto(pnlCOMUNICANDO, Me)
        _objCOM = New Comunicacao(modPRINCIPAL._numeroEquipamento)

        ' Unattended mode (/coleta) receives the records and closes the form.
        If modPRINCIPAL._silence Then
            If modPRINCIPAL._agendaColeta Then
                Call lnkRECEBER_LinkClicked(sender, Nothing)
            End If

            Me.Close()
        End If
    End Sub

    Private Sub btnFECHAR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFECHAR.Click
        Me.Close()
    End Sub

    Private Sub btnCANCELAR_COMU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCANCELAR_COMU.Click
        _objCOM.Cancelar()
    End Sub

    Private Sub lnkRECEBER_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkRECEBER.LinkClicked
        lnkRECEBER.Enabled = False
        pnlCOMUNICANDO.Visible = True
        Dim ThreadReceive As New Threading.Thread(Sub() _ret = _objCOM.ReceberRegistros())
        ThreadReceive.Start()
        While ThreadReceive.IsAlive()
            Threading.Thread.Sleep(50)
            Application.DoEvents()
        End While
        pnlCOMUNICANDO.Visible = False
        If _ret.Erro Then
            Call modPRINCIPAL.Mensagem(_ret.MsgErro, _ret.EstiloMsg)
        Else
            Call modPRINCIPAL.Mensagem("Marcações recebidas com sucesso", MsgBoxStyle.Information)
        End If
        lnkRECEBER.Enabled = True
    End Sub

End Class
