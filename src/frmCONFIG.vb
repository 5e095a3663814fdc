' Windows Forms dialog that shows, checks, stores and sends the settings of the device chosen by
' _numeroEquipamento. Load fills the controls from a new Comunicacao's Configuracao. SalvarConfigs
' validates through ConsistirDados and ConsistirDadosComunicacao, then writes a Configuracoes
' object through BancoDeDados. Sending, status reading and closing all run SalvarConfigs first, so
' none of them goes ahead unless validation and saving succeed. One calendar control, mc, serves
' both summer-time date fields, and its Tag records which field receives the picked date.
Imports System.IO

Public Class frmCONFIG

    ''' <summary>
    ''' Only the two summer-time date fields set this flag. Load resets it after filling them, and
    ''' btnCONCLUIR reads it to decide whether to offer sending.
    ''' </summary>
    Private _alterouDados As Boolean

    Private Sub btnVERAO_INI_Click(sender As Object, e As EventArgs) Handles btnVERAO_INI.Click
        ' Tag "ini" routes the picked date to the start field in mc_DateSelected. If the mask
        ' holds no valid date, such as the blank "__/__/____", the calendar keeps its current
        ' selection.
        mc.Location = New Point(317, 292)
        mc.Tag = "ini"

        If IsDate(mskVERAO_INI.Text) Then
            mc.SetDate(CDate(mskVERAO_INI.Text))
        End If
        mc.BringToFront()
        mc.Visible = True
    End Sub

    Private Sub btnVERAO_FIM_Click(sender As Object, e As EventArgs) Handles btnVERAO_FIM.Click
        ' The calendar is placed 27 pixels lower, beside the end field, and tagged "fim".
        mc.Location = New Point(317, 319)
        mc.Tag = "fim"

        If IsDate(mskVERAO_FIM.Text) Then
            mc.SetDate(CDate(mskVERAO_FIM.Text))
        End If
        mc.BringToFront()
        mc.Visible = True
    End Sub

    Private Sub mc_DateSelected(sender As Object, e As DateRangeEventArgs) Handles mc.DateSelected
        ' Any Tag other than "ini" or "fim" writes nothing, but the calendar is still hidden. The
        ' dd/MM/yyyy format fills the mask exactly, for example 05/11/2024.
        Select Case mc.Tag.ToString
            Case "ini"
                mskVERAO_INI.Text = mc.SelectionStart.ToString("dd/MM/yyyy")

            Case "fim"
                mskVERAO_FIM.Text = mc.SelectionStart.ToString("dd/MM/yyyy")
        End Select
        mc.Visible = False
    End Sub

    Private Sub btnFECHAR_Click(sender As Object, e As EventArgs) Handles btnFECHAR.Click
        Me.Close()
    End Sub

    Private Sub frmCONFIG_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' User and password apply only to the iDClass model. The port defaults below are
        ' overwritten by the stored port a few lines later.
        txtUSUARIO.Enabled = EhModeloRepiDClass
        txtSENHA.Enabled = EhModeloRepiDClass

        If EhModeloRepiDClass Then
            txtPORTA.Text = "443"
            Me.Text = "Configurações - Rep iDClass"
        Else
            txtPORTA.Text = "1818"
        End If

        ' The combos need their data sources before the stored indexes are applied, or setting
        ' SelectedIndex would fail.
        EncherCombos()
        Dim config = New Comunicacao(_numeroEquipamento).Configuracao
        txtPORTA.Text = config.Porta.ToString()
        txtENDERECOIP.Text = config.IP
        txtCHAVECOMUNICACAO.Text = config.ChaveComunicacao.ToString()
        chkHabilitarComunicacaoViaUSB.Checked = config.ComunicacaoUSB
        nudDigitosBarras.Value = config.BarrasDigitos
        txtUSUARIO.Text = config.Usuario
        txtSENHA.Text = config.Senha
        ' The stored number is used as a row index, not a value. This matches SalvarConfigs, which
        ' saves SelectedIndex, so the row order in EncherCombos must not change.
        cboNPROVISORIO.SelectedIndex = config.NumeroProvisorio
        txtNSR.Text = config.NSR.ToString()
        cboFORMATORFID.SelectedIndex = CInt(config.TipoFormatoRFID)
        chkBLOQUEAR_REGISTRO.Checked = config.BloquearRegistroPorTeclado

        ' Both fields depend on the start date. When it equals the default Date, which is what
        ' SalvarConfigs stores for a blank field as Date.MinValue, both fields are cleared.
        mskVERAO_INI.Text = If(config.VeraoDataInicio <> Nothing, config.VeraoDataInicio.ToString(), "")
        mskVERAO_FIM.Text = If(config.VeraoDataInicio <> Nothing, config.VeraoDataFim.ToString(), "")
        ' Unchecking fires chkVERAO_CheckedChanged, which also disables the date fields.
        chkVERAO.Checked = IsDate(mskVERAO_INI.Text)
        ' Filling the date masks fired their TextChanged handlers, so the flag is cleared here to
        ' mean "changed by the user".
        _alterouDados = False

        AjustarTela()

        Dim bd = New BancoDeDados

        ' Campo N° Provisório
        Label8.Visible = TestarControleRecursos("2017/12", bd)
        cboNPROVISORIO.Visible = TestarControleRecursos("2017/12", bd)
    End Sub

    Private Sub AjustarTela()
        ' The RFID format choice is shown only for iDClass. Other models get a fixed tab page size
        ' instead.
        cboFORMATORFID.Visible = EhModeloRepiDClass
        lblFORMATORFID.Visible = EhModeloRepiDClass

        If EhModeloRepiDClass = False Then
            tbpGERAL.Width = 570
            tbpGERAL.Height = 478
        End If
    End Sub

    Private Sub btnENVIAR_Click(sender As Object, e As EventArgs) Handles btnENVIAR.Click
        ' A new Comunicacao is created for each send, after the settings have been validated and
        ' saved.
        If SalvarConfigs() Then
            Dim retorno = New Comunicacao(_numeroEquipamento).EnviarConfigs()

            If (retorno.Erro) Then
                Mensagem(retorno.MsgErro, MsgBoxStyle.Critical)
            Else
                Mensagem("Configurações enviadas com sucesso", MsgBoxStyle.Information)
            End If
        End If
    End Sub

    Private Sub btnCONCLUIR_Click(sender As Object, e As EventArgs) Handles btnCONCLUIR.Click
        If SalvarConfigs() Then
            ' AndAlso asks the question only when a summer-time date changed. Sending calls
            ' btnENVIAR_Click, which validates and saves again, so warnings can appear twice. The
            ' form closes whatever the send result.
            If _alterouDados AndAlso Mensagem("Algumas configurações foram alteradas. Deseja enviá-las agora ao equipamento?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                btnENVIAR_Click(Nothing, Nothing)
            End If

            Me.Close()
        End If
    End Sub

    Private Sub chkVERAO_CheckedChanged(sender As Object, e As EventArgs) Handles chkVERAO.CheckedChanged
        mskVERAO_INI.Enabled = chkVERAO.Checked
        btnVERAO_INI.Enabled = chkVERAO.Checked
        mskVERAO_FIM.Enabled = chkVERAO.Checked
        btnVERAO_FIM.Enabled = chkVERAO.Checked

        ' Turning summer time off blanks both dates, so SalvarConfigs stores Date.MinValue for
        ' them.
        If chkVERAO.Checked = False Then
            mskVERAO_INI.Text = ""
            mskVERAO_FIM.Text = ""
        End If
    End Sub

    Private Sub lnkSTATUS_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkSTATUS.LinkClicked
        Dim dt = New DataTable

        ' The table is filled by ReceberStatus and bound to the grid only when no error is
        ' returned.
        If SalvarConfigs() AndAlso ConsistirDadosComunicacao() Then
            Dim cc = New Comunicacao(_numeroEquipamento)
            Dim retorno = cc.ReceberStatus(dt)

            If (retorno.Erro) Then
                Mensagem(retorno.MsgErro, MsgBoxStyle.Critical)
            Else
                dgvSTATUS.DataSource = dt
                Mensagem("Status recebido com sucesso", MsgBoxStyle.Information)
            End If
        End If
    End Sub

    Private Sub mskVERAO_INI_TextChanged(sender As Object, e As EventArgs) Handles mskVERAO_INI.TextChanged
        _alterouDados = True
    End Sub

    Private Sub mskVERAO_FIM_TextChanged(sender As Object, e As EventArgs) Handles mskVERAO_FIM.TextChanged
        _alterouDados = True
    End Sub

    ''' <summary>
    ''' Each combo gets its own two-column table, with id as value and descricao as display text.
    ''' Communication type offers only Tcp/Ip.
    ''' </summary>
    Private Sub EncherCombos()
        ' combo de Tipo Comunicacao
        Dim dt As New DataTable
        dt.Columns.Add("id", GetType(Integer))
        dt.Columns.Add("descricao", GetType(String))
        dt.Rows.Add(0, "Tcp/Ip")

        cboTIPOCOMUNICACAO.DataSource = dt
        cboTIPOCOMUNICACAO.DisplayMember = "descricao"
        cboTIPOCOMUNICACAO.ValueMember = "id"
        cboTIPOCOMUNICACAO.SelectedIndex = 0

        ' combo de NProvisorio
        dt = New DataTable
        dt.Columns.Add("id", GetType(Integer))
        dt.Columns.Add("descricao", GetType(String))
        dt.Rows.Add(Comunicacao.NProvisorio.NaoUtilizar, "Não Utilizar")
        dt.Rows.Add(Comunicacao.NProvisorio.EnviarComoBarras, "Enviar como Barras")
        dt.Rows.Add(Comunicacao.NProvisorio.EnviarComoRFID, "Enviar como RFID")

        cboNPROVISORIO.DataSource = dt
        cboNPROVISORIO.DisplayMember = "descricao"
        cboNPROVISORIO.ValueMember = "id"
        cboNPROVISORIO.SelectedIndex = 0

        dt = New DataTable
        dt.Columns.Add("id", GetType(Integer))
        dt.Columns.Add("descricao", GetType(String))
        dt.Rows.Add(Comunicacao.TipoRfid.FormatoSimples, "Simples (com vírgula)")
        dt.Rows.Add(Comunicacao.TipoRfid.FormatoDecimal, "Decimal")

        cboFORMATORFID.DataSource = dt
        cboFORMATORFID.DisplayMember = "descricao"
        cboFORMATORFID.ValueMember = "id"
        cboFORMATORFID.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Returns False when validation fails or anything throws. The settings file is deleted before
    ''' the database save. A caught exception shows one generic message, for example a port of
    ''' "abc", which ConsistirDadosComunicacao checks only for blankness.
    ''' </summary>
    Private Function SalvarConfigs() As Boolean
        Try
            If Not ConsistirDados() Then
                Return False
            End If

            Dim arquivo As String = RetornaCaminhoArquivoConfigs()

            If File.Exists(arquivo) Then
                File.Delete(arquivo)
            End If

            Dim config = New Comunicacao.Configuracoes()
            config.IP = txtENDERECOIP.Text
            config.Porta = Convert.ToInt32(txtPORTA.Text)
            config.ChaveComunicacao = Convert.ToUInt32(txtCHAVECOMUNICACAO.Text)
            ' A blank or invalid date becomes Date.MinValue, which Load later treats as absent.
            config.VeraoDataInicio = If(IsDate(mskVERAO_INI.Text), Convert.ToDateTime(mskVERAO_INI.Text), Date.MinValue)
            config.VeraoDataFim = If(IsDate(mskVERAO_FIM.Text), Convert.ToDateTime(mskVERAO_FIM.Text), Date.MinValue)
            config.ComunicacaoUSB = chkHabilitarComunicacaoViaUSB.Checked
            config.BarrasDigitos = nudDigitosBarras.Value
            config.Usuario = txtUSUARIO.Text
            config.Senha = txtSENHA.Text
            config.NumeroProvisorio = cboNPROVISORIO.SelectedIndex

            ' NSR has already passed Integer.TryParse in ConsistirDados, so this conversion does
            ' not fail.
            config.NSR = Convert.ToInt32(txtNSR.Text)
            ' The combo index is cast straight to the enum, relying on the row order set in
            ' EncherCombos.
            config.TipoFormatoRFID = CType(cboFORMATORFID.SelectedIndex, Comunicacao.TipoRfid)
            config.BloquearRegistroPorTeclado = chkBLOQUEAR_REGISTRO.Checked

            Dim bd = New BancoDeDados()

            bd.SalvarConfiguracao(_numeroEquipamento, config)
        Catch ex As Exception
            Mensagem("Falha ao salvar dados de configuração", MsgBoxStyle.Critical)
            Return False
        End Try

        Return True
    End Function


    ''' <summary>
    ''' Checks run in order: communication, summer-time dates when enabled, then NSR. The first
    ''' failure shows a message, switches to tbpGERAL, focuses the field and returns False.
    ''' </summary>
    Private Function ConsistirDados() As Boolean
        If Not ConsistirDadosComunicacao() Then
            Return False
        End If

        ' Verifica se os horários de verão estão corretos
        If chkVERAO.Checked Then
            ' "__/__/____" is the untouched mask text.
            If mskVERAO_INI.Text = "__/__/____" Or (Not IsDate(mskVERAO_INI.Text)) Then
                Mensagem("Data inicial do horário de verão inválida", MsgBoxStyle.Exclamation)
                tbcCONFIGS.SelectedTab = tbpGERAL
                mskVERAO_INI.Focus()
                Return False
            End If

            If mskVERAO_FIM.Text = "__/__/____" Or (Not IsDate(mskVERAO_FIM.Text)) Then
                Mensagem("Data final do horário de verão inválida", MsgBoxStyle.Exclamation)
                tbcCONFIGS.SelectedTab = tbpGERAL
                mskVERAO_FIM.Focus()
                Return False
            End If

            ' Equal start and end dates are accepted. Only a start after the end is rejected.
            If CDate(mskVERAO_INI.Text) > CDate(mskVERAO_FIM.Text) Then
                Mensagem("A data inicial do horário de verão deve ser menor do que a data final", MsgBoxStyle.Exclamation)
                tbcCONFIGS.SelectedTab = tbpGERAL
                mskVERAO_INI.Focus()
                Return False
            End If

            ' This case only warns. Validation continues and the start date is saved unchanged.
            If CDate(mskVERAO_INI.Text) <= Now.Date Then
                Mensagem("A data inicial do horário de verão era anterior à atual e foi desconsiderada", MsgBoxStyle.Exclamation)
            End If

            ' The end must be strictly after today, so an end date equal to today is rejected.
            If CDate(mskVERAO_FIM.Text) <= Now.Date Then
                Mensagem("A data final deve ser superior a data atual", MsgBoxStyle.Exclamation)
                tbcCONFIGS.SelectedTab = tbpGERAL
                mskVERAO_FIM.Focus()
                Return False
            End If
        End If

        Dim nsr As Integer

        If Not Integer.TryParse(txtNSR.Text, nsr) Then
            Mensagem("Preencha o campo Último NSR corretamente", MsgBoxStyle.Exclamation)
            tbcCONFIGS.SelectedTab = tbpGERAL
            txtNSR.Focus()
            Return False
        End If

        Return True
    End Function

    Private Function ConsistirDadosComunicacao() As Boolean
        If String.IsNullOrEmpty(txtENDERECOIP.Text.Trim()) Then
            Mensagem("Preencha o IP corretamente", MsgBoxStyle.Exclamation)
            tbcCONFIGS.SelectedTab = tbpGERAL
            txtENDERECOIP.Focus()
            Return False
        End If

        If String.IsNullOrEmpty(txtPORTA.Text.Trim()) Then
            Mensagem("Preencha a Porta TCP corretamente", MsgBoxStyle.Exclamation)
            tbcCONFIGS.SelectedTab = tbpGERAL
            txtPORTA.Focus()
            Return False
        End If

        ' A blank key becomes "0", so Convert.ToUInt32 in SalvarConfigs receives 0.
        If String.IsNullOrEmpty(txtCHAVECOMUNICACAO.Text.Trim()) Then
            txtCHAVECOMUNICACAO.Text = "0"
        Else
            Dim valor As Long

            ' The check uses Long, so "-1" passes here but then makes Convert.ToUInt32 throw in
            ' SalvarConfigs, where the catch shows the generic save-failure message.
            If Not Long.TryParse(txtCHAVECOMUNICACAO.Text, valor) Then
                Mensagem("Preencha a Chave de Comunicação corretamente", MsgBoxStyle.Exclamation)
                tbcCONFIGS.SelectedTab = tbpGERAL
                txtCHAVECOMUNICACAO.Focus()
                Return False
            End If
        End If

        Return True
    End Function

End Class
