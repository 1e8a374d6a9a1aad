' Validates and assembles exam grade data for the direct kardex insertion form. The two priority
' checks take the student's existing exam rows in a DataTable and refuse a new exam type when a
' higher-ranked type is already recorded, or recorded with an earlier acta date, showing one
' warning per refusal. Those checks use the row-scanning helpers. The row builders merge
' partial-grade, kardex and CS DataRow arrays, filtered by cycle, period, group and teacher, into
' one DataGridViewRow whose trailing columns are offsets from a caller-supplied exam column index.
' The rest loads a stored-procedure lookup table, swaps the insert button's hover colors and
' records the chosen modality id.
Imports Compartida
Imports System.Data.SqlClient
Imports System.Drawing.Color
Imports ComunesCalif
Imports Calcular_No_Oportunidad

Partial Public Class FInsertaKardexDirecto
    Inherits System.Windows.Forms.Form

#Region "Examenes Ordinarios"

    ''' <summary>
    ''' Ranks exam types ORDINARIO &lt; EXTRA &lt; TITULO &lt; REGU/PASANTIA, and refuses a type
    ''' when DT already holds any higher-ranked one. For example, inserting EXTRA with a TITULO row
    ''' present fails, while REGU and PASANTIA are never refused. A null or empty DT skips the
    ''' checks. The result is False on a conflict or when errore already arrives True; errore is
    ''' ByVal, so the caller's variable is not changed.
    ''' </summary>
    Private Function Verificar_Prioridad_TipoExamen(ByVal clave_unica As String, ByVal tipo_examen_insertar As TIPOEXAMENVAL, ByVal ciclo As String, ByVal periodo As String, ByVal clave_materia As String, ByVal carrera As String, ByVal plan As Short, ByVal generacion As Short, ByVal DT As DataTable, ByVal errore As Boolean) As Boolean

        If Not DT Is Nothing AndAlso DT.Rows.Count > 0 Then

            Select Case tipo_examen_insertar

                Case TIPOEXAMENVAL.ORDINARIO

                    ' Checks run from the lowest blocking type upward as an ElseIf chain, so only
                    ' the first conflict is reported; with both EXTRA and TITULO rows present,
                    ' only the EXTRA message appears.
                    If Existe_Examen(DT, TIPOEXAMENVAL.EXTRA) Then
                        MessageBox.Show("Ya tiene registrada calificación de EXTRAORDINARIO, favor de eliminarla antes", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        errore = True
                    ElseIf Existe_Examen(DT, TIPOEXAMENVAL.TITULO) Then
                        MessageBox.Show("Ya tiene registrada calificación de TÍTULO, favor de eliminarla antes", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        errore = True
                    ElseIf Existe_Examen(DT, TIPOEXAMENVAL.REGU) Then
                        MessageBox.Show("Ya tiene registrada calificación de REGULARIZACIÓN, favor de eliminarla antes", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        errore = True
                    ElseIf Existe_Examen(DT, TIPOEXAMENVAL.PASANTIA) Then
                        MessageBox.Show("Ya tiene registrada calificación de PASANTÍA, favor de eliminarla antes", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        errore = True
                    End If

                Case TIPOEXAMENVAL.EXTRA

                    If Existe_Examen(DT, TIPOEXAMENVAL.TITULO) Then
                        MessageBox.Show("Ya tiene registrada calificación de TÍTULO, favor de eliminarla antes", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        errore = True
                    ElseIf Existe_Examen(DT, TIPOEXAMENVAL.REGU) Then
                        MessageBox.Show("Ya tiene registrada calificación de REGULARIZACIÓN, favor de eliminarla antes", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        errore = True
                    ElseIf Existe_Examen(DT, TIPOEXAMENVAL.PASANTIA) Then
                        MessageBox.Show("Ya tiene registrada calificación de PASANTIA, favor de eliminarla antes", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        errore = True
                    End If

                Case TIPOEXAMENVAL.TITULO

                    If Existe_Examen(DT, TIPOEXAMENVAL.REGU) Then
                        MessageBox.Show("Ya tiene registrada calificación de REGULARIZACIÓN, favor de eliminarla antes", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        errore = True
                    ElseIf Existe_Examen(DT, TIPOEXAMENVAL.PASANTIA) Then
                        MessageBox.Show("Ya tiene registrada calificación de PASANTIA, favor de eliminarla antes", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        errore = True
                    End If

                ' The highest-ranked types have no blocking type, so they reach the True result
                ' unless errore was passed in True.
                Case TIPOEXAMENVAL.REGU

                Case TIPOEXAMENVAL.PASANTIA

            End Select
        End If

        If errore Then
            Return False
        End If

        Return True
    End Function


    'REVISA SI EXISTE UN TIPO DE EXAMEN EN BASE DE DATOS
    Private Function Existe_Examen(ByVal DT As DataTable, ByVal tipo_examen_buscar As TIPOEXAMENVAL) As Boolean
        ' A linear scan that stops at the first row whose clave_tipo_examen equals the requested
        ' type; an empty table gives False. DT must not be Nothing because Rows is read directly,
        ' which is why both callers guard it first.
        For i As Short = 0 To DT.Rows.Count - 1

            If DT.Rows(i).Item("clave_tipo_examen") = tipo_examen_buscar Then
                Return True
            End If

        Next i

        Return False
    End Function
#End Region


#Region "Examenes Fecha"

    ''' <summary>
    ''' Same scan as Existe_Examen, but a matching row also needs fecha_acta strictly before fecha,
    ''' so a row with an equal date does not count. Both values go through CDate using the current
    ''' culture's date format, so a value that cannot be parsed raises an exception here.
    ''' </summary>
    Private Function Existe_ExamenFecha(ByVal DT As DataTable, ByVal tipo_examen_buscar As TIPOEXAMENVAL, ByVal fecha As String) As Boolean
        For i As Short = 0 To DT.Rows.Count - 1

            If DT.Rows(i).Item("clave_tipo_examen") = tipo_examen_buscar AndAlso CDate(DT.Rows(i).Item("fecha_acta")) < CDate(fecha) Then
                Return True
            End If

        Next i

        Return False
    End Function

    ''' <summary>
    ''' Follows the same ranking and single-message flow as Verificar_Prioridad_TipoExamen, but a
    ''' higher-ranked exam only blocks the insert when its acta date is earlier than fecha.
    ''' Inserting ORDINARIO with fecha one day after an EXTRA acta date is refused; a fecha on or
    ''' before that date passes. Returns False on a conflict or when errore arrives True.
    ''' </summary>
    Private Function Verificar_Prioridad_FechaExamen(ByVal clave_unica As String, ByVal tipo_examen_insertar As TIPOEXAMENVAL, ByVal ciclo As String, ByVal periodo As String, ByVal clave_materia As String, ByVal carrera As String, ByVal plan As Short, ByVal fecha As String, ByVal generacion As Short, ByVal DT As DataTable, ByVal errore As Boolean) As Boolean

        If Not DT Is Nothing AndAlso DT.Rows.Count > 0 Then

            Select Case tipo_examen_insertar

                Case TIPOEXAMENVAL.ORDINARIO

                    If Existe_ExamenFecha(DT, TIPOEXAMENVAL.EXTRA, fecha) Then
                        MessageBox.Show("La Fecha de Acta registrada de EXTRAORDINARIO, es menor que la fecha a insertar", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        errore = True
                    ElseIf Existe_ExamenFecha(DT, TIPOEXAMENVAL.TITULO, fecha) Then
                        MessageBox.Show("La Fecha de Acta registrada de TÍTULO, es menor que la fecha a insertar", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        errore = True
                    ElseIf Existe_ExamenFecha(DT, TIPOEXAMENVAL.REGU, fecha) Then
                        MessageBox.Show("La Fecha de Acta registrada de REGULARIZACIÓN, es menor que la fecha a insertar", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        errore = True
                    ElseIf Existe_ExamenFecha(DT, TIPOEXAMENVAL.PASANTIA, fecha) Then
                        MessageBox.Show("La Fecha de Acta registrada de PASANTÍA, es menor que la fecha a insertar", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        errore = True
                    End If


                Case TIPOEXAMENVAL.EXTRA

                    If Existe_ExamenFecha(DT, TIPOEXAMENVAL.TITULO, fecha) Then
                        MessageBox.Show("La Fecha de Acta registrada de TÍTULO, es menor que la fecha a insertar", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        errore = True
                    ElseIf Existe_ExamenFecha(DT, TIPOEXAMENVAL.REGU, fecha) Then
                        MessageBox.Show("La Fecha de Acta registrada de REGULARIZACIÓN, es menor que la fecha a insertar", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        errore = True
                    ElseIf Existe_ExamenFecha(DT, TIPOEXAMENVAL.PASANTIA, fecha) Then
                        MessageBox.Show("La Fecha de Acta registrada de PASANTIA, es menor que la fecha a insertar", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        errore = True
                    End If


                Case TIPOEXAMENVAL.TITULO

                    If Existe_ExamenFecha(DT, TIPOEXAMENVAL.REGU, fecha) Then
                        MessageBox.Show("La Fecha de Acta registrada de REGULARIZACIÓN, es menor que la fecha a insertar", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        errore = True
                    ElseIf Existe_ExamenFecha(DT, TIPOEXAMENVAL.PASANTIA, fecha) Then
                        MessageBox.Show("La Fecha de Acta registrada de PASANTIA, es menor que la fecha a insertar", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        errore = True
                    End If

                ' REGU and PASANTIA have no date rule and return True unless errore was passed in
                ' True.
                Case TIPOEXAMENVAL.REGU

                Case TIPOEXAMENVAL.PASANTIA

            End Select
        End If

        If errore Then
            Return False
        End If

        Return True
    End Function

#End Region


    'AMBOS MISMA RUTINA
    Private Function Filtrar_DataTable(ByVal DT As DataTable, ByVal clave_materia As String) As DataRow()
        ' Returns the DataRows whose clave_materia_insertar matches. clave_materia is concatenated
        ' into the filter expression as given, without quotes, and DataTable.Select returns an
        ' empty array when nothing matches.
        Dim foundRows As DataRow() = DT.Select("clave_materia_insertar  = " & clave_materia)
        Return foundRows
    End Function

    ''' <summary>
    ''' Builds one grid row for a subject in a given cycle, period and group. Partial grades
    ''' (row_PAR) are merged first, then kardex grades (row_KAR), which must also match
    ''' rpe_profesor. Later matches overwrite grade cells, while the teacher name and rpe keep the
    ''' first value written. Returns Nothing when no row of either array matched, so callers can
    ''' skip the subject.
    ''' </summary>
    Private Function Crea_Renglones_Calificaciones(ByVal clave_materia As String, _
                                                    ByVal ciclo As String, ByVal periodo As String, ByVal clave_grupo As String, ByVal rpe_profesor As String, ByVal indice_columnas_examenes As Short, _
                                                                             ByVal dgv As DataGridView, ByVal materia_insertar As String, ByVal materia_revalidar As String, ByVal row_PAR() As DataRow, ByVal row_KAR() As DataRow, ByVal facultad As String) As DataGridViewRow

        Dim nuevo_renglon As New DataGridViewRow()
        ' CreateCells sizes the row to dgv's columns, so every cell index used below must exist in
        ' dgv or the assignment throws.
        nuevo_renglon.CreateCells(dgv)
        Dim bandera As Boolean = False

        'SI ROW_PAR NO ES NULO Y TRAE REGISTROS
        If Not row_PAR Is Nothing AndAlso row_PAR.Length > 0 Then

            'BUSCAMOS LAS CALIFICACIONES DE ESA MATERIA PARCIALES
            For i As Short = 0 To row_PAR.Length - 1

                ' Partial rows are matched on cycle, period and group only, not on teacher, unlike
                ' the kardex rows below.
                If row_PAR(i).Item("clave_ciclo_escolar") = ciclo AndAlso _
                    row_PAR(i).Item("periodo") = periodo AndAlso _
                    row_PAR(i).Item("clave_grupo") = clave_grupo Then

                    bandera = True

                    nuevo_renglon.Cells(0).Value = clave_materia
                    nuevo_renglon.Cells(1).Value = row_PAR(i).Item("materia_insertar")

                    ' Partials 1 through 6 go to cells 2 through 7 (partial n to cell n+1); any
                    ' other number writes no grade in this chain.
                    If row_PAR(i).Item("numero_parcial") = 1 Then
                        nuevo_renglon.Cells(2).Value = row_PAR(i).Item("calificacion")
                    ElseIf row_PAR(i).Item("numero_parcial") = 2 Then

                        nuevo_renglon.Cells(3).Value = row_PAR(i).Item("calificacion")
                    ElseIf row_PAR(i).Item("numero_parcial") = 3 Then

                        nuevo_renglon.Cells(4).Value = row_PAR(i).Item("calificacion")
                    ElseIf row_PAR(i).Item("numero_parcial") = 4 Then

                        nuevo_renglon.Cells(5).Value = row_PAR(i).Item("calificacion")
                    ElseIf row_PAR(i).Item("numero_parcial") = 5 Then

                        nuevo_renglon.Cells(6).Value = row_PAR(i).Item("calificacion")
                    ElseIf row_PAR(i).Item("numero_parcial") = 6 Then

                        nuevo_renglon.Cells(7).Value = row_PAR(i).Item("calificacion")
                    End If

                    ' Only for faculty "009": partial 9 goes to cell 8, partial 10 to cell 9 and
                    ' partial 11 to cell 11.
                    If facultad = "009" Then
                        If row_PAR(i).Item("numero_parcial") = 9 Then
                            nuevo_renglon.Cells(8).Value = row_PAR(i).Item("calificacion")
                        ElseIf row_PAR(i).Item("numero_parcial") = 10 Then
                            nuevo_renglon.Cells(9).Value = row_PAR(i).Item("calificacion")
                        ElseIf row_PAR(i).Item("numero_parcial") = 11 Then
                            nuevo_renglon.Cells(11).Value = row_PAR(i).Item("calificacion")
                        End If
                    End If

                    ' Trailing columns are offsets from indice_columnas_examenes. With an index of
                    ' 10, the cycle lands in cell 23, the period in 24, the rpe in 25, the group
                    ' in 26 and the partial modality in 28.
                    nuevo_renglon.Cells(indice_columnas_examenes + 11 + 2).Value = ciclo
                    nuevo_renglon.Cells(indice_columnas_examenes + 12 + 2).Value = periodo
                    ' Only the first rpe is kept. Here it comes from the parameter, and the kardex
                    ' loop fills it only when it is still empty.
                    If nuevo_renglon.Cells(indice_columnas_examenes + 13 + 2).Value Is Nothing Then
                        nuevo_renglon.Cells(indice_columnas_examenes + 13 + 2).Value = rpe_profesor
                    End If

                    nuevo_renglon.Cells(indice_columnas_examenes + 14 + 2).Value = clave_grupo
                    nuevo_renglon.Cells(indice_columnas_examenes + 16 + 2).Value = row_PAR(i).Item("id_tipo_modalidad")

                End If

            Next i

        End If

        'SI ROW_KAR NO ES NULO Y TRAE REGISTROS
        If Not row_KAR Is Nothing AndAlso row_KAR.Length > 0 Then

            'BUSCAMOS LAS CALIFICACIONES DE ESA MATERIA EN KARDEX
            For i As Short = 0 To row_KAR.Length - 1

                If row_KAR(i).Item("clave_ciclo_escolar") = ciclo AndAlso _
                    row_KAR(i).Item("periodo") = periodo AndAlso _
                    row_KAR(i).Item("clave_grupo") = clave_grupo AndAlso _
                    row_KAR(i).Item("rpe_profesor") = rpe_profesor Then

                    bandera = True

                    ' Overwrites the key set from the partial loop with the kardex row's own
                    ' subject key.
                    nuevo_renglon.Cells(0).Value = row_KAR(i).Item("clave_materia_insertar")
                    nuevo_renglon.Cells(1).Value = row_KAR(i).Item("materia_insertar")

                    ' Kardex exam types go into the exam block: ORDINARIO at index+5, EXTRA at +6
                    ' and TITULO at +7. REGU and PASANTIA rows set no grade but still fill the
                    ' shared columns.
                    If row_KAR(i).Item("clave_tipo_examen") = TIPOEXAMENVAL.ORDINARIO Then
                        nuevo_renglon.Cells(indice_columnas_examenes + 5).Value = row_KAR(i).Item("calificacion")
                    ElseIf row_KAR(i).Item("clave_tipo_examen") = TIPOEXAMENVAL.EXTRA Then
                        nuevo_renglon.Cells(indice_columnas_examenes + 6).Value = row_KAR(i).Item("calificacion")
                    ElseIf row_KAR(i).Item("clave_tipo_examen") = TIPOEXAMENVAL.TITULO Then
                        nuevo_renglon.Cells(indice_columnas_examenes + 7).Value = row_KAR(i).Item("calificacion")
                    End If

                    ' A non-null name is used, and a null one gets the placeholder. Either way, only the
                    ' first value is kept.
                    If Not row_KAR(i).Item("profesor") Is DBNull.Value Then
                        If nuevo_renglon.Cells(indice_columnas_examenes + 10 + 2).Value Is Nothing Then
                            nuevo_renglon.Cells(indice_columnas_examenes + 10 + 2).Value = row_KAR(i).Item("profesor")
                        End If
                    Else
                        If nuevo_renglon.Cells(indice_columnas_examenes + 10 + 2).Value Is Nothing Then
                            nuevo_renglon.Cells(indice_columnas_examenes + 10 + 2).Value = "TEMPORAL DESCONOCIDO"
                        End If
                    End If

                    ' Same offsets as the partial loop, except that the kardex modality goes to
                    ' +19 instead of +18, so both modalities can coexist in one row.
                    nuevo_renglon.Cells(indice_columnas_examenes + 11 + 2).Value = ciclo
                    nuevo_renglon.Cells(indice_columnas_examenes + 12 + 2).Value = periodo
                    If nuevo_renglon.Cells(indice_columnas_examenes + 13 + 2).Value Is Nothing Then
                        nuevo_renglon.Cells(indice_columnas_examenes + 13 + 2).Value = row_KAR(i).Item("rpe_profesor")
                    End If
                    nuevo_renglon.Cells(indice_columnas_examenes + 14 + 2).Value = clave_grupo
                    nuevo_renglon.Cells(indice_columnas_examenes + 17 + 2).Value = row_KAR(i).Item("id_tipo_modalidad")

                End If

            Next i

        End If

        ' bandera is set by a match in either loop; with no match at all, the half-built row is
        ' discarded.
        If bandera = False Then
            Return Nothing
        End If

        Return nuevo_renglon

    End Function

    Private Function Esta_Registro_Kardex(ByVal indice As Short, ByVal lista_materias_calif As Collection, ByVal foundRows_KAR As DataRow, ByRef indice_obj As Short, ByRef indice_clave_tipo_Examen As Short) As Boolean

        'BUSCAMOS EN LA COELCCION Y COMPARAMOS POR CICLO,PERIODO,TIPO EXAMEN


    End Function


    'REGRESA INDICE DE LA CLAVE DE EXAMEN----------------------------------
    Private Function Existe_Examen(ByVal indice As Short, ByVal obj As DataGridViewRow, ByVal foundRows_KAR As DataRow, ByRef indice_examen As Short) As Boolean

        'EXAMEN ORDINARIO
        If Not obj.Cells(indice + 5).Value Is Nothing Then
            ' Grid-row overload: returns True when the kardex row's exam type already has a value
            ' in obj's matching exam cell, from index+5 for ORDINARIO through +9 for PASANTIA.
            If foundRows_KAR("clave_tipo_examen") = TIPOEXAMENVAL.ORDINARIO Then
                Return True
            End If
        End If

        'EXAMEN EXTRAORDINARIO
        If Not obj.Cells(indice + 6).Value Is Nothing Then
            If foundRows_KAR("clave_tipo_examen") = TIPOEXAMENVAL.EXTRA Then
                Return True
            End If
        End If

        'EXAMEN TITULO
        If Not obj.Cells(indice + 7).Value Is Nothing Then
            If foundRows_KAR("clave_tipo_examen") = TIPOEXAMENVAL.TITULO Then
                Return True
            End If
        End If

        'EXAMEN REGULARIZACIÓN
        If Not obj.Cells(indice + 8).Value Is Nothing Then
            If foundRows_KAR("clave_tipo_examen") = TIPOEXAMENVAL.REGU Then
                ' For REGU and PASANTIA, a filled cell counts as a match only when
                ' mesregularizacion equals the value in cell index+15, so the same type in a
                ' different month is treated as not present.
                If foundRows_KAR("mesregularizacion") = obj.Cells(indice + 15).Value Then
                    Return True
                End If
            End If
        End If

        'EXAMEN PASANTIA
        If Not obj.Cells(indice + 9).Value Is Nothing Then
            If foundRows_KAR("clave_tipo_examen") = TIPOEXAMENVAL.PASANTIA Then
                If foundRows_KAR("mesregularizacion") = obj.Cells(indice + 15).Value Then
                    Return True
                End If
            End If
        End If

        ' Reached only when nothing matched. indice_examen receives the offset for the row's type,
        ' for example 6 for EXTRA, so the caller knows which cell to fill. On a True result it
        ' keeps the value passed in.
        indice_examen = Regresa_Indice_Examen(foundRows_KAR("clave_tipo_examen"))

        Return False
    End Function

    ''' <summary>
    ''' Maps an exam type to its offset in the exam column block, using the same offsets as
    ''' Existe_Examen and the row builders. An unknown type gives -1, which is not a usable cell
    ''' offset.
    ''' </summary>
    Private Function Regresa_Indice_Examen(ByVal clave_tipo_examen As Short) As Short
        Select Case clave_tipo_examen
            Case TIPOEXAMENVAL.ORDINARIO
                Return 5
            Case TIPOEXAMENVAL.EXTRA
                Return 6
            Case TIPOEXAMENVAL.TITULO
                Return 7
            Case TIPOEXAMENVAL.REGU
                Return 8
            Case TIPOEXAMENVAL.PASANTIA
                Return 9
            Case Else
                Return -1
        End Select
    End Function

    ''' <summary>
    ''' Builds a grid row for the CS case. For each row_EXA entry matching ciclo, periodo and
    ''' rpe_profesor, every kardex row with the same three values is copied in. Returns Nothing when
    ''' no such pairing exists.
    ''' </summary>
    Private Function Crea_Renglones_Calificaciones_CS(ByVal ciclo As String, ByVal periodo As String, ByVal rpe_profesor As String, ByVal indice_renglon_examenes As Short, _
                                                                             ByVal dgv As DataGridView, ByVal materia_insertar As String, ByVal materia_revalidar As String, _
                                                                             ByVal row_KAR() As DataRow, ByVal row_EXA() As DataRow) As DataGridViewRow

        Dim nuevo_renglon As New DataGridViewRow()
        nuevo_renglon.CreateCells(dgv)
        Dim bandera As Boolean = False

        If Not row_EXA Is Nothing AndAlso row_EXA.Length > 0 Then
            'BUSCAMOS LOS CICLOS, PERIODO Y PROFESOR DE LA CS EN KARDEX 
            For i As Short = 0 To row_EXA.Length - 1

                If row_EXA(i).Item("clave_ciclo_escolar") = ciclo AndAlso _
                    row_EXA(i).Item("periodo") = periodo AndAlso _
                    row_EXA(i).Item("rpe_profesor") = rpe_profesor Then

                    'COMO EXISTEN CICLOS, PERIODOS PROFESOR EN CS, BUSCAMOS ESA MATERIA EN KARDEX PARA COMPARAR
                    If Not row_KAR Is Nothing AndAlso row_KAR.Length > 0 Then
                        ' This inner loop reruns for each matching row_EXA entry and writes the
                        ' same values again, so duplicate row_EXA matches leave the resulting row
                        ' unchanged.
                        For y As Short = 0 To row_KAR.Length - 1

                            If row_KAR(y).Item("clave_ciclo_escolar") = ciclo AndAlso _
                               row_KAR(y).Item("periodo") = periodo AndAlso _
                               row_KAR(y).Item("rpe_profesor") = rpe_profesor Then

                                bandera = True

                                nuevo_renglon.Cells(0).Value = row_KAR(y).Item("clave_materia_insertar")
                                nuevo_renglon.Cells(1).Value = row_KAR(y).Item("materia_insertar")

                                'ORDINARIOS
                                If row_KAR(y).Item("clave_tipo_examen") = TIPOEXAMENVAL.ORDINARIO Then

                                    'EXTRAORDINARIOS
                                ElseIf row_KAR(y).Item("clave_tipo_examen") = TIPOEXAMENVAL.EXTRA Then

                                    'TITULO
                                ElseIf row_KAR(y).Item("clave_tipo_examen") = TIPOEXAMENVAL.TITULO Then
                                    nuevo_renglon.Cells(indice_renglon_examenes + 7).Value = row_KAR(y).Item("calificacion")

                                End If

                                ' The teacher name gets " ( CS )" appended. As in
                                ' Crea_Renglones_Calificaciones, the first value written is kept
                                ' and a null name becomes the placeholder.
                                If Not row_KAR(y).Item("profesor") Is DBNull.Value Then
                                    If nuevo_renglon.Cells(indice_renglon_examenes + 10 + 2).Value Is Nothing Then
                                        nuevo_renglon.Cells(indice_renglon_examenes + 10 + 2).Value = row_KAR(y).Item("profesor") & " ( CS )"
                                    End If
                                Else
                                    If nuevo_renglon.Cells(indice_renglon_examenes + 10 + 2).Value Is Nothing Then
                                        nuevo_renglon.Cells(indice_renglon_examenes + 10 + 2).Value = "TEMPORAL DESCONOCIDO"
                                    End If
                                End If

                                nuevo_renglon.Cells(indice_renglon_examenes + 11 + 2).Value = ciclo
                                nuevo_renglon.Cells(indice_renglon_examenes + 12 + 2).Value = periodo
                                If nuevo_renglon.Cells(indice_renglon_examenes + 13 + 2).Value Is Nothing Then
                                    nuevo_renglon.Cells(indice_renglon_examenes + 13 + 2).Value = row_KAR(y).Item("rpe_profesor")
                                End If
                                ' The group comes from the kardex row because this builder takes
                                ' no group parameter; the last matching row wins.
                                nuevo_renglon.Cells(indice_renglon_examenes + 14 + 2).Value = row_KAR(y).Item("clave_grupo")
                                nuevo_renglon.Cells(indice_renglon_examenes + 17 + 2).Value = row_KAR(y).Item("id_tipo_modalidad")

                            End If

                        Next y
                    End If

                End If

            Next i

        End If

        If bandera = False Then
            Return Nothing
        End If

        Return nuevo_renglon

    End Function

    Private Sub b_insertar_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles b_insertar.MouseLeave
        ' Restores the white background with blue text when the cursor leaves; MouseMove below
        ' inverts the two colors while hovering.
        DirectCast(sender, Button).BackColor = White
        DirectCast(sender, Button).ForeColor = Blue
    End Sub


    Private Sub b_insertar_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles b_insertar.MouseMove
        ' Fires on every mouse movement over the button and just sets the same hover colors again.
        DirectCast(sender, Button).BackColor = Blue
        DirectCast(sender, Button).ForeColor = White
    End Sub

    ''' <summary>
    ''' Runs the stored procedure Regresa_Claves_Ingles on conexion and returns its rows. It returns
    ''' Nothing when the result is empty or the call fails, and shows an error box on failure.
    ''' conexion must be closed on entry because Open is called here, and it is closed again on
    ''' every path.
    ''' </summary>
    Private Function Regresa_Claves_Ingles_BD(ByVal conexion As SqlClient.SqlConnection) As DataTable

        Dim DT As New DataTable
        Dim SDA As New SqlClient.SqlDataAdapter("Regresa_Claves_Ingles", conexion)
        SDA.SelectCommand.CommandType = CommandType.StoredProcedure

        Try

            conexion.Open()

            SDA.Fill(DT)

            ' Only a non-empty table is returned. An empty one falls through to the cleanup below
            ' and ends as Nothing.
            If Not DT Is Nothing AndAlso DT.Rows.Count > 0 Then

                If Not SDA Is Nothing Then
                    SDA.Dispose()
                    SDA = Nothing

                End If


                'OK
                conexion.Close()
                Return DT

            End If

        Catch ex As Exception
            ' The exception is not rethrown after the message, so callers see only the Nothing
            ' result.
            MessageBox.Show("Ocurrió un error al buscar el Calendario", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing

        End If
        If Not SDA Is Nothing Then
            SDA.Dispose()
            SDA = Nothing

        End If

        ' Closes a connection left open after an empty result or an exception raised after Open
        ' succeeded.
        If conexion.State = ConnectionState.Open Then
            conexion.Close()

        End If
        Return Nothing

    End Function


    ''' <summary>
    ''' Stores column 0 of the selected DataRowView in idElectivaLibre when an item is selected, its
    ''' column 1 is not "Elegir" and its column 0 is not 0; otherwise it resets idElectivaLibre to
    ''' 0. For example, a row with values 3 and any label other than "Elegir" gives 3. The items are
    ''' read as DataRowView rows, so the combo must be bound to a table.
    ''' </summary>
    Private Sub cbTipoModalidad_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbTipoModalidad.SelectedIndexChanged

        If DirectCast(sender, ComboBox).SelectedIndex <> -1 AndAlso _
            DirectCast(sender, ComboBox).SelectedItem(1).ToString <> "Elegir" AndAlso _
            DirectCast(sender, ComboBox).SelectedItem(0).ToString <> 0 Then

            idElectivaLibre = DirectCast(Me.cbTipoModalidad.Items(cbTipoModalidad.SelectedIndex), DataRowView).Row(0)

        Else
            idElectivaLibre = 0
        End If

    End Sub

End Class
