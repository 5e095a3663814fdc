' Shared helpers kept in a module, so their public fields act as global state. _appPath and
' _numeroEquipamento together name the per-equipment files read here and drive the equipment
' lookups in the database, while _silence and EhModeloRepiDClass decide how Mensagem reaches the
' user. The text helpers strip accents, keep only digits and drop leading zeros, and the PIS, CPF
' and identifier checks are built on them, so their edge cases carry over. Errors and log lines
' are appended to text files beside the executable, with retries while the file is busy.
Imports System.IO
Imports System.Text
Imports System.Threading
Imports RepCid
Imports CIDBio

Module modPRINCIPAL

    ''' <summary>
    ''' Zero-padded to six digits in the file names built here, and compared unpadded against
    ''' equipamentos.codigo in RetornarIdEquipamento.
    ''' </summary>
    Public _numeroEquipamento As Integer
    Public _tipoSistema As String
    ''' <summary>
    ''' Concatenated with no separator added, so it must already end with a path separator.
    ''' </summary>
    Public _appPath As String
    Public _listaEquipamentosBobina As New List(Of Integer)

    Public _agendaDataHora As Boolean
    Public _agendaLista As Boolean
    Public _agendaHorarios As Boolean
    Public _agendaSirene As Boolean
    Public _agendaColeta As Boolean

    ''' <summary>
    ''' When True, Mensagem writes to log.txt instead of showing a dialog.
    ''' </summary>
    Public _silence As Boolean

    Public FuncionarioIDBio As Integer

    ''' <summary>
    ''' Indica se o equipamento eh o iDClass
    ''' </summary>
    Public EhModeloRepiDClass As Boolean

    ''' <summary>
    ''' Indica, assim que o Rep eh iniciado, logo depois do select do tipo de coleta que o modelo do Rep utiliza a portaria 671
    ''' </summary>
    Public UsaPortaria671 As Boolean

    ''' <summary>
    ''' Equipment 42 gives _appPath &amp; "000042.cfg".
    ''' </summary>
    Public Function RetornaCaminhoArquivoConfigs() As String
        Return _appPath & _numeroEquipamento.ToString("000000") & ".cfg"
    End Function

    Public Sub GravaErro(ByVal e As Exception)
        Dim msg As New StringBuilder

        msg.AppendLine(StrDup(30, Chr(45)))
        msg.AppendLine(Now.ToString())
        msg.AppendLine(e.Message)
        If (IsNothing(e.InnerException)) Then
            msg.AppendLine("")
        Else
            msg.AppendLine(e.InnerException.ToString())
        End If
        msg.AppendLine(e.Source)
        msg.AppendLine(e.StackTrace)

        ' Makes up to 10 attempts, 500 ms apart, so a locked log file delays the caller by up to
        ' about five seconds; after the tenth failure the message is dropped without raising.
        For i = 1 To 10

            Try
                Dim arquivo As New StreamWriter(Application.StartupPath & "\Log-Erros.txt", True)
                ' WriteLine(Object) writes the builder's ToString, so the whole block goes out in
                ' one call.
                arquivo.WriteLine(msg)
                arquivo.Close()
                arquivo.Dispose()

                Exit For
            Catch ex As Exception
                Thread.Sleep(500)
            End Try

        Next

    End Sub

    ''' <summary>
    ''' Same retry scheme as GravaErro but in its own file, with one timestamped line per call; the
    ''' Using block closes the writer even when a write fails.
    ''' </summary>
    Public Sub GravaLog(ByVal log As String)
        For i = 1 To 10

            Try

                Using arquivo As New StreamWriter(Application.StartupPath & "\Log-RepIDX.txt", True, Encoding.Default)
                    arquivo.WriteLine("{0} - {1}", Now.ToString("dd/MM/yyyy HH:mm:ss"), log)
                    arquivo.Close()
                End Using

                Exit For
            Catch ex As Exception
                Thread.Sleep(500)
            End Try

        Next

    End Sub

    Public Function Tira_Acentos(ByVal Palavra As String) As String
        Dim CAC As Char()
        Dim SAC As Char()
        Dim x As Integer
        CAC = New Char(35) {}
        SAC = New Char(35) {}
        CAC(0) = "à"c
        CAC(1) = "À"c
        CAC(2) = "º"c
        CAC(3) = "Ã"c
        CAC(4) = "Â"c
        CAC(5) = "Á"c
        CAC(6) = "Ä"c
        CAC(7) = "Ç"c
        CAC(8) = "É"c
        CAC(9) = "Í"c
        CAC(10) = "Ñ"c
        CAC(11) = "Ì"c
        CAC(12) = "Ó"c
        CAC(13) = "Ô"c
        CAC(14) = "Õ"c
        CAC(15) = "Ö"c
        CAC(16) = "Ú"c
        CAC(17) = "Ü"c
        CAC(18) = "á"c
        CAC(19) = "â"c
        CAC(20) = "ñ"c
        CAC(21) = "ä"c
        CAC(22) = "ç"c
        CAC(23) = "é"c
        CAC(24) = "ê"c
        CAC(25) = "ë"c
        CAC(26) = "í"c
        CAC(27) = "ó"c
        CAC(28) = "ô"c
        CAC(29) = "õ"c
        CAC(30) = "ö"c
        CAC(31) = "ú"c
        CAC(32) = "ã"c
        SAC(0) = "a"c
        SAC(1) = "A"c
        SAC(2) = "o"c
        SAC(3) = "A"c
        SAC(4) = "A"c
        SAC(5) = "A"c
        SAC(6) = "A"c
        SAC(7) = "C"c
        SAC(8) = "E"c
        SAC(9) = "I"c
        SAC(10) = "N"c
        SAC(11) = "I"c
        SAC(12) = "O"c
        SAC(13) = "O"c
        SAC(14) = "O"c
        SAC(15) = "O"c
        SAC(16) = "U"c
        SAC(17) = "U"c
        SAC(18) = "a"c
        SAC(19) = "a"c
        SAC(20) = "n"c
        SAC(21) = "a"c
        SAC(22) = "c"c
        SAC(23) = "e"c
        SAC(24) = "e"c
        SAC(25) = "e"c
        SAC(26) = "i"c
        SAC(27) = "o"c
        SAC(28) = "o"c
        SAC(29) = "o"c
        SAC(30) = "o"c
        SAC(31) = "u"c
        SAC(32) = "a"c

        ' Each accented character is replaced across the whole string in one Replace, so the order
        ' of the table does not matter; for example "Ação" becomes "Acao".
        For x = 0 To CAC.Length - 1
            If (Palavra.IndexOf(CAC(x)) <> -1) Then
                Palavra = Palavra.Replace(CAC(x), SAC(x))
            End If
        Next x
        Return Palavra
    End Function

    ''' <summary>
    ''' Keeps the characters that Char.IsNumber accepts, so "123.456-7" gives "1234567"; input
    ''' without digits gives "0", never an empty string, and a Nothing argument fails on ToString.
    ''' </summary>
    Public Function Somente_Numeros(ByVal campo As Object) As String
        Dim sText As String
        Dim sRetorno As New StringBuilder
        Dim x As Integer

        sText = campo.ToString
        For x = 0 To sText.Length - 1
            If Char.IsNumber(sText(x)) Then sRetorno.Append(sText(x))
        Next

        If sRetorno.Length = 0 Then
            sRetorno.Append("0")
        End If
        Return sRetorno.ToString
    End Function

    ''' <summary>
    ''' Trims spaces, then returns everything from the first non-'0' character: "  00120" gives
    ''' "120", while "000", "" and Nothing all give "".
    ''' </summary>
    Public Function TiraZerosEsquerda(texto As String) As String
        Dim retorno As String = ""

        If Not IsNothing(texto) Then
            'Remove os espaços
            texto = texto.Trim()

            For i As Integer = 0 To texto.Length - 1
                If texto(i).Equals("0"c) Then
                    Continue For
                End If

                retorno = texto.Substring(i)
                Exit For
            Next
        End If

        Return retorno
    End Function

    'Valida o PIS
    Function ValidaPIS(NPis As String) As Boolean

        Dim DIG, Soma, Resto As Integer

        ' Any input with no digits or only zeros ends up as "" here, which later leads to False.
        NPis = TiraZerosEsquerda(Somente_Numeros(NPis))

        'Coloca 0 antes do PIS caso seja menor que 12 digitos
        If NPis.Length >= 12 Then
            If NPis.Length = 12 Then
                'DIGITO VERIFICADOR
                DIG = NPis.Substring(NPis.Length - 1, 1)
            Else
                Return False
            End If
        Else
            ' An 11-digit PIS becomes 12 characters with a leading '0'. The weights below then
            ' cover characters 0 to 10, and character 11 is the check digit.
            NPis = NPis.PadLeft(12, "0"c)
            If Not TiraZerosEsquerda(NPis) = "" Then
                'DIGITO VERIFICADOR
                DIG = NPis.Substring(NPis.Length - 1, 1)
            Else
                Return False
            End If
        End If

        'FAZ MULTIPLICAÇÃO
        Soma = (CInt(NPis.Substring(0, 1)) * 4) + (CInt(NPis.Substring(1, 1)) * 3) + (CInt(NPis.Substring(2, 1)) * 2) + (CInt(NPis.Substring(3, 1)) * 9) + (CInt(NPis.Substring(4, 1)) * 8) + (CInt(NPis.Substring(5, 1)) * 7) + (CInt(NPis.Substring(6, 1)) * 6) + (CInt(NPis.Substring(7, 1)) * 5) + (CInt(NPis.Substring(8, 1)) * 4) + (CInt(NPis.Substring(9, 1)) * 3) + (CInt(NPis.Substring(10, 1)) * 2)

        'PRIMEIRO CALCULO
        Resto = 11 - (Soma Mod 11)

        'ANALISA RESULTADO
        If Resto >= 10 Then
            Resto = 0
        End If

        'VERIFICA SE FINALMENTE E O DIG
        If Resto = DIG Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True only when the digits do not fit in a Long, for example more than 19 digits. A
    ''' Nothing argument throws inside Somente_Numeros and is caught, giving False.
    ''' </summary>
    Public Function ConsistirPisNumeroGrande(pis As String) As Boolean
        Dim resultado As Boolean
        Try
            Dim valor As Long

            resultado = Not Long.TryParse(Somente_Numeros(pis), valor)

        Catch ex As Exception
            resultado = False
        End Try

        Return resultado
    End Function

    Function ValidarCPF(ByVal cpf As String) As Boolean
        Try
            Dim i, REF, dig1 As Integer
            Dim d As Integer

            cpf = Somente_Numeros(cpf)

            If cpf.Length <> 11 Then Return False

            ' Pass 0 weights digits 0-8 with 10 down to 2 and checks digit 9; pass 1 weights
            ' digits 0-9 with 11 down to 2 and checks digit 10.
            For i = 0 To 1
                REF = 0
                For d = 0 To (8 + i)
                    REF += (Val(cpf.Substring(d, 1)) * (10 + i - d))
                Next d
                ' This is 11 minus REF Mod 11; REF 295 leaves 9, so the expected digit is 2, while
                ' remainders 0 and 1 give 11 and 10, which become 0.
                dig1 = 11 - (REF - Int(REF / 11) * 11)
                If (dig1 = 10 OrElse dig1 = 11) Then dig1 = 0

                If dig1 <> Val(cpf.Substring((9 + i), 1)) Then Return False
            Next i
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Left-pads to 11 digits before slicing, so "1234567890" becomes "012.345.678-90"; the input
    ''' is assumed to hold only digits, and more than 11 characters drops the extra ones at the end.
    ''' </summary>
    Public Function PreencherMascaraCpf(ByVal cpf As String) As String
        If String.IsNullOrEmpty(cpf) Then Return ""

        cpf = cpf.PadLeft(11, "0"c)

        Return String.Format("{0}.{1}.{2}-{3}", cpf.Substring(0, 3), cpf.Substring(3, 3), cpf.Substring(6, 3),
                             cpf.Substring(9, 2))
    End Function

    'Valida o Número de Identificação
    Function ValidaNIdentificador(ByVal NIdentificador As String) As Boolean

        ' Leading zeros are removed before the commas, so "007" becomes "7" and passes. "0", ""
        ' and "-3" all return False.
        NIdentificador = TiraZerosEsquerda(NIdentificador).Replace(",", "")

        Dim num As Integer = 0

        If Not Integer.TryParse(NIdentificador, num) Then
            Return False
        Else
            If IsNumeric(NIdentificador) AndAlso NIdentificador > 0 OrElse NIdentificador.Equals(String.Empty) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Reads the first line of _appPath &amp; "UltimoNSR000042.cfg" for equipment 42. If the file
    ''' is missing, empty or starts with a blank line, the result is "0".
    ''' </summary>
    Public Function RetornaUltimoNSR() As String
        Dim nSR As String = _appPath & "UltimoNSR"

        nSR &= _numeroEquipamento.ToString("000000")
        nSR &= ".cfg"

        Dim retorno As String = "0"

        If File.Exists(nSR) Then
            Using arquivo As New StreamReader(nSR, System.Text.Encoding.Default)
                If Not arquivo.EndOfStream Then
                    retorno = arquivo.ReadLine
                End If
            End Using
        End If

        If retorno = "" Then
            retorno = "0"
        End If

        Return retorno
    End Function

    ''' <summary>
    ''' Integer division centers the control on the parent. The border subtraction applies only when
    ''' the parent's immediate base type is Form, so a form derived from another custom form is not
    ''' adjusted.
    ''' </summary>
    Public Sub CentralizaObjeto(ByVal controle As Control, ByVal pai As Control)
        Dim alturaPai As Integer = pai.Height

        'se for form subtrai os pixels das bordas superiores
        If pai.GetType.BaseType Is GetType(System.Windows.Forms.Form) Then
            alturaPai -= 34
        End If

        Try
            With controle
                .Location = New System.Drawing.Point((pai.Width \ 2) - (.Width \ 2),
                                                     (alturaPai \ 2) - (.Height \ 2))
            End With
        Catch ex As Exception
            'ignora
        End Try

    End Sub

    ''' <summary>
    ''' In silent mode it returns Ok whatever the style, so callers asking Yes/No get neither Yes
    ''' nor No. The dialog title depends on EhModeloRepiDClass.
    ''' </summary>
    Public Function Mensagem(ByVal msg As String, ByVal estilo As MsgBoxStyle) As MsgBoxResult
        If _silence Then
            'grava mensagem no arquivo log.txt  
            Using logFile As New StreamWriter(_appPath & "log.txt", True, Encoding.Default)
                logFile.WriteLine(Now.ToString("dd/MM/yyyy HH:mm:ss") & " - " & msg)
            End Using

            Return MsgBoxResult.Ok
        Else
            Return MsgBox(msg, estilo, If(EhModeloRepiDClass, "Rep iDClass", "Rep iDX"))
        End If
    End Function

    ''' <summary>
    ''' 125 gives "02:05" and 1500 gives "25:00"; hours are not wrapped at 24.
    ''' </summary>
    Public Function HoraMinutos(ByVal Minutos As Integer) As String
        Dim x As New StringBuilder
        Dim m As Integer
        m = Minutos \ 60
        x.Append(m.ToString("00"))
        x.Append(":")
        m = Minutos - (m * 60)
        x.Append(m.ToString("00"))
        Return x.ToString
    End Function

    ''' <summary>
    ''' The table needs at least two columns: the first receives the name and the second the value.
    ''' </summary>
    Public Sub AdicionarLinhaDataTable(ByRef dataTable As DataTable, Coluna As String, valor As String)
        Dim linha As DataRow = dataTable.NewRow
        linha(0) = Coluna
        linha(1) = valor

        dataTable.Rows.Add(linha)
    End Sub

    Public Function TestarControleRecursos(ByVal dataBaseMinima As String, ByVal conexao As BancoDeDados) As Boolean
        'pode conter um DBA codificado com a data base definida
        'para versões antigas do banco, que não continham o campo data_base_controle_recursos
        Dim dataBaseControle As String = ""
        Dim regMensalidade As String = ""

        'verifica se consta na config a configuração da base de dados para controle de recurso para ano inteiro
        Dim dtRegMendal = conexao.RetornaTabela("select valor from configs where ucase(nome) = 'regmensalidade'")
        If dtRegMendal.Rows.Count <> 0 Then
            regMensalidade = dtRegMendal.Rows(0).Item(0).ToString()
        End If

        ' The comparison ignores case; "true" or "ano" skips the date check completely.
        If regMensalidade.ToLower.Equals("true") OrElse regMensalidade.ToLower.Equals("ano") Then
            Return True
        Else
            'caso não tenha mensal a data base de validação apenas ano será considerada
            Dim dt = conexao.RetornaTabela("SELECT data_base_controle_recursos FROM registro_sistema_config")

            If dt.Rows.Count <> 0 Then
                dataBaseControle = dt.Rows(0).Item(0).ToString()
            End If

            ' Returns True when no control base is stored, or when the table has no row.
            If String.IsNullOrEmpty(dataBaseControle) Then
                Return True
            Else
                ' Removes the slashes and converts the rest to Integer, so both values must share
                ' the same layout: "1/23" becomes 123, and against a minimum "4/5" (45) the result
                ' is True. Text that is not numeric throws when converted.
                Dim valorBaseControle As Integer = dataBaseControle.Replace("/", "")
                Dim valorDataMinima As Integer = dataBaseMinima.Replace("/", "")

                Return valorBaseControle >= valorDataMinima
            End If
        End If
    End Function

    Public Function RetornarIdEquipamento() As Integer
        ' Matches on the unpadded equipment number and returns the first row's id, or 0 when there
        ' is no match.
        Dim tb As DataTable = New BancoDeDados().RetornaTabela("SELECT id
                                                         FROM equipamentos 
                                                        WHERE codigo = '" & _numeroEquipamento & "'")

        If tb.Rows.Count > 0 Then
            Return Integer.Parse(tb(0)("id").ToString())
        Else
            Return 0
        End If
    End Function

    Public Function RetornarEmpresasRelacionadas() As String
        Dim bd As New BancoDeDados
        Dim empresas As String = ""

        Dim idEquipamento As Integer = RetornarIdEquipamento()

        Dim dt As DataTable = bd.RetornaTabela("SELECT empresa_id 
                                              FROM equipamentos
                                             WHERE id = " & idEquipamento)
        ' Builds a list such as "(3, 7, 9)": first the equipment's own empresa_id, then one entry
        ' per equips_empresas row, so a company found in both tables appears twice.
        empresas &= "("
        ' Requires the equipment row to exist; with id 0 or no match, indexing the first row
        ' throws.
        empresas &= dt(0)("empresa_id").ToString()

        dt = bd.RetornaTabela("SELECT empresa_id
                                          FROM equips_empresas
                                         WHERE equipamento_id = " & idEquipamento)

        For i As Int32 = 0 To dt.Rows.Count - 1
            empresas &= ", " & dt.Rows(i)("empresa_id").ToString()
        Next

        empresas &= ")"

        Return empresas
    End Function

End Module
