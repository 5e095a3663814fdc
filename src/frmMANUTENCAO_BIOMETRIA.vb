''' <summary>
''' Manages fingerprint templates in two grids: one holds the templates stored in the system
''' (m_funcionariosDigitais), the other holds those on the device (m_comunicacao). Fingerprints can
''' be listed, sent, received and deleted on either side. Each device operation first calls
''' HabilitarBotoes(False) to lock the buttons and show pnlCOMUNICANDO. It then runs the Comunicacao
''' call on a thread-pool delegate while the UI thread polls and pumps messages. After the wait, the
''' handler checks m_cancelou first, then the returned error, and only then refreshes the affected
''' grid. HabilitarBotoes(True) closes every operation, unlocking the buttons and clearing
''' m_cancelou.
''' </summary>
Public Class frmMANUTENCAO_BIOMETRIA

    ''' <summary>
    ''' Takes no arguments, so each operation wraps a lambda that captures its inputs and writes the
    ''' handler's local retorno, which is read only after the wait loop sees completion.
    ''' </summary>
    Private Delegate Sub DelegateComunicacao()

    Private m_funcionariosDigitais As New FuncionariosDigitais
    Private m_comunicacao As Comunicacao
    ''' <summary>
    ''' Set by the Cancel button, read after each wait to skip error and refresh handling, and
    ''' cleared either there or by HabilitarBotoes(True).
    ''' </summary>
    Private m_cancelou As Boolean

    Const TIPO_BIOMETRIA_REPIDX As String = "15"

    Private Sub frmMANUTENCAO_BIOMETRIA_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The panel is visible exactly while an operation runs, so the window cannot be closed in
        ' the middle of a device call or a local deletion.
        If pnlCOMUNICANDO.Visible Then e.Cancel = True
    End Sub

    Private Sub frmMANUTENCAO_BIOMETRIA_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CentralizaObjeto(pnlCOMUNICANDO, Me)
        AtualizaListaDigitaisSistema()

        ' Created after the system grid is filled; the device grid stays empty until the user
        ' lists it.
        m_comunicacao = New Comunicacao(_numeroEquipamento)
    End Sub

    Private Sub btnLISTAR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLISTAR.Click
        AtualizaListaDigitaisEquipamento()
    End Sub

    Private Sub btnAPAGAR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAPAGAR_EQUIP.Click
        ' With no rows or no selection, no call is made and retorno keeps its freshly constructed
        ' state, which decides whether the list is refreshed below.
        If dgvDIGITAIS_EQUIPAMENTO.Rows.Count = 0 Then Exit Sub

        Dim retorno As New Comunicacao.RetornoComunicacao
        Dim listaDocumentos As New List(Of String)

        lblINFO.Text = "Apagando biometrias"
        HabilitarBotoes(False)
        Application.DoEvents()

        If dgvDIGITAIS_EQUIPAMENTO.SelectedRows.Count <> 0 Then
            For Each row As DataGridViewRow In dgvDIGITAIS_EQUIPAMENTO.SelectedRows
                listaDocumentos.Add(row.Cells("documento").Value.ToString)
            Next

            Dim ar As IAsyncResult
            Dim delegateObj As DelegateComunicacao

            delegateObj = New DelegateComunicacao(Sub() retorno = m_comunicacao.ApagarDigitais(listaDocumentos))
            ' The completion callback calls EndInvoke, so the asynchronous call is finished off on
            ' the worker side and the UI thread only watches IsCompleted.
            ar = delegateObj.BeginInvoke(Sub(resultado) delegateObj.EndInvoke(resultado), Nothing)
            ' Polls every 100 ms and pumps messages so the Cancel click can be handled. Cancel
            ' stops the call at its next check; the wait lasts until it has ended, and its result
            ' is ignored.
            While Not ar.IsCompleted
                Threading.Thread.Sleep(100)
                Application.DoEvents()
            End While

        End If

        If m_cancelou Then
            m_cancelou = False
        ElseIf retorno.Erro Then
            MsgBox(retorno.MsgErro, MsgBoxStyle.Critical)
        Else
            ' A successful deletion triggers a second device listing with its own wait and panel,
            ' so the grid shows what actually remains.
            AtualizaListaDigitaisEquipamento()
        End If

        HabilitarBotoes(True)
    End Sub

    Private Sub btnRECEBER_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRECEBER.Click
        If dgvDIGITAIS_EQUIPAMENTO.Rows.Count = 0 Then Exit Sub

        Dim retorno As New Comunicacao.RetornoComunicacao
        Dim listaDocumentos As New List(Of String)

        Dim listaFuncionariosNaoCadastrados = New List(Of String)

        ' Replaces the instance so that btnCANCELAR_COMU_Click, which calls
        ' m_comunicacao.Cancelar, reaches the object that runs this receive.
        m_comunicacao = New Comunicacao(_numeroEquipamento)

        lblINFO.Text = "Recebendo biometrias"
        HabilitarBotoes(False)
        Application.DoEvents()

        If dgvDIGITAIS_EQUIPAMENTO.SelectedRows.Count <> 0 Then
            For Each row As DataGridViewRow In dgvDIGITAIS_EQUIPAMENTO.SelectedRows

                Dim documento = row.Cells("documento").Value.ToString
                'Verifica se o funcionário está cadastrado
                If m_funcionariosDigitais.VerificarDocumento(documento) Then
                    listaDocumentos.Add(documento)
                Else
                    listaFuncionariosNaoCadastrados.Add(documento)
                End If
            Next

            Dim ar As IAsyncResult
            Dim delegateObj As DelegateComunicacao

            delegateObj = New DelegateComunicacao(Sub() retorno = m_comunicacao.ReceberDigitais(listaDocumentos))
            ar = delegateObj.BeginInvoke(Sub(resultado) delegateObj.EndInvoke(resultado), Nothing)
            While Not ar.IsCompleted
                Threading.Thread.Sleep(100)
                Application.DoEvents()
            End While
        End If

        ' The warning about unknown documents is shown before any error message and is suppressed
        ' after a cancel.
        If listaFuncionariosNaoCadastrados.Count > 0 And m_cancelou = False Then
            MostrarMensagemFuncionariosNaoCadastrados(listaFuncionariosNaoCadastrados)
        End If

        If m_cancelou Then
            m_cancelou = False
        ElseIf retorno.Erro Then
            MsgBox(retorno.MsgErro, MsgBoxStyle.Critical)
        Else
            ' Received templates now live in the system, so the local grid is reloaded; the device
            ' grid is left as it was.
            AtualizaListaDigitaisSistema()
        End If

        HabilitarBotoes(True)
    End Sub

    Private Sub btnENVIAR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnENVIAR.Click
        If dgvDIGITAIS_SISTEMA.SelectedRows.Count = 0 Then Exit Sub

        Dim dt As New DataTable
        Dim retorno As New Comunicacao.RetornoComunicacao

        lblINFO.Text = "Enviando biometrias"
        HabilitarBotoes(False)
        Application.DoEvents()

        ' Copies both the document and the hidden template column of each selected system row into
        ' a two-column table. EnviarDigitais receives only this table, not the grid.
        dt.Columns.Add("documento", GetType(String))
        dt.Columns.Add("template", GetType(String))
        For Each row As DataGridViewRow In dgvDIGITAIS_SISTEMA.SelectedRows
            dt.Rows.Add(row.Cells("documento").Value, row.Cells("template").Value)
        Next

        Dim ar As IAsyncResult
        Dim delegateObj As DelegateComunicacao

        delegateObj = New DelegateComunicacao(Sub() retorno = m_comunicacao.EnviarDigitais(dt))
        ar = delegateObj.BeginInvoke(Sub(resultado) delegateObj.EndInvoke(resultado), Nothing)
        While Not ar.IsCompleted
            Threading.Thread.Sleep(100)
            Application.DoEvents()
        End While

        If m_cancelou Then
            m_cancelou = False
        ElseIf retorno.Erro Then
            MsgBox(retorno.MsgErro, MsgBoxStyle.Critical)
        Else
            ' After sending, the device is listed again so its grid includes the new templates.
            AtualizaListaDigitaisEquipamento()
        End If

        HabilitarBotoes(True)
    End Sub

    Private Sub btnMARCAR_LOCAL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMARCAR_LOCAL.Click
        For Each row As DataGridViewRow In dgvDIGITAIS_SISTEMA.Rows
            row.Selected = True
        Next
    End Sub

    Private Sub btnDESMARCAR_LOCAL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDESMARCAR_LOCAL.Click
        For Each row As DataGridViewRow In dgvDIGITAIS_SISTEMA.Rows
            row.Selected = False
        Next
    End Sub

    Private Sub btnDESMARCAR_EQUIP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDESMARCAR_EQUIP.Click
        For Each row As DataGridViewRow In dgvDIGITAIS_EQUIPAMENTO.Rows
            row.Selected = False
        Next
    End Sub

    Private Sub btnMARCAR_EQUIP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMARCAR_EQUIP.Click
        For Each row As DataGridViewRow In dgvDIGITAIS_EQUIPAMENTO.Rows
            row.Selected = True
        Next
    End Sub

    Private Sub btnAPAGAR_LOCAL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAPAGAR_LOCAL.Click
        If dgvDIGITAIS_SISTEMA.SelectedRows.Count = 0 Then Exit Sub

        If MsgBox("Deseja apagar as digitais selecionadas?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            HabilitarBotoes(False)
            lblINFO.Text = "Apagando digitais"
            Application.DoEvents()

            ' Deletes one template at a time by template_codigo and pumps messages between
            ' deletions so a Cancel click is seen. A deletion already in progress completes; the
            ' loop stops before the next one.
            For Each row As DataGridViewRow In dgvDIGITAIS_SISTEMA.SelectedRows
                m_funcionariosDigitais.ExcluirDigital(CStr(row.Cells("template_codigo").Value))

                If m_cancelou Then Exit For
                Application.DoEvents()
            Next

            ' Reloads even after a cancel, so the grid reflects the deletions that did happen.
            AtualizaListaDigitaisSistema()

            If m_cancelou Then m_cancelou = False
            HabilitarBotoes(True)
        End If
    End Sub

    Private Sub btnCANCELAR_COMU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCANCELAR_COMU.Click
        ' This flag is also what stops the local deletion loop between rows.
        m_cancelou = True

        ' Signals the running communication call and m_funcionariosDigitais. Disabling the button
        ' makes repeat clicks harmless until HabilitarBotoes(False) re-enables it.
        m_comunicacao.Cancelar()
        m_funcionariosDigitais.Cancelar()

        btnCANCELAR_COMU.Enabled = False
    End Sub

    Private Sub dgvDIGITAIS_SISTEMA_MouseClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvDIGITAIS_SISTEMA.MouseClick
        SelecionarDigitaisFuncionario()
    End Sub

    Private Sub dgvDIGITAIS_SISTEMA_MouseDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvDIGITAIS_SISTEMA.MouseDoubleClick
        SelecionarDigitaisFuncionario()
    End Sub

    Private Sub AtualizaListaDigitaisEquipamento()
        Dim dt As New DataTable
        Dim retorno As New Comunicacao.RetornoComunicacao
        ' Also replaces the instance that Cancelar reaches. btnAPAGAR_Click and btnENVIAR_Click
        ' reuse whichever instance the last listing or the form load created.
        m_comunicacao = New Comunicacao(_numeroEquipamento)

        lblINFO.Text = "Listando biometrias"
        HabilitarBotoes(False)
        Application.DoEvents()

        Dim ar As IAsyncResult
        Dim delegateObj As DelegateComunicacao

        delegateObj = New DelegateComunicacao(Sub() retorno = m_comunicacao.ListarDigitais(dt))
        ar = delegateObj.BeginInvoke(Sub(resultado) delegateObj.EndInvoke(resultado), Nothing)

        While Not ar.IsCompleted
            Threading.Thread.Sleep(100)
            Application.DoEvents()
        End While

        ' On cancel or error, the device grid keeps its previous contents and count.
        If m_cancelou Then
            m_cancelou = False
        ElseIf retorno.Erro Then
            MsgBox(retorno.MsgErro, MsgBoxStyle.Critical)
        Else
            PreencheTabelaEquipamento(dt)
        End If

        HabilitarBotoes(True)
    End Sub

    ''' <summary>
    ''' Mostra uma mensagem falando que as digitais
    ''' dos funcionários não cadastrados não foram transferidas
    ''' </summary>
    ''' <param name="listaFuncionariosNaoCadastrados"></param>
    Private Sub MostrarMensagemFuncionariosNaoCadastrados(ByVal listaFuncionariosNaoCadastrados As List(Of String))
        ' The header is built in two passes. String.Format puts the document name into {0} and
        ' turns each {{0}} into {0}, then AppendFormat fills those with "" or "s". With 3
        ' documents and UsaPortaria671 on, it reads "...os funcionários cadastrados com os
        ' seguintes CPF:".
        Dim sbMensagem = New Text.StringBuilder

        'Cabeçalho, pessoa ou pessoas.
        sbMensagem.AppendFormat(String.Format("Não foi possível encontrar no banco de dados o{{0}} funcionário{{0}} cadastrado{{0}} com o{{0}} seguinte{{0}} {0}:",
                                              RetornarNomeDocumento),
                                (If(listaFuncionariosNaoCadastrados.Count = 1, "", "s")))

        sbMensagem.AppendLine()
        sbMensagem.AppendLine()

        For index = 0 To listaFuncionariosNaoCadastrados.Count - 1
            ' At most ten documents are listed. With 12, indexes 0 to 9 are printed and then
            ' "Entre outros..."; with exactly 10, no trailer is added.
            If index >= 10 Then
                sbMensagem.AppendLine("Entre outros...")
                Exit For
            End If

            sbMensagem.AppendLine(listaFuncionariosNaoCadastrados(index))
        Next

        sbMensagem.AppendLine()
        sbMensagem.AppendLine("Portanto, suas biometrias não foram recebidas.")

        MsgBox(sbMensagem.ToString, MsgBoxStyle.Exclamation)
    End Sub


    Private Sub AtualizaListaDigitaisSistema()
        ' The returned table must contain every column named below: the name indexer yields
        ' Nothing for a missing column, and setting its properties would then throw.
        Dim listaFuncionarios As DataTable = m_funcionariosDigitais.ListarDigitais

        dgvDIGITAIS_SISTEMA.DataSource = listaFuncionarios
        dgvDIGITAIS_SISTEMA.Columns("template").Visible = False
        dgvDIGITAIS_SISTEMA.Columns("template_codigo").Visible = False
        dgvDIGITAIS_SISTEMA.Columns("funcionario_id").Visible = False
        dgvDIGITAIS_SISTEMA.Columns("n_identificador").Visible = False
        dgvDIGITAIS_SISTEMA.Columns("dedo").Visible = False

        dgvDIGITAIS_SISTEMA.Columns("documento").HeaderText = RetornarNomeDocumento()
        dgvDIGITAIS_SISTEMA.Columns("documento").Width = 110
        dgvDIGITAIS_SISTEMA.Columns("nome").HeaderText = "Nome"
        dgvDIGITAIS_SISTEMA.Columns("nome").Width = 270
        dgvDIGITAIS_SISTEMA.Columns("dedoLetra").HeaderText = "Dedo"

        ' Counts table rows, so an employee with several fingers enrolled is counted once per
        ' fingerprint.
        lblT_LOCAL.Text = listaFuncionarios.Rows.Count.ToString
    End Sub

    Private Function RetornarNomeDocumento() As String
        ' The same label is used for the grid headers and the warning message, so both switch
        ' together with UsaPortaria671.
        If UsaPortaria671 Then
            Return "CPF"
        End If
        Return "Nº PIS/PASEP"
    End Function

    Private Sub PreencheTabelaEquipamento(ByRef lista As DataTable)
        ' Nothing leaves the device grid and its count untouched.
        If lista IsNot Nothing Then

            ' The sort is set on DefaultView, which is the view the grid binds to, so rows appear
            ' ordered by name while the table itself is not reordered.
            lista.DefaultView.Sort = "nome asc"

            dgvDIGITAIS_EQUIPAMENTO.DataSource = lista

            dgvDIGITAIS_EQUIPAMENTO.Columns("documento").HeaderText = RetornarNomeDocumento()
            dgvDIGITAIS_EQUIPAMENTO.Columns("documento").Width = 110
            dgvDIGITAIS_EQUIPAMENTO.Columns("nome").HeaderText = "Nome"
            dgvDIGITAIS_EQUIPAMENTO.Columns("nome").Width = 270
            ' numeroDigitais is the per-document finger count reported by the device listing.
            dgvDIGITAIS_EQUIPAMENTO.Columns("numeroDigitais").HeaderText = "Dedos"

            lblT_EQUIP.Text = lista.Rows.Count.ToString
        End If
    End Sub

    Private Sub HabilitarBotoes(ByVal habilitar As Boolean)

        btnAPAGAR_LOCAL.Enabled = habilitar
        btnENVIAR.Enabled = habilitar

        btnAPAGAR_EQUIP.Enabled = habilitar
        btnLISTAR.Enabled = habilitar
        btnRECEBER.Enabled = habilitar

        ' Clearing m_cancelou here means a cancel never carries over into the next operation, even
        ' on paths that do not clear it themselves.
        If habilitar Then
            m_cancelou = False
            pnlCOMUNICANDO.Visible = False
        Else
            ' Re-enables Cancel for each new operation, since a previous click left it disabled.
            btnCANCELAR_COMU.Enabled = True
            pnlCOMUNICANDO.Visible = True
        End If

        btnMARCAR_LOCAL.Enabled = habilitar
        btnDESMARCAR_LOCAL.Enabled = habilitar
        btnMARCAR_EQUIP.Enabled = habilitar
        btnDESMARCAR_EQUIP.Enabled = habilitar
    End Sub

    ''' <summary>
    ''' Seleciona todas as digitais do funcionário selecionado
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SelecionarDigitaisFuncionario()
        ' Reads column index 1 of the clicked row and selects every row with the same value, so
        ' all fingers of that employee are included. Earlier selections are kept, not cleared.
        If dgvDIGITAIS_SISTEMA.CurrentCell IsNot Nothing Then
            Dim linha As Integer = dgvDIGITAIS_SISTEMA.CurrentCell.RowIndex
            Dim codigoFunc As String = dgvDIGITAIS_SISTEMA.Rows(linha).Cells(1).Value.ToString

            For i As Integer = 0 To dgvDIGITAIS_SISTEMA.Rows.Count - 1
                If dgvDIGITAIS_SISTEMA.Rows(i).Cells(1).Value.ToString = codigoFunc Then
                    dgvDIGITAIS_SISTEMA.Rows(i).Selected = True
                End If
            Next
        End If
    End Sub
End Class
