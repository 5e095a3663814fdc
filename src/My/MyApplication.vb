' Chooses the application's main form from the command-line arguments at startup and fills shared
' fields that the chosen form relies on. A first argument starting with "bob" carries a
' comma-separated list of equipment numbers after "=". Any other first argument is an equipment
' number, the second is the system type, and any later arguments are switches. Any exception while
' parsing shows a message, logs the error and ends the application.
Namespace My

    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            Dim formulario As Form = Nothing

            Try
                _appPath = My.Application.Info.DirectoryPath
                ' The trailing backslash lets file names be appended straight onto _appPath.
                If Not _appPath.EndsWith("\") Then
                    _appPath &= "\"
                End If

                ' With no arguments at all, this indexing throws and control goes to the Catch
                ' block.
                If My.Application.CommandLineArgs(0).ToLower().StartsWith("bob") Then
                    _tipoSistema = My.Application.CommandLineArgs(0)
                    ' For example, "bob=3,7" adds 3 and 7 to the list; a non-numeric entry makes
                    ' CInt throw.
                    For Each equipamento As String In _tipoSistema.Substring(_tipoSistema.IndexOf("="c) + 1).Split(","c)
                        _listaEquipamentosBobina.Add(CInt(equipamento))
                    Next
                    _tipoSistema = "bob"
                Else
                    ' If parsing fails, TryParse sets _numeroEquipamento to 0 instead of throwing.
                    Integer.TryParse(My.Application.CommandLineArgs(0), _numeroEquipamento)
                    _tipoSistema = My.Application.CommandLineArgs(1)

                    If My.Application.CommandLineArgs.Count > 2 Then
                        For i As Integer = 2 To My.Application.CommandLineArgs.Count - 1
                            Select Case My.Application.CommandLineArgs(i).ToLower()
                                Case "/datahora"
                                    _agendaDataHora = True
                                Case "/lista"
                                    _agendaLista = True
                                Case "/horarios"
                                    _agendaHorarios = True
                                Case "/sirene"
                                    _agendaSirene = True
                                Case "/coleta"
                                    _agendaColeta = True
                            End Select
                        Next
                    End If

                    ' Any one scheduling switch is enough to turn on silent mode.
                    If _agendaDataHora Or _agendaLista Or _agendaHorarios Or _agendaSirene Or _agendaColeta Then
                        _silence = True
                    End If
                End If

                ' ToUpper makes the match case-insensitive, so "bob" selects the BOB case.
                Select Case _tipoSistema.ToUpper()
                    Case "CONFIG"
                        formulario = My.Forms.frmCONFIG
                    Case "ENV"
                        formulario = My.Forms.frmENVIAR
                    Case "REC"
                        formulario = My.Forms.frmRECEBER
                    Case "MANDIG"
                        formulario = My.Forms.frmMANUTENCAO_BIOMETRIA
                    Case "BOB"
                        formulario = My.Forms.frmBOBINA
                    Case "CADDIG"
                        formulario = My.Forms.frmFUNCIONARIO_DIGITAIS
                        ' CADDIG needs a third, numeric argument; otherwise this line throws.
                        FuncionarioIDBio = CInt(My.Application.CommandLineArgs(2))
                End Select

                EhModeloRepiDClass = My.Application.CommandLineArgs.Any(Function(x) x.Contains("/iDClass"))
                ' Contains is case-sensitive, and "/iDClass671" also contains "/iDClass", so it
                ' sets both flags.
                UsaPortaria671 = My.Application.CommandLineArgs.Any(Function(x) x.Contains("/iDClass671"))
            Catch ex As Exception
                Mensagem("Parâmetros incorretos", MsgBoxStyle.Critical)
                GravaErro(ex)
                End
            End Try

            ' An unrecognised system type leaves formulario as Nothing, which ends the
            ' application.
            If formulario Is Nothing Then
                End
            Else
                My.Application.MainForm = formulario
            End If
        End Sub

    End Class

End Namespace
