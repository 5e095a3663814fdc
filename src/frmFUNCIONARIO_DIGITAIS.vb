''' <summary>
''' A Windows Forms screen that captures, stores and syncs fingerprint templates for one employee,
''' identified by FuncionarioIDBio and a document number read from the database on load. Enrolment
''' runs in the capture panel: FazerCaptura reads one finger image at a time into m_listaDigitais,
''' three captures are merged by MontarTemplate, and SalvarDigital inserts or updates the merged
''' template before AtualizarGrade reloads the grid. m_digitalID picks between insert and update, so
''' it must be set before IniciaCaptura opens the panel. The device panel sends, deletes or receives
''' this employee's templates on a background delegate while the UI thread polls and can cancel
''' through m_cancelou.
''' </summary>
Public Class frmFUNCIONARIO_DIGITAIS

    ''' <summary>
    ''' Zero means a new fingerprint; a non-zero value is the grid row ID being re-captured, which
    ''' makes SalvarDigital call AlterarDigital instead of IncluirDigital.
    ''' </summary>
    Private m_digitalID As Integer
    ''' <summary>
    ''' Finger letter, where "A" is finger 1, "B" is finger 2 and so on; SalvarDigital turns it back
    ''' into a number only when updating.
    ''' </summary>
    Private m_dedo As Char
    Private m_Comunicacao As Comunicacao
    Private m_documento As String
    ''' <summary>
    ''' One row per capture, holding the template bytes and the bitmap; its row count drives the
    ''' three-capture limit and the thumbnail positions.
    ''' </summary>
    Private m_listaDigitais As New DataTable
    Private m_templateFinal As Byte()
    ''' <summary>
    ''' Highest quality reported by the device among the current captures; reset by LimparDigitais.
    ''' </summary>
    Private m_melhorQualidade As Integer
    ''' <summary>
    ''' Filter on tipo_biometria, so the grid only lists templates of this biometric type.
    ''' </summary>
    Private Const BIOMETRIA_REPIDX As Integer = 15
    Private Const TIMEOUT_CAPTURA As Integer = 10
    ''' <summary>
    ''' Set by the cancel button while a device call runs; each polling method reads it and then
    ''' clears it, and HabilitarBotoes(True) clears it again.
    ''' </summary>
    Private m_cancelou As Boolean

    Private m_funcionariosDigitais As New FuncionariosDigitais

    Private Delegate Sub DelegateComunicacao()

