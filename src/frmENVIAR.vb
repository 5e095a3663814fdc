''' <summary>
''' Sends the date and time, the company data or the employee list to a device through a Comunicacao
''' object built for modPRINCIPAL._numeroEquipamento. Each send runs on a worker thread while the UI
''' thread polls it and pumps messages, so a handler returns only after its send ends. The worker
''' stores its result in the shared _ret field, which the handler reads once the thread has
''' finished. The links stay disabled during a send, and employee sends may first show a panel for
''' choosing TCP/IP or a USB drive. In unattended mode (_silence) the form runs the scheduled sends
''' on load and then closes itself.
''' </summary>
Public Class frmENVIAR
    Private _objCOM As Comunicacao
    ''' <summary>
    ''' Written by the worker thread and read by the UI thread only after that thread has ended, so
    ''' it holds the outcome of the most recent send.
    ''' </summary>
    Private _ret As Comunicacao.RetornoComunicacao
    Private Sub frmENVIAR_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call AjustarTela()
        Call EncherCombos()
        _objCOM = New Comunicacao(modPRINCIPAL._numeroEquipamento)

        ' The handlers are called directly with Nothing as event args, and each blocks until its
        ' send finishes, so Close runs only after both scheduled sends.
        If modPRINCIPAL._silence Then
            If modPRINCIPAL._agendaDataHora Then
                Call lnkDATA_HORA_LinkClicked(sender, Nothing)
            End If

            If modPRINCIPAL._agendaLista Then
                Call lnkFUNCIONARIOS_LinkClicked(sender, Nothing)
            End If

            Me.Close()
        End If
    End Sub

    Private Sub btnFECHAR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFECHAR.Click
        Me.Close()
    End Sub

    Private Sub lnkDATA_HORA_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkDATA_HORA.LinkClicked
        Call HabilitaLinks(False)
        Dim ThreadSend As New Threading.Thread(AddressOf EnviarDataHora)
        ThreadSend.Start()
        ' Thread.Join would block the UI thread, but the worker's Invoke calls wait for that
        ' thread to process them. Sleeping and calling DoEvents lets those calls and a click on
        ' the cancel button run.
        While ThreadSend.IsAlive()
            Threading.Thread.Sleep(50)
            Application.DoEvents()
        End While
        ' If Conectar failed, _ret still holds that connection error, because the send step is
        ' skipped.
        If _ret.Erro Then
            Call modPRINCIPAL.Mensagem(_ret.MsgErro, MsgBoxStyle.Critical)
        Else
            Call modPRINCIPAL.Mensagem("Data e hora enviadas com sucesso", MsgBoxStyle.Information)
        End If
        Call HabilitaLinks(True)
    End Sub

    Private Sub lnkEMPRESA_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkEMPRESA.LinkClicked
        Call HabilitaLinks(False)
        Dim ThreadSend As New Threading.Thread(AddressOf EnviarEmpresa)
        ThreadSend.Start()
        While ThreadSend.IsAlive()
            Threading.Thread.Sleep(50)
            Application.DoEvents()
        End While
        If _ret.Erro Then
            Call modPRINCIPAL.Mensagem(_ret.MsgErro, MsgBoxStyle.Critical)
        Else
            Call modPRINCIPAL.Mensagem("Empresa enviada com sucesso", MsgBoxStyle.Information)
        End If
        Call HabilitaLinks(True)
    End Sub

    Private Sub lnkFUNCIONARIOS_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkFUNCIONARIOS.LinkClicked
        Call HabilitaLinks(False)
        ' The selection panel appears only with the USB configuration. The links stay disabled
        ' until OK sends or the panel's Fechar re-enables them. Unattended, no one chooses, so
        ' the list goes over TCP/IP.
        pnlSELECIONAR_COMUNICACAO.Visible = _objCOM.Configuracao.ComunicacaoUSB
        ' With USB configured and not unattended, nothing is sent here; btnOK starts the send and
        ' btnTIPOFECHAR re-enables the links.
        If _objCOM.Configuracao.ComunicacaoUSB = False OrElse modPRINCIPAL._silence Then
            cboDRIVE.SelectedIndex = -1
            cboTIPOCOMUNICACAO.SelectedIndex = -1
            Call ProcessarEnvioFuncionarios()


        End If


    End Sub

    Private Sub btnCANCELAR_COMU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCANCELAR_COMU.Click
        ' Runs on the UI thread while a worker is sending; the worker enables this button only
        ' after the connection is in place.
        _objCOM.Cancelar()
    End Sub

    Private Sub cboTIPOCOMUNICACAO_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTIPOCOMUNICACAO.SelectedIndexChanged
        ' Index 1 is "USB" and index 0 is "TCP/IP", following the order in EncherCombos. The saved
        ' drive is restored only if it is still in range, e.g. a stored 2 is skipped when only two
        ' drives are listed.
        If cboTIPOCOMUNICACAO.SelectedIndex = 1 Then
            cboDRIVE.Enabled = True
            lblDispositivoUsb.Enabled = True
            If cboDRIVE.Items.Count > 0 Then
                If My.Settings.UltimoDriverSelecionado < cboDRIVE.Items.Count Then
                    cboDRIVE.SelectedIndex = My.Settings.UltimoDriverSelecionado
                End If
            End If
        Else
            cboDRIVE.Enabled = False
            lblDispositivoUsb.Enabled = False
            cboDRIVE.SelectedIndex = -1
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Only USB needs a drive; TCP/IP proceeds with none selected.
        If cboTIPOCOMUNICACAO.SelectedIndex = 1 AndAlso cboDRIVE.SelectedIndex < 0 Then
            Call MsgBox("Você deve selecionar um dispositivo", MsgBoxStyle.Exclamation)
            cboDRIVE.Focus()
            Exit Sub
        End If

        Call ProcessarEnvioFuncionarios()

    End Sub

    Private Sub btnTIPOFECHAR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTIPOFECHAR.Click
        Call HabilitaLinks(True)
        pnlSELECIONAR_COMUNICACAO.Visible = False
    End Sub

    Private Sub ProcessarEnvioFuncionarios()

        ' Selections are saved before sending, -1 included, so the next EncherCombos and the type
        ' handler restore them.
        My.Settings.UltimoDriverSelecionado = cboDRIVE.SelectedIndex
        My.Settings.UltimoTipoComunicacao = cboTIPOCOMUNICACAO.SelectedIndex
        My.Settings.Save()

        Dim ThreadSend As New Threading.Thread(AddressOf EnviarFuncionarios)

        ThreadSend.Start()
        While ThreadSend.IsAlive()
            Threading.Thread.Sleep(50)
            Application.DoEvents()
        End While

        If _ret.Erro Then
            Call modPRINCIPAL.Mensagem(_ret.MsgErro, MsgBoxStyle.Critical)
        Else
            Call modPRINCIPAL.Mensagem("Funcionários enviados com sucesso", MsgBoxStyle.Information)
        End If
        Call HabilitaLinks(True)
        ' Hides the progress panel that EnviarFuncionarios showed.
        pnlCOMUNICANDO.Visible = False

    End Sub

    Private Sub HabilitaLinks(ByVal Habilitar As Boolean)
        lnkDATA_HORA.Enabled = Habilitar
        lnkFUNCIONARIOS.Enabled = Habilitar
        lnkEMPRESA.Enabled = Habilitar
    End Sub

    ''' <summary>
    ''' Runs on the worker thread, so controls are reached only through Invoke. Cancel becomes
    ''' available only once Conectar succeeds.
    ''' </summary>
    Private Sub EnviarDataHora()
        _ret = _objCOM.Conectar
        If _ret.Erro = False Then
            Invoke(Sub() btnCANCELAR_COMU.Enabled = True)
            _ret = _objCOM.EnviarDataHora
        End If
    End Sub
    Private Sub EnviarEmpresa()
        _ret = _objCOM.Conectar
        If _ret.Erro = False Then
            Invoke(Sub() btnCANCELAR_COMU.Enabled = True)
            _ret = _objCOM.EnviarEmpresa
        End If
    End Sub
    Private Sub EnviarFuncionarios()

        Dim tipoComunicacao As Integer
        Dim Drive As String = String.Empty


        ' Invoke is synchronous, so tipoComunicacao and Drive are filled before the branch below
        ' reads them. Drive comes from the "caminho" column, the drive's root name such as "E:\".
        Invoke(Sub()
                   pnlSELECIONAR_COMUNICACAO.Visible = False
                   pnlCOMUNICANDO.Visible = True
                   HabilitaLinks(False)

                   'Recupera as configurações de selecao
                   tipoComunicacao = cboTIPOCOMUNICACAO.SelectedIndex
                   If cboDRIVE.SelectedIndex >= 0 Then
                       Drive = cboDRIVE.SelectedValue.ToString()
                   End If

               End Sub)

        ' Type 0 connects before sending. Any other index skips Conectar and passes the drive path
        ' and equipment number instead.
        If tipoComunicacao = 0 Then

            _ret = _objCOM.Conectar

            If _ret.Erro = False Then
                Invoke(Sub()
                           btnCANCELAR_COMU.Enabled = True
                       End Sub)

                _ret = _objCOM.EnviarFuncionarios()
            End If
        Else
            Invoke(Sub()
                       btnCANCELAR_COMU.Enabled = True
                   End Sub)

            _ret = _objCOM.EnviarFuncionarios(Drive, _numeroEquipamento)
        End If


    End Sub

    Private Sub AjustarTela()
        CentralizaObjeto(pnlCOMUNICANDO, Me)
        pnlSELECIONAR_COMUNICACAO.Location = New Point(26, 71)
    End Sub

    Private Sub EncherCombos()
        cboTIPOCOMUNICACAO.Items.Clear()
        cboTIPOCOMUNICACAO.Items.Add("TCP/IP")
        cboTIPOCOMUNICACAO.Items.Add("USB")
        ' Setting the index fires cboTIPOCOMUNICACAO_SelectedIndexChanged. The drive list is
        ' filled only afterwards, so that handler's drive restore finds no rows from this fill.
        cboTIPOCOMUNICACAO.SelectedIndex = My.Settings.UltimoTipoComunicacao

        cboDRIVE.Items.Clear()

        Dim driversTable As New DataTable
        driversTable.Columns.Add("caminho", GetType(String))
        driversTable.Columns.Add("descricao", GetType(String))

        ' Only removable and fixed drives are listed. E.g. a removable drive named "E:\" with a
        ' blank label becomes the row ("E:\", "Disco Removível (E:)").
        For Each info As System.IO.DriveInfo In System.IO.DriveInfo.GetDrives()
            ' Reading VolumeLabel can throw for a drive that cannot be read; such drives are left
            ' out and the loop continues.
            Try
                If info.DriveType = System.IO.DriveType.Removable OrElse info.DriveType = System.IO.DriveType.Fixed Then

                    Dim nomeDrive As String = info.Name
                    Dim letraDrive As String = nomeDrive.Substring(0, 1)

                    Dim labelDrive As String
                    If info.DriveType = System.IO.DriveType.Removable Then
                        labelDrive = If(String.IsNullOrWhiteSpace(info.VolumeLabel), "Disco Removível", info.VolumeLabel)
                    Else
                        labelDrive = If(String.IsNullOrWhiteSpace(info.VolumeLabel), "Disco Local", info.VolumeLabel)
                    End If

                    Dim descricao As String = String.Format("{0} ({1}:)", labelDrive, letraDrive)

                    driversTable.Rows.Add(nomeDrive, descricao)

                End If
            Catch ex As Exception
                'Ignora drives que não puderem ser lidos
                Continue For
            End Try
        Next

        ' With ValueMember "caminho", SelectedValue returns the root path that EnviarFuncionarios
        ' reads.
        cboDRIVE.DataSource = driversTable
        cboDRIVE.DisplayMember = "descricao"
        cboDRIVE.ValueMember = "caminho"

        If cboDRIVE.Items.Count > 0 Then
            ' Clears the selection the binding makes automatically, so the user must choose a
            ' drive, which btnOK enforces for USB.
            cboDRIVE.SelectedIndex = -1

        End If


    End Sub

End Class
