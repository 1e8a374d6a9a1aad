' Holds the grading and exam-history rules of the kardex entry form, along with the code that
' copies a selected grid row into the edit controls. A grade is a string holding either a code
' (AC, SD, NP, NA) or a number, and the passing line depends on whether clave_grado is "L".
' Validar_Materia_Aprobada decides pass or fail and gets the attempt number from
' Valida_Num_Oportunidad, while Incrementa_Examenes counts exams by type. The four Valida_Examen_*
' functions scan earlier kardex rows with the same subject, cycle, period and attempt, and each of
' them can return True only when tipo_modalidad is -1. MuestraDialogo opens the form modally and,
' once it closes, hands back the dataset and the actualizar flag.
Partial Public Class FInsertaKardexDirecto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps a grade string to "A" or "R". Codes are tested before any numeric conversion, so SD, NP
    ''' and NA fail and AC passes. A number fails below 6 when clave_grado is "L" and below 7
    ''' otherwise. For example, "6.5" gives "A" for "L" but "R" for any other grade key.
    ''' </summary>
    Private Function Regresa_EdoMateriaxCalificacion(ByVal calificacion As String, ByVal clave_grado As Char) As Char
        Try
            'comparamos las calificaciones de suficiencia
            If calificacion.Trim = "SD" Or calificacion.Trim = "NP" Or calificacion.Trim = "NA" Then
                Return "R"
            ElseIf calificacion.Trim = "AC" Then
                Return "A"
            Else
                ' And does not short-circuit, so the conversion runs even when clave_grado does
                ' not match. Text that is neither a code nor a number throws here and ends in the
                ' Catch.
                If CType(calificacion, Double) < 6 And clave_grado = "L" Then
                    Return "R"
                ElseIf CType(calificacion, Double) < 7 And clave_grado <> "L" Then
                    Return "R"
                End If
            End If
            ' Only numbers at or above the threshold for their grade key reach this line.
            Return "A"
        Catch ex As Exception
            ' Any failure counts as failed. This includes a Nothing grade, whose Trim throws, and
            ' a grade that cannot be parsed.
            Return "R"
        End Try
    End Function

    ''' <summary>
    ''' Returns the attempt number already used, from 0 to 2, or 3 as a catch-all. In the
    ''' regularization path it returns the regularization count. Otherwise it returns the ordinary
    ''' count, but only for tipo 4, 5 or 6.
    ''' </summary>
    Private Function Valida_Num_Oportunidad(ByVal tmp_num_ordinarios As Int16, _
                                            ByVal tmp_num_extras As Int16, _
                                            ByVal tmp_num_titulos As Int16, _
                                            ByVal tmp_num_regus As Int16, _
                                            ByVal es_regu As Boolean, _
                                            ByVal obj_tipo_examen As Int16) As Int16

        ' For example, es_regu True with 2 regularizations gives 2, and 3 or more gives 3.
        If es_regu Then
            If tmp_num_regus = 0 Then
                Return 0
            ElseIf tmp_num_regus = 1 Then
                Return 1
            ElseIf tmp_num_regus = 2 Then
                Return 2
            End If
        Else
            ' Any tipo other than 4, 5 or 6 skips straight to the final Return 3.
            If obj_tipo_examen <> 4 And obj_tipo_examen <> 5 And obj_tipo_examen <> 6 Then
            Else
                ' The extras/titles test is True whenever either count is zero or more, so the
                ' ordinary count alone picks the result: 1 ordinary gives 1, and 3 give 3.
                If tmp_num_ordinarios = 0 And (tmp_num_extras >= 0 Or tmp_num_titulos >= 0) Then
                    Return 0
                    'se incrementa el seguimiento de acuerdo a los examenes aplicados
                ElseIf tmp_num_ordinarios = 1 And (tmp_num_extras >= 0 Or tmp_num_titulos >= 0) Then
                    'hay un examen aplicado
                    Return 1
                ElseIf tmp_num_ordinarios = 2 And (tmp_num_extras >= 0 Or tmp_num_titulos >= 0) Then
                    'hay dos examenes aplicados
                    Return 2
                End If
            End If
        End If
        ' Reached by counts above 2, by negative counts, and by tipos outside 4 to 6.
        Return 3
    End Function

    ''' <summary>
    ''' Decides pass or fail for a grade and writes the attempt number through ByRef. Each of the
    ''' five branches runs the same attempt calculation, then sets edo and returns True for "A" or
    ''' False for "R". Only one of the two attempt outputs is written per call; the other keeps
    ''' whatever the caller passed in.
    ''' </summary>
    Private Function Validar_Materia_Aprobada(ByVal calificacion As String, _
                                              ByVal estado_materia As String, _
                                              ByRef tmp_num_oportunidad_calculada As Int16, _
                                              ByVal tmp_num_ordinarios As Int16, _
                                              ByVal tmp_num_extras As Int16, _
                                              ByVal tmp_num_titulos As Int16, _
                                              ByVal tmp_num_regus As Int16, _
                                              ByRef edo As Char, _
                                              ByRef tmp_num_oportunidadReg_calculada As Int16, _
                                              ByVal obj_tipo_examen As Int16, _
                                              ByVal clave_grado As Char) As Boolean


        '***Inicio modificacion para examen de suficiencia revisiones 100-102
        'primero se incrementa el numero de oportunidad para esta materia
        If calificacion.Trim = "AC" Then

            ' The exam type is shifted down by 3 before it is compared with TEXAMEN.REGU. On a
            ' match, the regularization count feeds tmp_num_oportunidadReg_calculada; otherwise
            ' the ordinary path feeds tmp_num_oportunidad_calculada.
            If obj_tipo_examen - 3 <> TEXAMEN.REGU Then
                'oportunidad calculada para examenes anteriores
                tmp_num_oportunidad_calculada = Valida_Num_Oportunidad(tmp_num_ordinarios, tmp_num_extras, tmp_num_titulos, tmp_num_regus, False, obj_tipo_examen)
            Else
                'oportunidad calculada para examenes anteriores
                tmp_num_oportunidadReg_calculada = Valida_Num_Oportunidad(tmp_num_ordinarios, tmp_num_extras, tmp_num_titulos, tmp_num_regus, True, obj_tipo_examen)
            End If

            ' AC passes without looking at estado_materia or the grade key.
            edo = "A"
            Return True
        ElseIf calificacion.Trim = "NA" Or calificacion.Trim = "SD" Or calificacion.Trim = "NP" Then

            If obj_tipo_examen - 3 <> TEXAMEN.REGU Then
                'oportunidad calculada para examenes anteriores
                tmp_num_oportunidad_calculada = Valida_Num_Oportunidad(tmp_num_ordinarios, tmp_num_extras, tmp_num_titulos, tmp_num_regus, False, obj_tipo_examen)
            Else
                'oportunidad calculada para examenes anteriores
                tmp_num_oportunidadReg_calculada = Valida_Num_Oportunidad(tmp_num_ordinarios, tmp_num_extras, tmp_num_titulos, tmp_num_regus, True, obj_tipo_examen)
            End If

            ' SD, NP and NA fail without looking at estado_materia.
            edo = "R"
            Return False

        ElseIf CType(calificacion.Trim, Double) >= 5.9 And estado_materia = "A" And clave_grado = "L" Then
            ' A numeric grade passes in this branch only if it is at least 5.9, estado_materia is
            ' already "A" and clave_grado is "L". For example, 5.9 with estado "R" falls through
            ' to the final branch. The conversion in the condition has no Try around it, so text
            ' that is neither a code nor a number throws to the caller.
            If obj_tipo_examen - 3 <> TEXAMEN.REGU Then
                'oportunidad calculada para examenes anteriores
                tmp_num_oportunidad_calculada = Valida_Num_Oportunidad(tmp_num_ordinarios, tmp_num_extras, tmp_num_titulos, tmp_num_regus, False, obj_tipo_examen)
            Else
                'oportunidad calculada para examenes anteriores
                tmp_num_oportunidadReg_calculada = Valida_Num_Oportunidad(tmp_num_ordinarios, tmp_num_extras, tmp_num_titulos, tmp_num_regus, True, obj_tipo_examen)
            End If
            edo = "A"
            Return True
        ElseIf CType(calificacion.Trim, Double) >= 6.9 And estado_materia = "A" And clave_grado <> "L" Then
            ' For grade keys other than "L" the floor is 6.9, and estado_materia must still be
            ' "A". For example, 8 with estado "A" passes, while 8 with estado "R" fails.
            If obj_tipo_examen - 3 <> TEXAMEN.REGU Then
                'oportunidad calculada para examenes anteriores
                tmp_num_oportunidad_calculada = Valida_Num_Oportunidad(tmp_num_ordinarios, tmp_num_extras, tmp_num_titulos, tmp_num_regus, False, obj_tipo_examen)
            Else
                'oportunidad calculada para examenes anteriores
                tmp_num_oportunidadReg_calculada = Valida_Num_Oportunidad(tmp_num_ordinarios, tmp_num_extras, tmp_num_titulos, tmp_num_regus, True, obj_tipo_examen)
            End If
            edo = "A"
            Return True
            '***Fin Modificacion para examen de Suficiencia 
        Else

            ' Reached by numbers below the floor for their key, or by any numeric grade whose
            ' estado_materia is not "A".
            If obj_tipo_examen - 3 <> TEXAMEN.REGU Then 'modificacion para examen de suficiencia, revisiones 100-102
                'oportunidad calculada para examenes anteriores
                tmp_num_oportunidad_calculada = Valida_Num_Oportunidad(tmp_num_ordinarios, tmp_num_extras, tmp_num_titulos, tmp_num_regus, False, obj_tipo_examen)
            Else
                'oportunidad calculada para examenes anteriores
                tmp_num_oportunidadReg_calculada = Valida_Num_Oportunidad(tmp_num_ordinarios, tmp_num_extras, tmp_num_titulos, tmp_num_regus, True, obj_tipo_examen)
            End If
            edo = "R"
            Return False

        End If
    End Function

    ''' <summary>
    ''' Adds one exam of the given type to both counters: the matching field of num_examenes, which
    ''' is returned as the result, and the matching ByRef count. tmp_tipo_examen records the type.
    ''' For example, TEXAMEN.EXTRA raises extras and tmp_num_extras by one each.
    ''' </summary>
    Private Function Incrementa_Examenes(ByVal tipo_examen As Int16, _
                                         ByVal num_examenes As N_EXAMENES, _
                                         ByRef tmp_tipo_examen As TEXAMEN, _
                                         ByRef tmp_num_ordinarios As Int16, _
                                         ByRef tmp_num_extras As Int16, _
                                         ByRef tmp_num_titulos As Int16, _
                                         ByRef tmp_num_regus As Int16) As N_EXAMENES

        ' A tipo_examen that matches no case changes nothing, and tmp_tipo_examen keeps the
        ' caller's value.
        Select Case tipo_examen
            Case TEXAMEN.ORDINARIO
                num_examenes.ordinarios += 1
                tmp_tipo_examen = TEXAMEN.ORDINARIO
                tmp_num_ordinarios += 1
            Case TEXAMEN.EXTRA
                num_examenes.extras += 1
                tmp_tipo_examen = TEXAMEN.EXTRA
                tmp_num_extras += 1
            Case TEXAMEN.TITULO
                num_examenes.titulos += 1
                tmp_tipo_examen = TEXAMEN.TITULO
                tmp_num_titulos += 1
            Case TEXAMEN.REGU
                num_examenes.regularizaciones += 1
                tmp_tipo_examen = TEXAMEN.REGU
                tmp_num_regus += 1
        End Select
        Return num_examenes
    End Function

    ''' <summary>
    ''' Accepts the picker date only if the picker is checked and the date lies in the selected
    ''' cycle and period. Each rejection shows its own message box before returning False.
    ''' </summary>
    Private Function Validar_Fecha_en_Periodo() As Boolean

        ' Mostrar_Datos_Seleccionados unchecks the picker after loading a stored date, so this
        ' check fails until the user checks it again.
        If Not dtp_fecha.Checked Then
            MessageBox.Show("Debe seleccionar una FECHA", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If DataSet1.CiclosEscolares1 Is Nothing OrElse DataSet1.CiclosEscolares1.Rows.Count = 0 Then
            MessageBox.Show("No hay Ciclos Escolares", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        ' The combo value has the form cycle, space, dash, space, period, as built in
        ' Mostrar_Datos_Seleccionados. Cutting at LastIndexOf("-") minus one drops the " - "
        ' separator and keeps any dash inside the cycle key. For example, "ABC - 02" has its last
        ' dash at index 4, giving cycle "ABC".
        Dim tmp_clave_ciclo As String = CType(cb_ciclo_periodo.SelectedValue, String).Substring(0, CType(cb_ciclo_periodo.SelectedValue, String).LastIndexOf("-") - 1)
        ' The period is the two characters starting two past the dash, which skips the space. For
        ' "ABC - 02" that is index 6, giving "02".
        Dim tmp_periodo As String = CType(cb_ciclo_periodo.SelectedValue, String).Substring(CType(cb_ciclo_periodo.SelectedValue, String).LastIndexOf("-") + 2, 2)
        Dim tmp_fecha_proporcionada As Date = dtp_fecha.Value.Date

        'obtenemos las fechas de inicio y de fin del ciclo y periodo
        Dim row_fechas_iniciofin As DataSet1.CiclosEscolares1Row = (From datos As DataSet1.CiclosEscolares1Row In DataSet1.CiclosEscolares1 _
                                                                    Where datos.clave_ciclo_escolar = tmp_clave_ciclo And _
                                                                    datos.periodo = tmp_periodo Select datos).FirstOrDefault()

        ' mesInicio and mesFin are read as strings and compared with the month number below
        ' through late-bound conversion.
        Dim tmp_mes_inicio As String = CType(row_fechas_iniciofin.Item("mesInicio"), String)
        Dim tmp_mes_fin As String = CType(row_fechas_iniciofin.Item("mesFin"), String)
        Dim tmp_fecha_fin_cursos As Date = CType(row_fechas_iniciofin.Item("fin_cursos"), Date).Date

        ' AndAlso binds tighter than OrElse. The date passes if its month lies between mesInicio
        ' and mesFin inclusive, or if it is in January and not after fin_cursos. For example, with
        ' months 8 to 12, a January date on or before fin_cursos passes, and any date in March
        ' fails.
        If tmp_fecha_proporcionada.Month >= tmp_mes_inicio AndAlso _
                tmp_fecha_proporcionada.Month <= tmp_mes_fin OrElse _
                tmp_fecha_proporcionada.Month = 1 AndAlso tmp_fecha_proporcionada <= tmp_fecha_fin_cursos Then
            Return True
        End If
        MessageBox.Show("La FECHA no es válida, es necesario que se encuentre dentro de los meses del ciclo y periodo", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Return False
    End Function

    ''' <summary>
    ''' Finds the row at index ren in lista_materias_calif and loads it into the edit controls: the
    ''' grade from column col, then the exam type, entry type, cycle-period, professor and date. If
    ''' that column holds no grade, the fields are reset instead.
    ''' </summary>
    Private Sub Mostrar_Datos_Seleccionados(ByVal col As Int16, ByVal ren As Int16)
        If Not lista_materias_calif Is Nothing AndAlso lista_materias_calif.Count > 0 Then
            Dim tmp_ren As Int16 = 0
            ' The position is counted by hand because the list is walked with For Each. The loop
            ' keeps running after the match, but no later row can equal ren.
            For Each obj As DataGridViewRow In lista_materias_calif
                If tmp_ren = ren Then
                    Dim tmp_examen As Int16 = 0
                    If Not Regresa_Examen_Seleccionado(col, obj, tmp_examen) Then
                        ' Leaving here skips every combo update for an empty cell.
                        Reiniciar_Campos(True, False)
                        Exit For
                    End If
                    ' The exam code found in the cell is selected by its string form, matched
                    ' against the first column of the combo items.
                    Busca_Dato_Combobox(cb_tipo_examen, CType(tmp_examen, String))
                    ' Entry type and date are optional cells. They are skipped when Nothing or
                    ' DBNull, so those controls keep their previous values.
                    If Not obj.Cells.Item(14).Value Is Nothing AndAlso Not obj.Cells.Item(14).Value Is DBNull.Value Then
                        Busca_Dato_Combobox(cb_tipo_ingreso, CType(obj.Cells.Item(14).Value, String))
                    End If
                    ' The " - " join must match the combo's value format, which
                    ' Validar_Fecha_en_Periodo splits apart again.
                    Busca_Dato_Combobox(cb_ciclo_periodo, CType(obj.Cells.Item(10).Value & " - " & obj.Cells.Item(11).Value, String))
                    Busca_Dato_Combobox(cb_profesor, CType(obj.Cells.Item(12).Value, String))
                    If Not obj.Cells.Item(13).Value Is Nothing AndAlso Not obj.Cells.Item(13).Value Is DBNull.Value Then
                        dtp_fecha.Value = CType(obj.Cells.Item(13).Value, Date)
                        ' Because the picker is unchecked after loading, the date must be
                        ' confirmed again before Validar_Fecha_en_Periodo accepts it.
                        dtp_fecha.Checked = False
                        dtp_fecha.Refresh()
                    End If
                End If
                tmp_ren += 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Selects the first item whose first column, read as a string, equals valor. With no match,
    ''' the selection is left as it was. Items are read late-bound, so each item must expose an
    ''' indexed Item(0).
    ''' </summary>
    Private Sub Busca_Dato_Combobox(ByVal cb As ComboBox, ByVal valor As String)
        For i As Int16 = 0 To cb.Items.Count - 1
            If CType(cb.Items.Item(i).Item(0), String) = valor Then
                cb.SelectedIndex = i
                cb.Refresh()
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Maps grid columns 5, 6, 7 and 8 to the ordinary, extraordinary, title and regularization
    ''' types, and copies the cell into tb_calificacion. Any other column, or an empty cell, leaves
    ''' examen at 0 and the text box untouched, and the result is False.
    ''' </summary>
    Private Function Regresa_Examen_Seleccionado(ByVal col As Int16, ByVal obj As DataGridViewRow, ByRef examen As Int16) As Boolean
        examen = 0
        If col = 5 Then
            If Not obj.Cells.Item(5).Value Is Nothing AndAlso Not obj.Cells(5).Value Is DBNull.Value Then
                tb_calificacion.Text = CType(obj.Cells(5).Value, String)
                examen = TEXAMEN.ORDINARIO
            End If
        ElseIf col = 6 Then
            If Not obj.Cells.Item(6).Value Is Nothing AndAlso Not obj.Cells(6).Value Is DBNull.Value Then
                tb_calificacion.Text = CType(obj.Cells(6).Value, String)
                examen = TEXAMEN.EXTRA
            End If
        ElseIf col = 7 Then
            If Not obj.Cells.Item(7).Value Is Nothing AndAlso Not obj.Cells(7).Value Is DBNull.Value Then
                tb_calificacion.Text = CType(obj.Cells(7).Value, String)
                examen = TEXAMEN.TITULO
            End If
        ElseIf col = 8 Then
            If Not obj.Cells.Item(8).Value Is Nothing AndAlso Not obj.Cells(8).Value Is DBNull.Value Then
                tb_calificacion.Text = CType(obj.Cells(8).Value, String)
                examen = TEXAMEN.REGU
            End If
        End If

        Me.tb_calificacion.Refresh()

        If examen = 0 Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Blocks until the modal dialog closes. ds_calificaciones_ins and actualizar are read after
    ''' ShowDialog returns, so they reflect whatever the form stored while it was open.
    ''' </summary>
    Public Overloads Function MuestraDialogo(ByVal ds_calificaciones_ins As DataSet, ByVal dlg_padre As Form, ByRef actualizada As Boolean) As DataSet
        Me.ds_calificaciones_ins = ds_calificaciones_ins

        Me.ShowDialog(dlg_padre)
        actualizada = actualizar

        Return Me.ds_calificaciones_ins
    End Function

    ''' <summary>
    ''' Scans kardex rows with the same subject, cycle, period and attempt for an ordinary exam. A
    ''' passed one ends the scan at once with False; a non-passed one sets tmp_aprueba. Both
    ''' modality branches act the same, so the modality only matters at the end.
    ''' </summary>
    Private Function Valida_Examen_Ordinario(ByVal DT_Kardex As DataTable, _
                                             ByVal clave_materia As String, _
                                             ByVal ciclo As String, _
                                             ByVal periodo As String, _
                                             ByVal numero_oportunidad As Int16, _
                                             ByVal tipo_modalidad As Int16) As Boolean

        Dim tmp_aprueba As Boolean = False

        ' A missing or empty table means no earlier ordinary exam exists, so the result is False.
        If DT_Kardex Is Nothing OrElse DT_Kardex.Rows.Count <= 0 Then Return False

        For i As Int16 = 0 To DT_Kardex.Rows.Count - 1

            If DT_Kardex.Rows(i).Item("clave_materia") = clave_materia AndAlso _
                DT_Kardex.Rows(i).Item("clave_ciclo_escolar") = ciclo AndAlso _
                DT_Kardex.Rows(i).Item("periodo") = periodo AndAlso _
                DT_Kardex.Rows(i).Item("numero_oportunidad") = numero_oportunidad Then

                ' This test only chooses between two identical bodies.
                If DT_Kardex.Rows(i).Item("id_tipo_modalidad") <> tipo_modalidad Then
                    'La seleccionada es regular y existe un examen en extemporanea
                    If DT_Kardex.Rows(i).Item("clave_tipo_examen") = EXAMENES.ORD Then
                        If DT_Kardex.Rows(i).Item("estado_materia") = "A"c Then Return False
                        tmp_aprueba = True
                    End If
                Else
                    'Si existe un registro con el mismo tipo de modalidad
                    If DT_Kardex.Rows(i).Item("clave_tipo_examen") = EXAMENES.ORD Then
                        If DT_Kardex.Rows(i).Item("estado_materia") = "A"c Then Return False
                        tmp_aprueba = True
                    End If
                End If
            End If
        Next

        'si se manda un tipo de modalidad = -1 es que existe un registro con 
        'cal = SD, NA, NP
        If tipo_modalidad = -1 Then
            ' True needs both a non-passed ordinary row and tipo_modalidad -1. Any other modality
            ' returns False even when such a row was found.
            If tmp_aprueba Then Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Works like Valida_Examen_Ordinario, but the failed ordinary grade must lie between 5 and 5.9
    ''' inclusive. So 5.5 qualifies, while 4.8, 6, SD, NP or NA give False at once. A grade such
    ''' as AC on a non-passed record cannot convert to Double and throws.
    ''' </summary>
    Private Function Valida_Examen_Extra_Ordinario(ByVal DT_Kardex As DataTable, _
                                                   ByVal clave_materia As String, _
                                                   ByVal ciclo As String, _
                                                   ByVal periodo As String, _
                                                   ByVal numero_oportunidad As Int16, _
                                                   ByVal tipo_modalidad As Int16) As Boolean
        Dim tmp_aprueba As Boolean = False

        ' A missing or empty table gives False, just as when no row matches.
        If DT_Kardex Is Nothing OrElse DT_Kardex.Rows.Count <= 0 Then Return False

        For i As Int16 = 0 To DT_Kardex.Rows.Count - 1

            If DT_Kardex.Rows(i).Item("clave_materia") = clave_materia AndAlso _
                DT_Kardex.Rows(i).Item("clave_ciclo_escolar") = ciclo AndAlso _
                DT_Kardex.Rows(i).Item("periodo") = periodo AndAlso _
                DT_Kardex.Rows(i).Item("numero_oportunidad") = numero_oportunidad Then

                If DT_Kardex.Rows(i).Item("id_tipo_modalidad") <> tipo_modalidad Then
                    'La seleccionada es regular y existe un examen en extemporanea
                    If DT_Kardex.Rows(i).Item("clave_tipo_examen") = EXAMENES.ORD Then
                        ' The passed check comes first, so a passed ordinary row gives False
                        ' whatever its grade.
                        If DT_Kardex.Rows(i).Item("estado_materia") = "A"c Then Return False

                        ' Codes are tested before the numeric conversion, so SD, NP and NA give
                        ' False instead of throwing.
                        If CType(DT_Kardex.Rows(i).Item("calificacion"), String).Trim() = "SD" OrElse _
                           CType(DT_Kardex.Rows(i).Item("calificacion"), String).Trim() = "NP" OrElse _
                           CType(DT_Kardex.Rows(i).Item("calificacion"), String).Trim() = "NA" Then
                            Return False
                        End If

                        ' Any failing ordinary row ends the scan, even after an earlier row set
                        ' tmp_aprueba. For example, matching rows of 5.5 then 4.0 give False.
                        If CType(CType(DT_Kardex.Rows(i).Item("calificacion"), String).Trim(), Double) >= 5 AndAlso _
                            CType(CType(DT_Kardex.Rows(i).Item("calificacion"), String).Trim(), Double) <= 5.9 Then
                            tmp_aprueba = True
                        Else
                            Return False
                        End If
                    End If
                Else
                    'Si existe un registro con el mismo tipo de modalidad
                    If DT_Kardex.Rows(i).Item("clave_tipo_examen") = EXAMENES.ORD Then
                        ' Same body as the branch above; the modality does not change the outcome
                        ' here.
                        If DT_Kardex.Rows(i).Item("estado_materia") = "A"c Then Return False

                        If CType(DT_Kardex.Rows(i).Item("calificacion"), String).Trim() = "SD" OrElse _
                           CType(DT_Kardex.Rows(i).Item("calificacion"), String).Trim() = "NP" OrElse _
                           CType(DT_Kardex.Rows(i).Item("calificacion"), String).Trim() = "NA" Then
                            Return False
                        End If

                        If CType(CType(DT_Kardex.Rows(i).Item("calificacion"), String).Trim(), Double) >= 5 AndAlso _
                            CType(CType(DT_Kardex.Rows(i).Item("calificacion"), String).Trim(), Double) <= 5.9 Then
                            tmp_aprueba = True
                        Else
                            Return False
                        End If


                    End If
                End If
            End If
        Next
        ' A qualifying row under any modality other than -1 still ends in False.
        If tipo_modalidad = -1 Then
            If tmp_aprueba Then Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Checks earlier extraordinary records rather than ordinary ones. SD gives False, NP, NA or a
    ''' numeric grade up to 5.9 counts, and anything higher gives False. As in the other checks,
    ''' True needs tipo_modalidad -1.
    ''' </summary>
    Private Function Valida_Examen_Extra_Titulo(ByVal DT_Kardex As DataTable, _
                                                ByVal clave_materia As String, _
                                                ByVal ciclo As String, _
                                                ByVal periodo As String, _
                                                ByVal numero_oportunidad As Int16, _
                                                ByVal tipo_modalidad As Int16) As Boolean
        Dim tmp_aprueba As Boolean = False

        ' With no rows there is no extraordinary record, so when Valida_Examen_Titulo calls this
        ' for a grade above 4.9 it also gets False.
        If DT_Kardex Is Nothing OrElse DT_Kardex.Rows.Count <= 0 Then Return False

        For i As Int16 = 0 To DT_Kardex.Rows.Count - 1

            If DT_Kardex.Rows(i).Item("clave_materia") = clave_materia AndAlso _
                DT_Kardex.Rows(i).Item("clave_ciclo_escolar") = ciclo AndAlso _
                DT_Kardex.Rows(i).Item("periodo") = periodo AndAlso _
                DT_Kardex.Rows(i).Item("numero_oportunidad") = numero_oportunidad Then

                If DT_Kardex.Rows(i).Item("id_tipo_modalidad") <> tipo_modalidad Then
                    'La seleccionada es regular y existe un examen en extemporanea
                    If DT_Kardex.Rows(i).Item("clave_tipo_examen") = EXAMENES.EXTRA Then
                        ' A passed extraordinary row gives False before its grade is read.
                        If DT_Kardex.Rows(i).Item("estado_materia") = "A"c Then Return False
                        ' The codes are handled before the conversion, so SD, NP and NA never
                        ' throw here. Only other text reaches the Double conversion.
                        If CType(DT_Kardex.Rows(i).Item("calificacion"), String).Trim() = "SD" Then
                            Return False
                        ElseIf CType(DT_Kardex.Rows(i).Item("calificacion"), String).Trim() = "NP" OrElse CType(DT_Kardex.Rows(i).Item("calificacion"), String).Trim() = "NA" Then
                            tmp_aprueba = True
                        ElseIf CType(CType(DT_Kardex.Rows(i).Item("calificacion"), String).Trim(), Double) <= 5.9 Then
                            tmp_aprueba = True
                        Else
                            Return False
                        End If
                    End If
                Else
                    'Si existe un registro con el mismo tipo de modalidad
                    If DT_Kardex.Rows(i).Item("clave_tipo_examen") = EXAMENES.EXTRA Then
                        ' Same body as the branch above; only the modality test differs.
                        If DT_Kardex.Rows(i).Item("estado_materia") = "A"c Then Return False

                        If CType(DT_Kardex.Rows(i).Item("calificacion"), String).Trim() = "SD" Then
                            Return False
                        ElseIf CType(DT_Kardex.Rows(i).Item("calificacion"), String).Trim() = "NP" OrElse CType(DT_Kardex.Rows(i).Item("calificacion"), String).Trim() = "NA" Then
                            tmp_aprueba = True
                        ElseIf CType(CType(DT_Kardex.Rows(i).Item("calificacion"), String).Trim(), Double) <= 5.9 Then
                            tmp_aprueba = True
                        Else
                            Return False
                        End If
                    End If
                End If
            End If
        Next
        ' Without -1, even a qualifying extraordinary row yields False.
        If tipo_modalidad = -1 Then
            If tmp_aprueba Then Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Checks the ordinary records for a title exam. SD gives False, while NP, NA or a grade of 4.9
    ''' or less counts directly. A grade above 4.9, say 5.2, also needs Valida_Examen_Extra_Titulo to
    ''' accept the extraordinary record, which is called with the same tipo_modalidad. As in the
    ''' other checks, True needs tipo_modalidad -1.
    ''' </summary>
    Private Function Valida_Examen_Titulo(ByVal DT_Kardex As DataTable, _
                                                ByVal clave_materia As String, _
                                                ByVal ciclo As String, _
                                                ByVal periodo As String, _
                                                ByVal numero_oportunidad As Int16, _
                                                ByVal tipo_modalidad As Int16) As Boolean
        Dim tmp_aprueba As Boolean = False

        If DT_Kardex Is Nothing OrElse DT_Kardex.Rows.Count <= 0 Then Return False

        For i As Int16 = 0 To DT_Kardex.Rows.Count - 1
            If DT_Kardex.Rows(i).Item("clave_materia") = clave_materia AndAlso _
                DT_Kardex.Rows(i).Item("clave_ciclo_escolar") = ciclo AndAlso _
                DT_Kardex.Rows(i).Item("periodo") = periodo AndAlso _
                DT_Kardex.Rows(i).Item("numero_oportunidad") = numero_oportunidad Then

                If DT_Kardex.Rows(i).Item("id_tipo_modalidad") <> tipo_modalidad Then
                    'La seleccionada es regular y existe un examen en extemporanea
                    If DT_Kardex.Rows(i).Item("clave_tipo_examen") = EXAMENES.ORD Then
                        ' A passed ordinary row gives False before its grade is read.
                        If DT_Kardex.Rows(i).Item("estado_materia") = "A"c Then Return False

                        If CType(DT_Kardex.Rows(i).Item("calificacion"), String).Trim() = "SD" Then
                            Return False
                        ElseIf CType(DT_Kardex.Rows(i).Item("calificacion"), String).Trim() = "NP" OrElse CType(DT_Kardex.Rows(i).Item("calificacion"), String).Trim() = "NA" Then
                            tmp_aprueba = True
                        ElseIf CType(CType(DT_Kardex.Rows(i).Item("calificacion"), String).Trim(), Double) > 4.9 Then
                            If Valida_Examen_Extra_Titulo(DT_Kardex, clave_materia, ciclo, periodo, numero_oportunidad, tipo_modalidad) Then
                                tmp_aprueba = True
                            Else
                                Return False
                            End If
                        Else
                            ' Grades of 4.9 or less, including negative numbers, count without
                            ' looking at extraordinary rows.
                            tmp_aprueba = True
                        End If
                    End If
                Else
                    'Si existe un registro con el mismo tipo de modalidad
                    If DT_Kardex.Rows(i).Item("clave_tipo_examen") = EXAMENES.ORD Then
                        ' Same body as the branch above, including the nested extraordinary check.
                        If DT_Kardex.Rows(i).Item("estado_materia") = "A"c Then Return False

                        If CType(DT_Kardex.Rows(i).Item("calificacion"), String).Trim() = "SD" Then
                            Return False
                        ElseIf CType(DT_Kardex.Rows(i).Item("calificacion"), String).Trim() = "NP" OrElse CType(DT_Kardex.Rows(i).Item("calificacion"), String).Trim() = "NA" Then
                            tmp_aprueba = True
                        ElseIf CType(CType(DT_Kardex.Rows(i).Item("calificacion"), String).Trim(), Double) > 4.9 Then
                            If Valida_Examen_Extra_Titulo(DT_Kardex, clave_materia, ciclo, periodo, numero_oportunidad, tipo_modalidad) Then
                                tmp_aprueba = True
                            Else
                                Return False
                            End If
                        Else
                            tmp_aprueba = True
                        End If
                    End If
                End If
            End If
        Next
        ' A row found under any modality other than -1 still gives False.
        If tipo_modalidad = -1 Then
            If tmp_aprueba Then Return True
        End If

        Return False

    End Function
End Class