#Region "Eventos"

    Private Sub btnINCLUIR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnINCLUIR.Click

        m_digitalID = 0
        ' Letter comes from the grid's row count, but for a new record SalvarDigital numbers the
        ' finger from RetornarUltimaDigital instead.
        m_dedo = RetornarNomeDedo()

        LimparDigitais()
        IniciaCaptura()

    End Sub

    Private Sub cmdCAPTURAR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCAPTURAR.Click

        ' The merge takes exactly three templates, so a fourth capture is refused here and
        ' cmdCAP_OK refuses fewer than three.
        If m_listaDigitais.Rows.Count >= 3 Then
            MsgBox("Não é possível incluir biometrias, pois o limite máximo permitido pelo equipamento foi atingido.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        cmdCAPTURAR.Enabled = False

        ' Invoke on the form's own thread runs FazerCaptura synchronously, so the button stays
        ' disabled while the device reads.
        Me.Invoke(Sub() FazerCaptura())

        If cmdCAPTURAR.Tag Is Nothing Then    'Verifica se o usuario cancelou a captura
            cmdCAPTURAR.Enabled = True
        End If

    End Sub

    Private Sub btnAPAGAR_ULTIMA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAPAGAR_ULTIMA.Click

        If m_listaDigitais.Rows.Count = 0 Then
            Exit Sub
        End If

        ' Removing the row first makes the new count n point at the removed capture's controls.
        ' Each capture added a label and then a picture box, so they sit at indices 2n and 2n+1.
        m_listaDigitais.Rows.RemoveAt(m_listaDigitais.Rows.Count - 1)

        ' The second RemoveAt uses the same index because the picture box shifts down into it.
        ' Example: with 3 captures the count becomes 2, and index 4 is removed twice, deleting
        ' controls 4 and 5. This relies on the panel holding only those pairs.
        pnlDIG_CAPS.Controls.RemoveAt(m_listaDigitais.Rows.Count * 2)
        pnlDIG_CAPS.Controls.RemoveAt(m_listaDigitais.Rows.Count * 2)

        If m_listaDigitais.Rows.Count = 0 Then
            imgDIG_PRINC.Image = Nothing
        Else
            ' Shows the capture that is now last, mirroring FazerCaptura, which always shows the
            ' newest one.
            imgDIG_PRINC.Image = m_listaDigitais.Rows(m_listaDigitais.Rows.Count - 1).Item("imagem")
        End If

        pnlDIG_CAPS.Refresh()

    End Sub

    Private Sub btnAPAGAR_TODAS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAPAGAR_TODAS.Click

        LimparDigitais()
        pnlDIG_CAPS.Refresh()
        pnlDIG_CAPS.Controls.Clear()
        ' DataTable.Clear removes rows but keeps the columns that FazerCaptura added on the first
        ' capture.
        m_listaDigitais.Clear()

    End Sub

    Private Sub cmdCAP_FECHAR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCAP_FECHAR.Click

        pnlCAPTURA.Visible = False
        imgDIG_PRINC.Image = Nothing
        pnlDIG_CAPS.Refresh()
        pnlDIG_CAPS.Controls.Clear()
        ' Closing discards all captures without saving anything.
        m_listaDigitais.Clear()


    End Sub

    Private Sub dgvGRADE_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvGRADE.CellDoubleClick

        CarregarDadosDigital()

    End Sub

    Private Sub btnFECHAR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFECHAR.Click

        Me.Close()

    End Sub

    Private Sub btnEXCLUIR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEXCLUIR.Click

        If dgvGRADE.Rows.Count = 0 Then
            Exit Sub
        End If

        ' Opens with "last only" preselected, so the narrower delete is the default.
        CentralizaObjeto(pnlEXCLUIR, Me)
        optEXC_ULTIMO.Checked = True
        pnlEXCLUIR.Visible = True

    End Sub

    Private Sub btnEXC_FECHAR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEXC_FECHAR.Click

        pnlEXCLUIR.Visible = False

    End Sub

    Private Sub btnEXC_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEXC_OK.Click

        Dim digitais As New FuncionariosDigitais
        ' Employee ID is looked up from the document number, so deleting all templates depends on
        ' m_documento having been loaded.
        Dim idFun As Integer = digitais.RetornarIdFuncionario(m_documento)

        If optEXC_ULTIMO.Checked = True Then

            ' The grid is ordered by dedo, so the last row is the highest-numbered finger.
            Dim templateCodigo As String = dgvGRADE.Rows(dgvGRADE.Rows.Count - 1).Cells("template_codigo").Value

            digitais.ExcluirDigital(templateCodigo)

        Else

            digitais.ExcluirTodasDigitais(idFun)

        End If

        pnlEXCLUIR.Visible = False

        AtualizarGrade()

    End Sub

    Private Sub cmdCAP_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCAP_OK.Click

        If m_listaDigitais.Rows.Count < 3 Then
            MsgBox("É necessário capturar 3 imagens para o cadastro.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' MontarTemplate sets m_templateFinal only on success; on any failure it stays Nothing and
        ' nothing is saved.
        MontarTemplate()

        If m_templateFinal IsNot Nothing Then

            SalvarDigital(m_templateFinal)
            pnlCAPTURA.Visible = False

        End If

        ' The cleanup runs whether or not the save happened, so a failed merge also discards the
        ' three captures, and m_templateFinal is reset for the next enrolment.
        pnlDIG_CAPS.Refresh()
        pnlDIG_CAPS.Controls.Clear()
        m_listaDigitais.Clear()
        LimparDigitais()
        m_templateFinal = Nothing

    End Sub

    Private Sub frmFUNCIONARIO_DIGITAIS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Must run before AtualizarGrade and any save, because it fills m_documento, which
        ' template codes and device calls use.
        CarregaFuncionario()
        AtualizarGrade()

    End Sub

    Private Sub btnALTERAR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnALTERAR.Click

        If dgvGRADE.CurrentRow IsNot Nothing Then
            CarregarDadosDigital()
        End If

    End Sub

    Private Sub pnlDIG_CAPS_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles pnlDIG_CAPS.Scroll

        pnlDIG_CAPS.Refresh()

    End Sub

    Private Sub btnCANCELAR_COMU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCANCELAR_COMU.Click

        m_cancelou = True
        ' Asks both the device layer and the data layer to stop; the polling loop still waits for
        ' the background call to return.
        m_Comunicacao.Cancelar()
        m_funcionariosDigitais.Cancelar()
        ' Stays disabled until HabilitarBotoes(False) re-enables it at the start of the next
        ' device operation.
        btnCANCELAR_COMU.Enabled = False

    End Sub

    Private Sub btnCOM_ABRIR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCOM_ABRIR.Click

        CentralizaObjeto(pnlCOMUNICAR, Me)
        pnlCOMUNICAR.Visible = True
        optCOM_ATUALIZAR.Checked = True

    End Sub

    Private Sub btnCOM_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCOM_OK.Click

        pnlCOMUNICAR.Visible = False

        ' Only centred here; each operation shows the panel through HabilitarBotoes(False), and an
        ' operation that exits early never shows it.
        CentralizaObjeto(pnlCOMUNICANDO, Me)

        If optCOM_ATUALIZAR.Checked = True Then

            AtualizaListaDigitaisPessoa()

        ElseIf optCOM_EXCLUIR.Checked = True Then

            ApagaListaDigitaisPessoa()

        ElseIf optCOM_RECEBER.Checked = True Then

            RecebeListaDigitaisPessoa()

        End If

    End Sub

    Private Sub btnCOM_FECHAR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCOM_FECHAR.Click

        pnlCOMUNICAR.Visible = False

    End Sub

#End Region

#Region "Métodos"

    Private Sub IniciaCaptura()

        CentralizaObjeto(pnlCAPTURA, Me)

        ' Nothing for an Integer is 0, so this clears the previous captures only when re-capturing
        ' an existing record.
        If m_digitalID <> Nothing Then
            LimparDigitais()
        End If

        pnlCAPTURA.Visible = True
        pnlCAPTURA.BringToFront()

    End Sub

    Private Sub LimparDigitais()

        imgDIG_PRINC.Image = Nothing
        ' Does not touch m_listaDigitais or the thumbnail panel; callers clear those separately.
        cmdCAPTURAR.Enabled = True
        cmdCAPTURAR.Tag = Nothing
        m_melhorQualidade = 0

    End Sub

    Private Sub FazerCaptura()

        Dim retorno As New Comunicacao.RetornoComunicacao
        Dim imagem As Bitmap = Nothing
        Dim template As Byte() = Nothing

        ' The device object is created on first use and then reused by every later capture and
        ' device operation.
        If IsNothing(m_Comunicacao) Then
            m_Comunicacao = New Comunicacao(_numeroEquipamento)
        End If

        ' Columns are added once; later Clear calls keep them, so this runs only on the first
        ' capture of the form's life.
        If m_listaDigitais.Columns.Count = 0 Then
            m_listaDigitais.Columns.Add("template", GetType(Byte()))
            m_listaDigitais.Columns.Add("imagem", GetType(Bitmap))
        End If

        ' Lets pending paint messages run before the notice is shown, because the capture call
        ' below blocks the UI thread.
        Application.DoEvents()

        CentralizaObjeto(pnlAVISO, pnlCAPTURA)
        pnlAVISO.Visible = True
        pnlAVISO.BringToFront()
        pnlAVISO.Refresh()

        Dim qualidade As Integer
        ' Template, image and quality are ByRef outputs filled by the device call.
        retorno = m_Comunicacao.CapturarDigital(template, imagem, qualidade)

        If retorno.Erro = True Then
            MsgBox(retorno.MsgErro, MsgBoxStyle.Critical)
            pnlAVISO.Visible = False
            Exit Sub
        End If

        ' A capture with no template or no image is rejected without adding a row, so the limit
        ' count is not used up.
        If template Is Nothing OrElse imagem Is Nothing Then
            MsgBox("A imagem capturada não é de boa qualidade. Por favor, tente posicionar o dedo no centro do scanner.", MsgBoxStyle.Exclamation)
            pnlAVISO.Visible = False
            Exit Sub
        End If

        If retorno.Erro = True Then
            MsgBox(retorno.MsgErro, MsgBoxStyle.Critical)
            pnlAVISO.Visible = False
            Exit Sub
        End If


        ' The row must be added before ListarDigitais, which positions and numbers the thumbnail
        ' from the new row count.
        m_listaDigitais.Rows.Add(template, imagem)

        ' Stores the best quality seen across the captures since LimparDigitais, and SalvarDigital
        ' saves it with the merged template.
        If m_melhorQualidade < qualidade Then
            m_melhorQualidade = qualidade
        End If

        ListarDigitais(imagem)

        imgDIG_PRINC.Image = imagem
        pnlAVISO.Visible = False

        pnlDIG_CAPS.Refresh()

        Application.DoEvents()

    End Sub

    Private Sub MontarTemplate()

        Dim retorno As New Comunicacao.RetornoComunicacao
        Dim templateJunto As Byte() = Nothing

        ' Reads rows 0 to 2 by index, so at least three captures must exist; cmdCAP_OK enforces
        ' this before calling.
        retorno = m_Comunicacao.JuntarTemplates(m_listaDigitais(0).Item("template"), m_listaDigitais(1).Item("template"), m_listaDigitais(2).Item("template"), templateJunto)

        If retorno.Erro = True Then
            MsgBox(retorno.MsgErro, MsgBoxStyle.Critical)
            Exit Sub
        End If

        If templateJunto IsNot Nothing Then
            m_templateFinal = templateJunto
        Else
            MsgBox("Houve um erro ao montar template.", MsgBoxStyle.Critical)
        End If


    End Sub

    Private Sub CarregaFuncionario()

        Dim bd As New BancoDeDados
        Dim tipoDocumento As String = m_funcionariosDigitais.RetornarTipoDocumentoSelect()
        ' The document column name comes from RetornarTipoDocumentoSelect, so the query reads
        ' whichever column is configured for the document.
        Dim dt As DataTable = bd.RetornaTabela(String.Format("select nome, {0} from funcionarios where id = ", tipoDocumento) & FuncionarioIDBio.ToString)


        ' A null document leaves m_documento as it was, which for a fresh form is Nothing.
        If Not IsDBNull(dt.Rows(0).Item(tipoDocumento)) Then
            m_documento = Somente_Numeros(dt.Rows(0).Item(tipoDocumento).ToString)
        End If
        lblNOME.Text = dt.Rows(0).Item("nome").ToString
        dt.Dispose()

    End Sub

    Private Sub SalvarDigital(ByVal template As Byte())

        Dim digitais As New FuncionariosDigitais
        Dim DADOS As New FuncionariosDigitais.DadosDigital
        Dim Resp As FuncionariosDigitais.ResultadoGravacaoDigital
        Dim DigitaisPessoa As Integer
        Dim CodigoTemplate As String
        Dim intDedo As Integer

        DigitaisPessoa = digitais.RetornarUltimaDigital(FuncionarioIDBio) + 1
        CodigoTemplate = m_documento & " - " & DigitaisPessoa
        intDedo = DigitaisPessoa

        DADOS.Master = False
        DADOS.Dedo = intDedo
        DADOS.FuncionarioID = FuncionarioIDBio
        DADOS.Template = template
        DADOS.TemplateCodigo = CodigoTemplate
        DADOS.Qualidade = m_melhorQualidade

        If m_digitalID = Nothing Then
            Resp = digitais.IncluirDigital(DADOS)
        Else
            ' Letter back to number, for example "B" gives 66 minus 64 = 2, the inverse of the
            ' Chr(dedo + 64) in AtualizarGrade.
            intDedo = Asc(m_dedo) - 64
            DADOS.TemplateCodigo = m_documento & " - " & intDedo
            DADOS.Dedo = intDedo
            Resp = digitais.AlterarDigital(m_digitalID, DADOS)
        End If

        ' Other results show no message; the grid is refreshed in every case.
        Select Case Resp
            Case FuncionariosDigitais.ResultadoGravacaoDigital.DigitalJaExiste
                MsgBox("Digital já existe.", MsgBoxStyle.Exclamation)
            Case FuncionariosDigitais.ResultadoGravacaoDigital.RegistroNaoEncontrado
                MsgBox("Registro não encontrado.", MsgBoxStyle.Exclamation)
            Case FuncionariosDigitais.ResultadoGravacaoDigital.TemplateCodigoCaracsInvalidos
                MsgBox("Código do Template contém caracteres inválidos.", MsgBoxStyle.Exclamation)
        End Select

        AtualizarGrade()

    End Sub

    Private Sub AtualizarGrade()

        Dim banco As New BancoDeDados
        Dim strSql As New Text.StringBuilder
        With strSql
            ' The template column is read as "temp" so a text column named "template" can be added
            ' next to it for display and sending.
            .Append("SELECT ID, template_codigo, dedo, template as temp, template_qualidade ")
            .Append("FROM funcionarios_digitais ")
            .Append("WHERE funcionario_id = ")
            .Append(FuncionarioIDBio)
            .Append(" AND tipo_biometria = ")
            .Append(BIOMETRIA_REPIDX)
            .Append(" ORDER BY dedo")
        End With

        Dim dt As DataTable = banco.RetornaTabela(strSql.ToString)


        With dt

            .Columns.Add("template", GetType(String))
            .Columns.Add("dedo_nome", GetType(String))

            For i As Integer = 0 To .Rows.Count - 1

                ' Each stored template becomes text, either as Base64 or as the stored bytes read
                ' as ASCII.
                Dim template As String = Convert.ToBase64String(.Rows(i).Item("temp"))

                ' Templates whose Base64 form starts with this fixed eight-character prefix are
                ' kept as Base64; any others are taken to already hold ASCII text.
                If template.Substring(0, 8) = "SUNSUzIx" Then

                    .Rows(i).Item("template") = template

                Else

                    .Rows(i).Item("template") = System.Text.Encoding.ASCII.GetString(.Rows(i).Item("temp"))

                End If

                ' Finger number to letter, for example 1 gives "A" and 3 gives "C".
                .Rows(i).Item("dedo_nome") = Chr(CInt(.Rows(i).Item("dedo")) + 64)


            Next

        End With

        With dgvGRADE
            ' Clearing the columns first lets the DataSource rebuild them, so the named columns
            ' below exist on every reload.
            .Columns.Clear()
            .DataSource = dt
            .Columns("ID").Visible = False
            .Columns("template_codigo").Visible = False
            .Columns("dedo").Visible = False
            .Columns("template").Visible = False
            .Columns("temp").Visible = False

            .Columns("dedo_nome").HeaderText = "Dedo"
            .Columns("dedo_nome").Visible = True
            .Columns("dedo_nome").DisplayIndex = 0

            .Columns("template_qualidade").HeaderText = "Qualidade"
            .Columns("template_qualidade").Visible = True
            .Columns("template_qualidade").DisplayIndex = 1

        End With

        If dgvGRADE.Rows.Count > 0 Then
            dgvGRADE.Select()
        End If

    End Sub

    Private Sub ListarDigitais(ByVal imagem As Bitmap)

        Dim lb As New Label
        lb.AutoSize = True
        ' Each capture takes a 140-pixel band: the first label is at y 6 and its picture at y 22,
        ' the second at y 146 and y 162.
        lb.Location = New System.Drawing.Point(8, 6 + (140 * (m_listaDigitais.Rows.Count - 1)))
        lb.Text = "Biometria " & m_listaDigitais.Rows.Count
        pnlDIG_CAPS.Controls.Add(lb)

        Dim pb As New PictureBox
        pb.BorderStyle = BorderStyle.FixedSingle
        pb.Size = New System.Drawing.Size(87, 100)
        pb.SizeMode = PictureBoxSizeMode.Zoom
        pb.Location = New System.Drawing.Point(11, 22 + (140 * (m_listaDigitais.Rows.Count - 1)))
        pb.Image = imagem
        ' Name carries the 1-based capture number, matching the label text "Biometria n".
        pb.Name = "PictureBoxDig" & m_listaDigitais.Rows.Count
        pnlDIG_CAPS.Controls.Add(pb)

    End Sub

    Private Function RetornarNomeDedo() As Char

        ' Row count plus 64 as a character: 0 rows gives "@", 1 gives "A", 2 gives "B".
        Return Convert.ToChar(dgvGRADE.Rows.Count + 64)

    End Function

    Private Sub CarregarDadosDigital()

        Dim digitais As New FuncionariosDigitais
        Dim dados As New FuncionariosDigitais.DadosDigital

        If IsNothing(dgvGRADE.CurrentRow) Then
            Exit Sub
        End If

        With dgvGRADE.CurrentRow

            ' The grid letter is stored as m_dedo; the string-to-Char conversion keeps its first
            ' character.
            m_dedo = .Cells("dedo_nome").Value.ToString

            digitais.LocalizarDigital(.Cells("ID").Value, dados)

            m_listaDigitais.Clear()

            ' Setting the ID before IniciaCaptura makes it clear old captures and makes the later
            ' save an update.
            m_digitalID = .Cells("ID").Value

            IniciaCaptura()

        End With

    End Sub

    Private Sub AtualizaListaDigitaisPessoa()

        ' A selection is only required to proceed; the loop below sends every grid row, not just
        ' the selected ones.
        If dgvGRADE.SelectedRows.Count = 0 Then
            Exit Sub
        End If

        Dim retorno As New Comunicacao.RetornoComunicacao
        Dim resp As IAsyncResult

        Dim ListaDigitaisPessoa As New DataTable

        If IsNothing(m_Comunicacao) Then
            m_Comunicacao = New Comunicacao(_numeroEquipamento)
        End If

        lblINFO.Text = "Enviando biometrias"
        HabilitarBotoes(False)

        Application.DoEvents()

        ListaDigitaisPessoa.Columns.Add("documento", GetType(String))
        ListaDigitaisPessoa.Columns.Add("template", GetType(String))

        ' método assíncrono
        For Each Row As DataGridViewRow In dgvGRADE.Rows
            ' Each row pairs the employee document with the text form of the template built in
            ' AtualizarGrade.
            ListaDigitaisPessoa.Rows.Add(m_documento, Row.Cells("template").Value)
        Next

        ' The lambda writes retorno from a pool thread; it is read only after IsCompleted turns
        ' true, once the call has finished.
        Dim d As New DelegateComunicacao(Sub() retorno = m_Comunicacao.EnviarDigitais(ListaDigitaisPessoa))
        ' The callback calls EndInvoke so the asynchronous call is completed once it ends.
        resp = d.BeginInvoke(Sub(ar As IAsyncResult) d.EndInvoke(ar), Nothing)

        ' Uma vez chamada a função acima, o programa entra em Loop
        ' até que o tempo termine. Neste tempo o Application.Doevents é muito importante
        ' pois ele continua verificando se há algum outro processo em execução.

        While resp.IsCompleted = False

            ' Polls every 100 ms. DoEvents lets the Cancel button set m_cancelou and stop the device
            ' call, which is waited for until it has ended.
            Threading.Thread.Sleep(100)
            Application.DoEvents()

        End While

        ' After a cancel the device call's result is ignored and the grid is not reloaded.
        If m_cancelou = True Then
            m_cancelou = False
        Else

            If retorno.Erro Then
                MsgBox(retorno.MsgErro, MsgBoxStyle.Critical)
            Else

                AtualizarGrade()

            End If
        End If

        ' Restores the buttons, hides the "communicating" panel and clears m_cancelou whether the
        ' call succeeded, failed or was cancelled.
        HabilitarBotoes(True)

    End Sub

    Private Sub RecebeListaDigitaisPessoa()

        Dim retorno As New Comunicacao.RetornoComunicacao
        Dim listaDocumentos As New List(Of String)

        ' Only this employee's document is requested from the device.
        listaDocumentos.Add(m_documento)

        If IsNothing(m_Comunicacao) Then
            m_Comunicacao = New Comunicacao(_numeroEquipamento)
        End If

        lblINFO.Text = "Recebendo biometrias"
        HabilitarBotoes(False)

        Application.DoEvents()

        Dim d As New DelegateComunicacao(Sub() retorno = m_Comunicacao.ReceberDigitais(listaDocumentos))
        Dim resp As IAsyncResult = d.BeginInvoke(Sub(ar As IAsyncResult) d.EndInvoke(ar), Nothing)

        ' Uma vez chamada a função acima, o programa entra em Loop
        ' até que o tempo termine. Neste tempo o Application.Doevents é muito importante
        ' pois ele continua verificando se há algum outro processo em execução.
        While resp.IsCompleted = False
            ' Same 100 ms polling as the send, keeping the form responsive and the cancel button
            ' usable.
            Threading.Thread.Sleep(100)
            Application.DoEvents()
        End While

        If m_cancelou = True Then
            m_cancelou = False
        Else
            If retorno.Erro Then
                MsgBox(retorno.MsgErro, MsgBoxStyle.Critical)
            Else
                AtualizarGrade()
            End If
        End If

        HabilitarBotoes(True)

    End Sub

    Private Sub ApagaListaDigitaisPessoa()

        ' Nothing is deleted when the grid is empty; otherwise all of this employee's templates on
        ' the device are targeted by document.
        If dgvGRADE.Rows.Count = 0 Then
            Exit Sub
        End If

        Dim retorno As New Comunicacao.RetornoComunicacao
        Dim listaDocumentos As New List(Of String)
        Dim resp As IAsyncResult

        listaDocumentos.Add(m_documento)

        ' Parece redundante, mas se o equipamento for excluido esse objeto ficara nothing e dara um erro.
        If IsNothing(m_Comunicacao) Then
            m_Comunicacao = New Comunicacao(_numeroEquipamento)
        End If

        lblINFO.Text = "Apagando biometrias"
        HabilitarBotoes(False)

        Application.DoEvents()

        Dim d As New DelegateComunicacao(Sub() retorno = m_Comunicacao.ApagarDigitais(listaDocumentos))
        resp = d.BeginInvoke(Sub(ar As IAsyncResult) d.EndInvoke(ar), Nothing)

        ' Uma vez chamada a função acima, o programa entra em Loop
        ' até que o tempo termine. Neste tempo o Application.Doevents é muito importante
        ' pois ele continua verificando se há algum outro processo em execução.
        While resp.IsCompleted = False
            Threading.Thread.Sleep(100)
            Application.DoEvents()
        End While

        If m_cancelou = True Then
            m_cancelou = False
        Else
            If retorno.Erro Then
                MsgBox(retorno.MsgErro, MsgBoxStyle.Critical)
            Else
                ' After a successful delete the grid is reloaded from the database.
                AtualizarGrade()
            End If
        End If

        HabilitarBotoes(True)

    End Sub

    ''' <summary>
    ''' Locks the main and device buttons during a device call and unlocks them after; the cancel
    ''' button is only re-enabled on the locking side.
    ''' </summary>
    Private Sub HabilitarBotoes(ByVal habilitar As Boolean)

        btnINCLUIR.Enabled = habilitar
        btnALTERAR.Enabled = habilitar
        btnEXCLUIR.Enabled = habilitar
        btnCOM_ABRIR.Enabled = habilitar
        btnFECHAR.Enabled = habilitar

        If habilitar = True Then

            m_cancelou = False
            pnlCOMUNICANDO.Visible = False

        Else

            ' Re-enabled here because the cancel handler disables it after one use.
            btnCANCELAR_COMU.Enabled = True
            pnlCOMUNICANDO.Visible = True

        End If

        btnCOM_OK.Enabled = habilitar
        btnCOM_FECHAR.Enabled = habilitar

    End Sub

#End Region

End Class
