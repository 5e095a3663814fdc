''' <summary>
''' The employees' fingerprints kept in the system's database (funcionarios_digitais), for the
''' REP iDX biometric type.
''' </summary>
Public Class FuncionariosDigitais

#Region "Tipos"

    ''' <summary>
    ''' One fingerprint as it moves between the database and callers: FuncionarioID, Dedo, Template,
    ''' TemplateCodigo and Qualidade map to the funcionario_id, dedo, template, template_codigo and
    ''' template_qualidade columns. Master is neither written nor read by the methods here.
    ''' </summary>
    Public Class DadosDigital
        Public Master As Boolean
        Public Dedo As Integer
        Public FuncionarioID As Integer
        Public Template As Byte()
        Public TemplateCodigo As String
        Public Qualidade As Integer
    End Class

    ''' <summary>
    ''' Outcome of IncluirDigital and AlterarDigital. Only AlterarDigital gives
    ''' RegistroNaoEncontrado; the other failures come from ConsistirTemplateCodigo.
    ''' </summary>
    Public Enum ResultadoGravacaoDigital
        Sucesso
        DigitalJaExiste
        RegistroNaoEncontrado
        TemplateCodigoCaracsInvalidos
    End Enum

#End Region

    ''' <summary>
    ''' Listing, the highest-finger query, inserts, deletes and the code uniqueness check all filter
    ''' or tag rows by this tipo_biometria. The lookups by id in AlterarDigital and LocalizarDigital
    ''' do not.
    ''' </summary>
    Private Const BIOMETRIA_REPIDX As Integer = 15

    ''' <summary>
    ''' ListarDigitais and SalvarDigital both reset this flag to False when they start. So only a
    ''' Cancelar made while their loop runs stops it, and it takes effect before the next row.
    ''' </summary>
    Private m_cancelar As Boolean
    Private m_bancoDados As New BancoDeDados

    Public Sub Cancelar()
        m_cancelar = True
    End Sub

    ''' <summary>
    ''' The funcionarios column that holds the document: the CPF under the 671 ordinance, else the PIS.
    ''' </summary>
    Public Function RetornarTipoDocumentoSelect() As String
        Return If(UsaPortaria671, "cpf", "pis")
    End Function

    ''' <summary>
    ''' Only the document's digits reach the condition. The CPF is kept with its mask, so
    ''' "12345678901" finds cpf = '123.456.789-01'.
    ''' </summary>
    Public Function RetornarCondicaoPorTipoDocumento(ByVal documento As String) As String
        documento = Somente_Numeros(documento)
        If UsaPortaria671 Then documento = PreencherMascaraCpf(documento)
        Return String.Format("{0} = '{1}'", RetornarTipoDocumentoSelect(), documento)
    End Function

    Public Function VerificarDocumento(ByVal documento As String) As Boolean
        ' RetornarIdFuncionario returns 0 for "not found", so any matching employee gives True,
        ' even when several share the document.
        Return RetornarIdFuncionario(documento) <> 0
    End Function

    ''' <summary>
    ''' Returns 0 when no employee has the document.
    ''' </summary>
    Public Function RetornarIdFuncionario(ByVal documento As String) As Integer
        ' Only the first row's id is used. With no ORDER BY, which employee wins when two share a
        ' document is not fixed.
        Dim dt As DataTable = m_bancoDados.RetornaTabela("SELECT id FROM funcionarios WHERE " & RetornarCondicaoPorTipoDocumento(documento))
        If dt.Rows.Count = 0 Then Return 0
        Return CInt(dt.Rows(0)("id"))
    End Function

    ''' <summary>
    ''' The stored fingerprints of the employees of this equipment's companies. Column 1 is the
    ''' employee's id, and "template" holds the text that is sent to the terminal.
    ''' </summary>
    Public Function ListarDigitais() As DataTable
        ' The document column is aliased "documento" whether it is cpf or pis.
        ' RetornarEmpresasRelacionadas must yield a parenthesised list such as "(1, 2)" for the IN
        ' clause. @p0 binds BIOMETRIA_REPIDX.
        Dim dt As DataTable = m_bancoDados.RetornaConexao().RetornaTabela(String.Format(
            "SELECT d.template AS temp, f.id AS funcionario_id, d.template_codigo, f.n_identificador, d.dedo, f.{0} AS documento, f.nome " &
            "FROM funcionarios_digitais d INNER JOIN funcionarios f ON f.id = d.funcionario_id " &
            "WHERE d.tipo_biometria = @p0 AND f.empresa_id IN {1} ORDER BY f.nome, d.dedo",
            RetornarTipoDocumentoSelect(), RetornarEmpresasRelacionadas()), 0, BIOMETRIA_REPIDX)

        ' The text column is inserted at ordinal 0 and "temp" is removed at the end. This leaves
        ' funcionario_id at index 1, as the summary promises.
        dt.Columns.Add("template", GetType(String)).SetOrdinal(0)
        dt.Columns.Add("dedoLetra", GetType(String))

        m_cancelar = False
        For Each linha As DataRow In dt.Rows
            If m_cancelar Then Exit For

            Dim template As String = Convert.ToBase64String(linha("temp"))
            ' Two storage forms are handled. Bytes whose Base64 begins with that prefix are sent
            ' as Base64; any other bytes are read as ASCII text that already holds the template.
            linha("template") = If(template.StartsWith("SUNSUzIx"), template, System.Text.Encoding.ASCII.GetString(linha("temp")))
            ' Finger number to letter by character code: dedo 1 gives Chr(65) "A", and dedo 3
            ' gives "C".
            linha("dedoLetra") = Chr(CInt(linha("dedo")) + 64)
        Next
        ' After a cancel, rows the loop never reached stay in the table with DBNull in template
        ' and dedoLetra.
        dt.Columns.Remove("temp")

        Return dt
    End Function

    ''' <summary>
    ''' The highest finger number stored for the employee, 0 when none.
    ''' </summary>
    Public Function RetornarUltimaDigital(ByVal funcionarioId As Integer) As Integer
        ' MAX over no rows still returns one row holding NULL, hence the DBNull test instead of a
        ' row count. For fingers 1, 2 and 4 the result is 4, not the count.
        Dim dt As DataTable = m_bancoDados.RetornaConexao().RetornaTabela("SELECT MAX(dedo) FROM funcionarios_digitais WHERE funcionario_id = @p0 AND tipo_biometria = @p1", 0, funcionarioId, BIOMETRIA_REPIDX)
        If IsDBNull(dt.Rows(0)(0)) Then Return 0
        Return CInt(dt.Rows(0)(0))
    End Function

    Public Function IncluirDigital(ByVal dados As DadosDigital) As ResultadoGravacaoDigital
        ' Passing id 0 makes the uniqueness check compare against every row of this type.
        Dim resultado As ResultadoGravacaoDigital = ConsistirTemplateCodigo(dados.TemplateCodigo, 0)
        If resultado <> ResultadoGravacaoDigital.Sucesso Then Return resultado

        ' Only the code is checked. The employee's existence and an already stored finger number
        ' are not.
        m_bancoDados.RetornaConexao().Executa("INSERT INTO funcionarios_digitais (funcionario_id, template_codigo, dedo, template, template_qualidade, tipo_biometria) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)",
                                              dados.FuncionarioID, dados.TemplateCodigo, dados.Dedo, dados.Template, dados.Qualidade, BIOMETRIA_REPIDX)
        Return ResultadoGravacaoDigital.Sucesso
    End Function

    Public Function AlterarDigital(ByVal id As Integer, ByVal dados As DadosDigital) As ResultadoGravacaoDigital
        ' The existence check runs first, so a missing id reports RegistroNaoEncontrado even when
        ' the code is also invalid.
        If m_bancoDados.RetornaConexao().RetornaTabela("SELECT id FROM funcionarios_digitais WHERE id = @p0", 0, id).Rows.Count = 0 Then
            Return ResultadoGravacaoDigital.RegistroNaoEncontrado
        End If

        ' Passing the record's own id excludes it, so saving with an unchanged code is not counted
        ' as a duplicate.
        Dim resultado As ResultadoGravacaoDigital = ConsistirTemplateCodigo(dados.TemplateCodigo, id)
        If resultado <> ResultadoGravacaoDigital.Sucesso Then Return resultado

        Dim acesso = m_bancoDados.RetornaConexao()
        ' Order matters: start the update, add the fields, add the WHERE, then run it.
        ' tipo_biometria is not among the fields, so it keeps its stored value.
        acesso.Inicia_Update("funcionarios_digitais")
        acesso.Insere_Campo("funcionario_id", dados.FuncionarioID, Secullum.DBA.TiposCampos.Automatico)
        acesso.Insere_Campo("template_codigo", dados.TemplateCodigo, Secullum.DBA.TiposCampos.Automatico)
        acesso.Insere_Campo("dedo", dados.Dedo, Secullum.DBA.TiposCampos.Automatico)
        acesso.Insere_Campo("template", dados.Template, Secullum.DBA.TiposCampos.Automatico)
        acesso.Insere_Campo("template_qualidade", dados.Qualidade, Secullum.DBA.TiposCampos.Automatico)
        acesso.Insere_Where("id", id, Secullum.DBA.TiposCampos.Automatico, "=")
        acesso.Atualiza()

        Return ResultadoGravacaoDigital.Sucesso
    End Function

    ''' <summary>
    ''' When no row matches, dados is left exactly as the caller passed it, possibly Nothing, so the
    ''' caller must check it. A NULL quality becomes 0.
    ''' </summary>
    Public Sub LocalizarDigital(ByVal id As Integer, ByRef dados As DadosDigital)
        Dim dt As DataTable = m_bancoDados.RetornaConexao().RetornaTabela("SELECT funcionario_id, template_codigo, dedo, template, template_qualidade FROM funcionarios_digitais WHERE id = @p0", 0, id)
        If dt.Rows.Count = 0 Then Exit Sub

        dados = New DadosDigital
        dados.FuncionarioID = CInt(dt.Rows(0)("funcionario_id"))
        dados.TemplateCodigo = dt.Rows(0)("template_codigo").ToString()
        dados.Dedo = CInt(dt.Rows(0)("dedo"))
        dados.Template = dt.Rows(0)("template")
        dados.Qualidade = If(IsDBNull(dt.Rows(0)("template_qualidade")), 0, CInt(dt.Rows(0)("template_qualidade")))
    End Sub

    ''' <summary>
    ''' ConsistirTemplateCodigo keeps codes unique per type, so normally this deletes one row.
    ''' </summary>
    Public Sub ExcluirDigital(ByVal templateCodigo As String)
        m_bancoDados.RetornaConexao().Executa("DELETE FROM funcionarios_digitais WHERE template_codigo = @p0 AND tipo_biometria = @p1", templateCodigo, BIOMETRIA_REPIDX)
    End Sub

    Public Sub ExcluirTodasDigitais(ByVal funcionarioId As Integer)
        m_bancoDados.RetornaConexao().Executa("DELETE FROM funcionarios_digitais WHERE funcionario_id = @p0 AND tipo_biometria = @p1", funcionarioId, BIOMETRIA_REPIDX)
    End Sub

    ''' <summary>
    ''' Stores the fingerprints received from the terminal (documento, template, dedo). Each
    ''' employee's earlier fingerprints are replaced; documents the system doesn't know are skipped.
    ''' </summary>
    Public Sub SalvarDigital(ByVal digitais As DataTable)
        ' The employee is looked up, and their prints wiped, only when the document differs from
        ' the previous row. Rows must therefore arrive grouped by document: if a document
        ' reappears later, that second run deletes what the first one stored.
        Dim documentoAnterior As String = Nothing
        Dim funcionario As DataTable = Nothing

        m_cancelar = False
        For Each linha As DataRow In digitais.Rows
            If m_cancelar Then Exit For

            Dim documento As String = linha("documento").ToString()
            If documento <> documentoAnterior Then
                documentoAnterior = documento
                funcionario = m_bancoDados.RetornaTabela(String.Format("SELECT id, {0} AS documento FROM funcionarios WHERE {1}",
                                                                      RetornarTipoDocumentoSelect(), RetornarCondicaoPorTipoDocumento(documento)))
                ' Deleting before inserting means that a cancel partway through an employee's rows
                ' leaves that employee with only the prints stored so far.
                If funcionario.Rows.Count > 0 Then ExcluirTodasDigitais(CInt(funcionario.Rows(0)("id")))
            End If
            If funcionario.Rows.Count = 0 Then Continue For

            Dim dados As New DadosDigital
            dados.FuncionarioID = CInt(funcionario.Rows(0)("id"))
            dados.Dedo = CInt(linha("dedo"))
            dados.Template = linha("template")
            ' The code is built from the stored document's digits. CPF "123.456.789-01" with dedo
            ' 2 gives "12345678901 - 2", which passes the character check.
            dados.TemplateCodigo = Somente_Numeros(funcionario.Rows(0)("documento")) & " - " & dados.Dedo
            ' The result is not checked. A second row with the same document and finger yields
            ' DigitalJaExiste and is silently not stored.
            IncluirDigital(dados)
        Next
    End Sub

    ''' <summary>
    ''' A template code holds letters, digits, spaces and "-", and belongs to one fingerprint only.
    ''' </summary>
    Private Function ConsistirTemplateCodigo(ByVal templateCodigo As String, ByVal id As Integer) As ResultadoGravacaoDigital
        ' Null or empty codes fail. Char.IsLetterOrDigit also accepts accented letters such as
        ' "ç". "123 - 2" passes, while "123_2" fails.
        If String.IsNullOrEmpty(templateCodigo) OrElse Not templateCodigo.All(Function(c) Char.IsLetterOrDigit(c) OrElse c = " "c OrElse c = "-"c) Then
            Return ResultadoGravacaoDigital.TemplateCodigoCaracsInvalidos
        End If

        ' "id <> @p2" keeps the record being altered from matching itself. The same code under
        ' another biometric type does not conflict.
        If m_bancoDados.RetornaConexao().RetornaTabela("SELECT id FROM funcionarios_digitais WHERE template_codigo = @p0 AND tipo_biometria = @p1 AND id <> @p2", 0,
                                                      templateCodigo, BIOMETRIA_REPIDX, id).Rows.Count > 0 Then
            Return ResultadoGravacaoDigital.DigitalJaExiste
        End If

        Return ResultadoGravacaoDigital.Sucesso
    End Function

End Class
