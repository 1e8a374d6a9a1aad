' Handles keyboard entry of a grade, decides whether a kardex exam of a chosen type may be saved
' for a subject, and loads the subject's kardex rows from SQL Server through stored procedures.
' Rows loaded by RegresaMateriaKardex_x_ClaveUnicaxCicloxPeriodo_BD are passed to
' Validar_TipoExamen_Insertar. That method applies the rules for ordinary, extraordinary, title,
' regularization and internship exams, using Existe_Tipo_Examen,
' Validar_Exista_Otros_Examenes_Antes_de_Regularizacion and Valida_Calificacion_Insertar. The
' query methods share the form's sqlconexion, opening it only around each fill and closing it
' afterwards. Validation is interactive: many branches show a message or ask Yes/No, so the user
' can override a rule.
Imports System.Data.SqlClient
Imports Compartida.ForAll
Imports Valida_Datos_Calificaciones
Imports Calcular_No_Oportunidad
Imports ComunesCalif

Partial Public Class FInsertaKardexDirecto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps a Spanish month name to its number, ignoring case: "Marzo" gives 3. Any other text,
    ''' including abbreviations or names with surrounding spaces, gives 0.
    ''' </summary>
    Private Function RegresaMes(ByVal mes As String) As Int16

        Select Case mes.ToLower
            Case "enero"
                Return 1
            Case "febrero"
                Return 2
            Case "marzo"
                Return 3
            Case "abril"
                Return 4
            Case "mayo"
                Return 5
            Case "junio"
                Return 6
            Case "julio"
                Return 7
            Case "agosto"
                Return 8
            Case "septiembre"
                Return 9
            Case "octubre"
                Return 10
            Case "noviembre"
                Return 11
            Case "diciembre"
                Return 12
            Case Else
                Return 0
        End Select

    End Function

    ''' <summary>
    ''' Acts only on Enter; other keys pass through untouched.
    ''' </summary>
    Private Sub tb_calificacion_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tb_calificacion.KeyPress

        If e.KeyChar = ControlChars.Cr Then
            Dim Valida As New Validar
            Dim comunes As New Comunes

            ' The code returned for the text and aceptaLiterales picks the branch: "N" reformats
            ' the grade, "L" keeps it as typed, and anything else rejects it.
            Select Case Valida.Valida_Calificacion(tb_calificacion.Text, aceptaLiterales)
                Case "N"
                    '' Se valida calificación sin modificar nada
                    Dim calif As String = comunes.Formatear_Calificacion_WEB(tb_calificacion.Text, "015", cb_tipo_examen.SelectedValue, True, True)
                    tb_calificacion.Refresh()
                    '' Valida que sea un número 
                    If calif <> "-1" Then
                        ' Writing the formatted value back and moving focus to the entry type
                        ' combo lets the user keep entering by keyboard.
                        tb_calificacion.Text = calif
                        comunes = Nothing
                        cb_tipo_ingreso.Focus()
                        cb_tipo_ingreso.SelectAll()
                        Exit Sub
                    Else
                        ' In this branch calif is "-1", so this test passes and the warning is
                        ' shown with focus kept in the grade box.
                        If calif <> "" Then
                            tb_calificacion.Focus()
                            tb_calificacion.Refresh()
                            MessageBox.Show("calificación no válida", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    End If
                ' An accepted literal grade moves on to the entry type without reformatting.
                Case "L" ''Verifica si exta admitido literales
                    cb_tipo_ingreso.Focus()
                    cb_tipo_ingreso.SelectAll()
                    Exit Sub
                ' Any other validation code leaves focus in the grade box so it can be corrected.
                Case Else
                    tb_calificacion.Focus()
                    tb_calificacion.Refresh()
                    MessageBox.Show("calificación no valida", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Choosing an entry type sends focus on to the date picker, continuing the keyboard chain that
    ''' starts in the grade box.
    ''' </summary>
    Private Sub cb_tipo_ingreso_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_tipo_ingreso.SelectedIndexChanged
        dtp_fecha.Focus()
        dtp_fecha.Select()
    End Sub

    ''' <summary>
    ''' The first cell of the first row is the answer; no rows or an exception fall through to
    ''' Return 0, so 0 means both a negative answer and a failure.
    ''' </summary>
    Protected Function Verificar_RegusxCarrera_BD(ByVal plan As Int16, ByVal carrera As String) As Int16
        Dim adapter As New SqlDataAdapter("Verificar_RegusxCarrera", sqlconexion)
        adapter.SelectCommand.CommandType = CommandType.StoredProcedure
        Dim DT As DataTable = Nothing
        Try
            adapter.SelectCommand.Parameters.Add("@plan", SqlDbType.Int, 4)
            adapter.SelectCommand.Parameters("@plan").Value = plan
            adapter.SelectCommand.Parameters.Add("@clave_carrera", SqlDbType.Char, 3)
            adapter.SelectCommand.Parameters("@clave_carrera").Value = carrera
            ' The shared connection is opened only for the fill and closed right after it.
            sqlconexion.Open()
            DT = New DataTable
            adapter.Fill(DT)
            ' Returning from inside the Try skips the cleanup after it, so the adapter and
            ' connection are released here first.
            adapter.Dispose()
            sqlconexion.Close()
            If Not DT Is Nothing Then
                If DT.Rows.Count > 0 Then
                    Return DT.Rows(0).Item(0)
                Else
                    ' An empty result warns the user and then falls through to return 0.
                    MessageBox.Show("Ocurrió un error al verificar los requisitos", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Ocurrió un error. favor de volver a intentar.", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Closes the shared connection only if an exception left it open.
        If sqlconexion.State = ConnectionState.Open Then sqlconexion.Close()
        adapter.Dispose()
        Return 0
    End Function

    ''' <summary>
    ''' Returns True to let the exam of tipo_examen_insertar be saved, given the kardex rows in DT,
    ''' and False to cancel the save. The ordinary, extraordinary and title checks are limited to
    ''' the given cycle and period. Several branches ask Yes/No, so a rule can be overridden by the
    ''' user.
    ''' </summary>
    Private Function Validar_TipoExamen_Insertar(ByVal clave_unica As String, ByVal clave_materia As String, ByVal plan As Int16, ByVal carrera As String, ByVal ciclo As String, ByVal periodo As String, ByVal tipo_examen_insertar As TIPOEXAMENVAL, ByVal mes As Int16, ByVal generacion As Int16, ByVal DT As DataTable) As Boolean
        '¿ existe un registro del kardex para la materia ?     

        If Not DT Is Nothing AndAlso DT.Rows.Count > 0 Then
            '' Si existe una materia con un registro en el karxdex, siginifica que NO está calificado.
            Select Case tipo_examen_insertar

                ' Only one ordinary is allowed per cycle and period.
                Case TIPOEXAMENVAL.ORDINARIO
                    If Existe_Tipo_Examen(DT, TIPOEXAMENVAL.ORDINARIO, 0, ciclo, periodo) = False Then
                        Return True
                    Else
                        MessageBox.Show("Ya tiene registrado el ORDINARIO en el ciclo", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                Case TIPOEXAMENVAL.EXTRA
                    If Existe_Tipo_Examen(DT, TIPOEXAMENVAL.EXTRA, 0, ciclo, periodo) = False Then
                        If Existe_Tipo_Examen(DT, TIPOEXAMENVAL.ORDINARIO, 0, ciclo, periodo) = True Then
                            ' An extraordinary is allowed when the ordinary grade is at least 5
                            ' and below 6. For example, 5.5 passes, while 4.0 or 7.0 is refused
                            ' with a warning from the helper.
                            If Valida_Calificacion_Insertar(DT, TIPOEXAMENVAL.ORDINARIO, TIPOEXAMENVAL.EXTRA, clave_grado) = True Then
                                Return True
                            End If
                        Else '' aqui no tiene registrado ordianrio, pero si desea insertar un extra
                            ' With no ordinary on record, the user decides whether to save the
                            ' extraordinary anyway.
                            If MessageBox.Show("No tiene Registrada calificación de ORDINARIO" & vbCrLf & vbCrLf & "¿Desea registrar el EXTRAORDINARIO, aún así ?", "PREGUNTA", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
                                Return True
                            End If
                        End If
                    Else
                        MessageBox.Show("Ya tiene registrado el EXTRAORDINARIO en el ciclo", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                Case TIPOEXAMENVAL.TITULO
                    If Existe_Tipo_Examen(DT, TIPOEXAMENVAL.TITULO, 0, ciclo, periodo) = False Then
                        ' A title is allowed directly when the recorded extraordinary grade is
                        ' below 6, for example 5.8.
                        If Existe_Tipo_Examen(DT, TIPOEXAMENVAL.EXTRA, 0, ciclo, periodo) = True AndAlso Valida_Calificacion_Insertar(DT, TIPOEXAMENVAL.EXTRA, TIPOEXAMENVAL.TITULO, clave_grado) = True Then
                            Return True
                        End If
                        ' Otherwise, which exams exist picks the next step. With neither an
                        ' extraordinary nor an ordinary, the user is asked.
                        If Existe_Tipo_Examen(DT, TIPOEXAMENVAL.EXTRA, 0, ciclo, periodo) = False AndAlso Existe_Tipo_Examen(DT, TIPOEXAMENVAL.ORDINARIO, 0, ciclo, periodo) = False Then
                            If MessageBox.Show("No tiene Registrada calificación de EXTRAORDINARIO ni ORDINARIO" & vbCrLf & vbCrLf & "¿ Desea registrar el TÍTULO, aún así ?", "PREGUNTA", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
                                Return True
                            End If
                        ElseIf Existe_Tipo_Examen(DT, TIPOEXAMENVAL.EXTRA, 0, ciclo, periodo) = False AndAlso Existe_Tipo_Examen(DT, TIPOEXAMENVAL.ORDINARIO, 0, ciclo, periodo) = True Then
                            ' With only an ordinary, a grade below 5, such as 4.5, allows the
                            ' title. A grade of 5 or more warns and then offers an override.
                            If Valida_Calificacion_Insertar(DT, TIPOEXAMENVAL.ORDINARIO, TIPOEXAMENVAL.ORDINARIO, clave_grado) = True Then
                                Return True
                            End If
                            If MessageBox.Show("La califcación para TITULO no es válida" & vbCrLf & vbCrLf & "¿ Desea registrar el TÍTULO, aún así ?", "PREGUNTA", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
                                Return True
                            End If
                        Else
                            ' Reached when an extraordinary exists but its grade failed the check,
                            ' after the helper's warning; the user may still confirm.
                            If MessageBox.Show("No tiene Registrada calificación de EXTRAORDINARIO ni ORDINARIO" & vbCrLf & vbCrLf & "¿ Desea registrar el TÍTULO, aún así ?", "PREGUNTA", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
                                Return True
                            End If
                        End If
                    Else
                        MessageBox.Show("Ya tiene registrado el TÍTULO en el ciclo", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                Case TIPOEXAMENVAL.REGU
                    ' Passing mes lets regularizations of different months share one cycle. A
                    ' regularization for month 3 is accepted beside one already recorded for month
                    ' 2.
                    If Existe_Tipo_Examen(DT, TIPOEXAMENVAL.REGU, mes, ciclo, periodo) = False Then
                        ' Also requires an ordinary or internship row somewhere in DT, of any
                        ' cycle or period.
                        If Validar_Exista_Otros_Examenes_Antes_de_Regularizacion(DT, TIPOEXAMENVAL.REGU) = False Then
                            MessageBox.Show("Tipo de exámen no válido.Debe tener registrado otro exámen, para registrar un REGULARIZACIÓN.", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Else
                            Return True
                        End If
                    Else
                        MessageBox.Show("Ya tiene registrado el REGULARIZACIÓN en el ciclo", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                Case TIPOEXAMENVAL.PASANTIA
                    ' mes is passed, but months are compared only for regularizations, so one
                    ' internship is allowed per cycle and period.
                    If Existe_Tipo_Examen(DT, TIPOEXAMENVAL.PASANTIA, mes, ciclo, periodo) = False Then
                        Return True
                    Else

                        MessageBox.Show("Ya tiene registrado la PASANTIA en el ciclo", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    End If

            End Select
        Else
            '''' Si no existe una materia regresa un dataTable vacío y si se pueden insertar todos los tipos de exámenes
            Select Case tipo_examen_insertar
                ' This branch also covers the Nothing that the loader returns on an error or the
                ' -1 signal, so those cases are treated as having no kardex rows.
                Case TIPOEXAMENVAL.ORDINARIO
                    Return True
                Case TIPOEXAMENVAL.EXTRA
                    If MessageBox.Show("No tiene Registrada calificación de ORDINARIO" & vbCrLf & vbCrLf & "¿Desea registrar el EXTRAORDINARIO, aún así ?", "PREGUNTA", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
                        Return True
                    End If
                Case TIPOEXAMENVAL.TITULO
                    If MessageBox.Show("No tiene Registrada calificación de ORDINARIO ni EXTRAORDINARIO" & vbCrLf & vbCrLf & "¿Desea registrar el TÍTULO, aún así ?", "PREGUNTA", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
                        Return True
                    End If
                Case TIPOEXAMENVAL.REGU
                    ' A regularization needs an earlier exam, so it is always refused here.
                    MessageBox.Show("Tipo de exámen no válido. debe tener registrado algun otro exámen, para registrar un REGULARIZACIÓN." & vbCrLf & vbCrLf & "Puede intentar registrar un exámen de PASANTIA.", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' TODAVIA EXISTEN DEPTOS QUE REGISTRAN TODOS LOS EXAMENES EN CONJUNTO
                Case Else
                    ' Internships and any other type are allowed without a question when there are
                    ' no rows.
                    Return True
            End Select
        End If

        '' Si el exámen no puede ser insertado, regresamos false para anular el guardar 
        Return False


    End Function


    ''' <summary>
    ''' Returns True when a row of the same cycle and period has the given type. For a
    ''' regularization, that row's mesregularizacion must also equal mes. An empty table gives
    ''' False. There is no declared return type, so callers compare an Object with True or False.
    ''' </summary>
    Private Function Existe_Tipo_Examen(ByVal DTKardex As DataTable, ByVal tipoExamen As TIPOEXAMENVAL, ByVal mes As Int16, ByVal ciclo As String, ByVal periodo As String)
        'Verificar si el exámen existe en la tabla y
        'regresamos verdadero si ya existe un examen de ese mismo tipo, para que NO se inserte
        'REGUNLARIZAIONES: Son los únicos que pueden tener más de 1 asignado por cada materia. buscar en tabla que NO exista ya una regularización.

        For Each fila As DataRow In DTKardex.Rows
            Dim ciclo_kardex As String = fila("clave_ciclo_escolar")
            Dim periodo_kardex As String = fila("periodo")

            ' A row of another cycle or another period is skipped.
            If ciclo_kardex <> ciclo OrElse periodo_kardex <> periodo Then
                Continue For
            End If
            ' The column is read as TIPOEXAMEN and compared with a TIPOEXAMENVAL, so matching
            ' relies on their numeric values.
            Dim tipo_examen_kardex As TIPOEXAMEN = fila("clave_tipo_examen")
            ' The month column is read for every row in the cycle, not only for regularizations.
            Dim mesKardex As Int16 = fila("mesregularizacion")
            If tipoExamen <> TIPOEXAMENVAL.REGU Then
                If tipo_examen_kardex = tipoExamen Then
                    Return True
                End If
            Else
                ''' Si el tipo de exámen es regularización compara si el mis nombres de regularización y mesen existen en la tabla
                If tipo_examen_kardex = tipoExamen Then
                    If mesKardex = mes Then
                        Return True
                    End If
                End If


            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Returns True at the first row of type ORDINARIO or PASANTIA, checking all rows whatever
    ''' their cycle or period. Any tipo_examen other than REGU, or an empty table, gives False.
    ''' </summary>
    Private Function Validar_Exista_Otros_Examenes_Antes_de_Regularizacion(ByVal DT As DataTable, ByVal tipo_examen As TIPOEXAMENVAL)
        Dim ultimo_indice As Int16 = DT.Rows.Count - 1
        For i As Int16 = 0 To ultimo_indice
            If tipo_examen = TIPOEXAMENVAL.REGU Then

                If DT.Rows(i)("clave_tipo_examen") = TIPOEXAMEN.[ORDINARIO] OrElse DT.Rows(i)("clave_tipo_examen") = TIPOEXAMEN.[PASANTIA] Then
                    '' Si algun ordianrio, pasantia, etc ya está registrado en el kardex
                    Return True
                End If
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Looks for rows whose type is tipo_examen_insertar, which is the type already on record.
    ''' Their calificacion is tested against the range for tipo_examen_validar: ORDINARIO below 5,
    ''' EXTRA from 5 up to but not including 6, and TITULO below 6. Rows are not filtered by cycle
    ''' or period, and the first matching row decides.
    ''' </summary>
    Private Function Valida_Calificacion_Insertar(ByVal DT As DataTable, ByVal tipo_examen_insertar As TIPOEXAMENVAL, ByVal tipo_examen_validar As TIPOEXAMENVAL, ByVal clave_grado As Char)
        Dim ultimo_indice As Int16 = DT.Rows.Count - 1
        For i As Int16 = 0 To ultimo_indice
            If DT.Rows(i).Item("clave_tipo_examen") = tipo_examen_insertar Then
                Try
                    ' A value that does not convert to Double, such as a literal grade, jumps to
                    ' the Catch, which warns and returns False.
                    Dim calif As Double = DT.Rows(i).Item("calificacion")
                    Select Case tipo_examen_validar
                        Case TIPOEXAMENVAL.[ORDINARIO]
                            '' entonces solo puede entrar ordinario para validar si existe ordinario
                            If calif < 5 Then
                                Return True
                            Else
                                MessageBox.Show("La calificación no es válida para TITULO", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Return False
                            End If
                        Case TIPOEXAMENVAL.[EXTRA]
                            '' Si ya tiene ordinario entonces solo puede entrara a Extraordinarios si la calificación de ordianrio es menor a 6
                            If calif >= 5 AndAlso calif < 6 Then
                                Return True
                            Else
                                MessageBox.Show("La calificación no es válida para EXTRAORDINARIO", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Return False
                            End If
                        Case TIPOEXAMENVAL.[TITULO]
                            If calif < 6 Then
                                Return True
                            Else
                                MessageBox.Show("La calificación no es válida para TITULO", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Return False
                            End If
                        ' Other validation types keep the loop running, so a later row of the same
                        ' type is tested. If none decides, the closing warning is shown.
                        Case Else
                    End Select
                Catch ex As Exception
                    Select Case tipo_examen_validar
                        Case TIPOEXAMENVAL.[ORDINARIO]
                            MessageBox.Show("Calificación de Ordinario no es válida para EXTRAORDINARIO", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Case TIPOEXAMENVAL.[EXTRA]
                            MessageBox.Show("Calificación de Ordinario no es válida para EXTRAORDINARIO", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Case TIPOEXAMENVAL.[TITULO]
                        ' A title whose grade fails to convert gets no message of its own but
                        ' still returns False.
                        Case Else
                            MessageBox.Show("Calificación no es válida", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End Select
                    Return False
                End Try
            End If
        Next
        ' Reached when no row has tipo_examen_insertar. The message names the ordinary whatever
        ' type was sought.
        MessageBox.Show("NO tiene registrada Calificación de ORDINARIO", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Return False
    End Function

    ''' <summary>
    ''' Returns True when any row in DT has the given type code, regardless of cycle or period; an
    ''' empty table gives False.
    ''' </summary>
    Private Function Valida_ExtraOrdinario(ByVal DT As DataTable, ByVal tipo_examen As Int16)
        Dim ultimo_indice As Int16 = DT.Rows.Count - 1
        For i As Int16 = 0 To ultimo_indice
            If DT.Rows(i).Item("clave_tipo_examen") = tipo_examen Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Applies the same test as Valida_ExtraOrdinario.
    ''' </summary>
    Private Function Valida_Titulo(ByVal DT As DataTable, ByVal tipo_examen As Int16)

        Dim ultimo_indice As Int16 = DT.Rows.Count - 1
        For i As Int16 = 0 To ultimo_indice
            If DT.Rows(i).Item("clave_tipo_examen") = tipo_examen Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Loads kardex rows for the student and subject held in the form's fields. It returns the
    ''' table when it has rows and its first cell is not -1, and Nothing otherwise. errore is set to
    ''' True only on an exception. An empty result or the -1 signal both return Nothing and leave
    ''' errore as the caller passed it.
    ''' </summary>
    Protected Function RegresaMateriaKardex_x_ClaveUnicaxCicloxPeriodo_BD(ByVal ciclo As String, ByVal periodo As String, ByRef errore As Boolean) As DataTable
        Dim adapter As New SqlDataAdapter("RegresaMateriaKardex_x_ClaveUnicaxCicloxPeriodo2", sqlconexion)
        Dim DT As DataTable = Nothing
        adapter.SelectCommand.CommandType = CommandType.StoredProcedure
        adapter.SelectCommand.Parameters.Add("@clave_unica", SqlDbType.Int, 7).Value = clave_unica
        adapter.SelectCommand.Parameters.Add("@carrera", SqlDbType.Char, 3).Value = carrera
        adapter.SelectCommand.Parameters.Add("@plan", SqlDbType.Int, 4).Value = plan_estudios
        adapter.SelectCommand.Parameters.Add("@generacion", SqlDbType.Int, 4).Value = generacion
        adapter.SelectCommand.Parameters.Add("@clave_materia", SqlDbType.Int, 5).Value = cve_materia

        ' For a regularization, the cycle and period are not sent, so the ciclo and periodo
        ' arguments have no effect in that case.
        If cb_tipo_examen.SelectedValue <> TIPOEXAMENVAL.REGU Then
            adapter.SelectCommand.Parameters.Add("@ciclo", SqlDbType.Char, 9).Value = ciclo
            adapter.SelectCommand.Parameters.Add("@periodo", SqlDbType.Char, 2).Value = periodo
        End If
        Try
            sqlconexion.Open()
            DT = New DataTable
            adapter.Fill(DT)
            adapter.Dispose()
            sqlconexion.Close()
            If Not DT Is Nothing Then
                If DT.Rows.Count > 0 Then
                    ' A -1 in the first cell is the procedure's failure signal; it gets a message
                    ' and the method returns Nothing.
                    If DT.Rows(0).Item(0) = -1 Then
                        MessageBox.Show("Ocurrió un error. favor de volver a intentar el Guardar", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        Return DT
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            errore = True
        End Try
        ' Closes the shared connection if an exception left it open, because the success path
        ' returns before reaching here.
        If sqlconexion.State = ConnectionState.Open Then sqlconexion.Close()
        adapter.Dispose()
        Return Nothing
    End Function

End Class
