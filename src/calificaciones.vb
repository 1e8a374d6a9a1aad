' Builds grid rows that show one subject's grades from a DataSet whose table 0 holds partial-exam
' grades and table 1 holds kardex records. Crea_lista_materias_calificaciones walks both tables.
' For each subject, cycle and period not yet in its Collection (and, for kardex records, each
' teacher RPE too), it asks one of three row builders for a DataGridViewRow whose cells come from
' the target grid's columns. Every builder and lookup finds its cells through Busca_IndiceColumna,
' which places the fixed columns after a variable number of partial columns. Callers must
' therefore pass the same parcialesxmateria the grid was built with. Existe_Materia_Lista checks a
' finished list by subject key, and two small structures carry revalidated-subject data.
Imports ComunesCalif.Validacion
Imports calificaciones = Compartida.Calificaciones
Imports Valida_Datos_Calificaciones.validar_calificaciones
Imports califica = Calcular_No_Oportunidad.clsCalifica
Module Calificaciones

    'Crea_lista_materias_calificaciones: Crea una lista de las materias de parciales y kardex que existen en el dataset de entrada

    Friend Function Crea_lista_materias_calificaciones(ByVal clave_materia As String, ByVal dataset_calificaciones_ins As DataSet, ByVal dv_calificaciones As DataGridView, ByVal modificar_kardex As Boolean, ByVal parcialesxmateria As Int16) As Collection
        ' Table 0 is processed before table 1. A subject/cycle/period with partial grades
        ' therefore gets its row from the partials builder, which also pulls teacher, RPE and
        ' final grade from table 1. The later kardex pass adds another row only when no existing
        ' row has the same key and the same teacher RPE.
        Dim renglon As DataGridViewRow
        Crea_lista_materias_calificaciones = New Collection
        ' Receives each lookup result; the code tests it only against -1 (not found), never as a
        ' position.
        Dim indice As Int16 = -1
        Dim i As Int16
        'Inserta todas las materias de parciales que tenga el dataset de entrada
        If Not dataset_calificaciones_ins Is Nothing Then
            ' Example: with three table-0 rows for this subject in the same cycle and period, only
            ' the first creates a row, because the lookup finds that row for the other two. The
            ' builder has already merged all three rows' partial grades into it.
            For i = 0 To dataset_calificaciones_ins.Tables(0).Rows.Count() - 1
                If (dataset_calificaciones_ins.Tables(0).Rows(i).Item("clave_materia") = clave_materia) Then
                    indice = Busca_materia_lista_calificaciones_parciales(Crea_lista_materias_calificaciones, clave_materia, dataset_calificaciones_ins.Tables(0).Rows(i).Item("clave_ciclo_escolar"), dataset_calificaciones_ins.Tables(0).Rows(i).Item("periodo"), parcialesxmateria)
                    If indice = -1 Then
                        ' The builder rescans the whole of table 0 for this key, so the row index
                        ' i passed in does not limit which source rows it reads.
                        renglon = Crea_Renglon_calificaciones_AlumnosParciales(i, clave_materia, dataset_calificaciones_ins.Tables(0).Rows(i).Item("clave_ciclo_escolar"), dataset_calificaciones_ins.Tables(0).Rows(i).Item("periodo"), dv_calificaciones, dataset_calificaciones_ins, parcialesxmateria)
                        Call Crea_lista_materias_calificaciones.Add(renglon)
                    End If
                End If
            Next
        End If
        ' Guards the kardex pass, which reads Tables(1) with no check of its own; with no dataset
        ' the Collection is returned empty.
        If dataset_calificaciones_ins Is Nothing Then Exit Function
        'Inserta todas las materias de kardex que tenga el dataset de entrada
        For i = 0 To dataset_calificaciones_ins.Tables(1).Rows.Count() - 1
            If (dataset_calificaciones_ins.Tables(1).Rows(i).Item("clave_materia") = clave_materia) Then
                ' The lookup compares subject, cycle, period and RPE but not mesregularizacion.
                ' When modificar_kardex is set, a second record that differs only by month finds
                ' the first one's row and gets no row of its own.
                indice = Busca_materia_lista_calificaciones_kardex(Crea_lista_materias_calificaciones, clave_materia, dataset_calificaciones_ins.Tables(1).Rows(i).Item("clave_ciclo_escolar"), dataset_calificaciones_ins.Tables(1).Rows(i).Item("periodo"), dataset_calificaciones_ins.Tables(1).Rows(i).Item("rpe_profesor"), parcialesxmateria)
                If indice = -1 Then
                    ' modificar_kardex selects kardex2, which also matches on teacher RPE and
                    ' regularization month and fills the date and modality cells. The plain
                    ' builder matches on subject, cycle and period only.
                    If modificar_kardex = False Then
                        renglon = Crea_Renglon_calificaciones_kardex(i, clave_materia, dataset_calificaciones_ins.Tables(1).Rows(i).Item("clave_ciclo_escolar"), dataset_calificaciones_ins.Tables(1).Rows(i).Item("periodo"), dv_calificaciones, dataset_calificaciones_ins, parcialesxmateria)
                    Else
                        renglon = Crea_Renglon_calificaciones_kardex2(i, clave_materia, dataset_calificaciones_ins.Tables(1).Rows(i).Item("clave_ciclo_escolar"), dataset_calificaciones_ins.Tables(1).Rows(i).Item("periodo"), dv_calificaciones, dataset_calificaciones_ins, parcialesxmateria, dataset_calificaciones_ins.Tables(1).Rows(i).Item("rpe_profesor"), dataset_calificaciones_ins.Tables(1).Rows(i).Item("mesregularizacion"))
                    End If
                    ' kardex2 returns Nothing when the grid has no columns, so in that case
                    ' nothing is added instead of an empty row.
                    If Not renglon Is Nothing Then
                        Call Crea_lista_materias_calificaciones.Add(renglon)
                    End If

                End If
            End If
        Next
    End Function


    'Crea_Renglon_calificaciones_AlumnosParciales: Función que devuelve un renglón con las calificaciones provenientes de parciales. si no existe alguna calificación, la inserta en el renglón
    Private Function Crea_Renglon_calificaciones_AlumnosParciales(ByVal indice As Int16, ByVal clave_materia As Int32, ByVal ciclo As String, ByVal periodo As String, ByVal dv_calificaciones As DataGridView, ByVal dataset_calificaciones_ins As DataSet, ByVal parcialesxmateria As Int16) As DataGridViewRow
        ' CreateCells sizes the row from dv_calificaciones, so the grid must already have the
        ' partial and fixed columns that Busca_IndiceColumna addresses.
        Crea_Renglon_calificaciones_AlumnosParciales = New DataGridViewRow
        Crea_Renglon_calificaciones_AlumnosParciales.CreateCells(dv_calificaciones)
        Dim rpe_profesor As String = ""

        'Inicializa las calificaciones por parcial
        Dim i As Int16

        ' Every table-0 row for the same subject, cycle and period is merged into this one row,
        ' and each source row contributes at most one partial grade.
        For i = 0 To dataset_calificaciones_ins.Tables(0).Rows.Count() - 1
            If dataset_calificaciones_ins.Tables(0).Rows(i).Item("clave_materia") = clave_materia AndAlso dataset_calificaciones_ins.Tables(0).Rows(i).Item("clave_ciclo_escolar") = ciclo AndAlso dataset_calificaciones_ins.Tables(0).Rows(i).Item("periodo") = periodo Then
                Crea_Renglon_calificaciones_AlumnosParciales.Cells(0).Value = CStr(dataset_calificaciones_ins.Tables(0).Rows(i).Item("clave_materia"))
                Crea_Renglon_calificaciones_AlumnosParciales.Cells(1).Value = CStr(dataset_calificaciones_ins.Tables(0).Rows(i).Item("materia"))
                Crea_Renglon_calificaciones_AlumnosParciales.Cells(Busca_IndiceColumna(parcialesxmateria, COL.ciclo)).Value = CStr(dataset_calificaciones_ins.Tables(0).Rows(i).Item("clave_ciclo_escolar"))
                Crea_Renglon_calificaciones_AlumnosParciales.Cells(Busca_IndiceColumna(parcialesxmateria, COL.periodo)).Value = CStr(dataset_calificaciones_ins.Tables(0).Rows(i).Item("periodo"))


                ' Only the first partial that is not "-" is copied, checked from parcial1 to
                ' parcial6, into fixed cells 2 to 7. Example: a source row with parcial1 "-",
                ' parcial2 "8" and parcial3 "9" fills cell 3 only. Two source rows with a grade in
                ' the same partial both write cell 3, and the later one stays.
                If CStr(dataset_calificaciones_ins.Tables(0).Rows(i).Item("parcial1")) <> "-" Then
                    Crea_Renglon_calificaciones_AlumnosParciales.Cells(2).Value = CStr(dataset_calificaciones_ins.Tables(0).Rows(i).Item("parcial1"))
                ElseIf CStr(dataset_calificaciones_ins.Tables(0).Rows(i).Item("parcial2")) <> "-" Then
                    Crea_Renglon_calificaciones_AlumnosParciales.Cells(3).Value = CStr(dataset_calificaciones_ins.Tables(0).Rows(i).Item("parcial2"))
                ElseIf CStr(dataset_calificaciones_ins.Tables(0).Rows(i).Item("parcial3")) <> "-" Then
                    Crea_Renglon_calificaciones_AlumnosParciales.Cells(4).Value = CStr(dataset_calificaciones_ins.Tables(0).Rows(i).Item("parcial3"))
                ElseIf CStr(dataset_calificaciones_ins.Tables(0).Rows(i).Item("parcial4")) <> "-" Then
                    Crea_Renglon_calificaciones_AlumnosParciales.Cells(5).Value = CStr(dataset_calificaciones_ins.Tables(0).Rows(i).Item("parcial4"))
                ElseIf CStr(dataset_calificaciones_ins.Tables(0).Rows(i).Item("parcial5")) <> "-" Then
                    Crea_Renglon_calificaciones_AlumnosParciales.Cells(6).Value = CStr(dataset_calificaciones_ins.Tables(0).Rows(i).Item("parcial5"))
                ElseIf CStr(dataset_calificaciones_ins.Tables(0).Rows(i).Item("parcial6")) <> "-" Then
                    Crea_Renglon_calificaciones_AlumnosParciales.Cells(7).Value = CStr(dataset_calificaciones_ins.Tables(0).Rows(i).Item("parcial6"))
                End If

            End If
        Next

        'busca el profesor que impartio la materia
        For i = 0 To dataset_calificaciones_ins.Tables(1).Rows.Count - 1
            ' Second pass over table 1 for the same key. Teacher, RPE and ordinario are written
            ' only while their cells are empty, so the first matching kardex row wins. The key
            ' cells and the other grade columns take the last matching row's values.
            If dataset_calificaciones_ins.Tables(1).Rows(i).Item("clave_materia") = clave_materia AndAlso dataset_calificaciones_ins.Tables(1).Rows(i).Item("clave_ciclo_escolar") = ciclo AndAlso dataset_calificaciones_ins.Tables(1).Rows(i).Item("periodo") = periodo Then

                ' A DBNull teacher name is shown as the literal "TEMPORAL DESCONOCIDO". It also
                ' fills the cell, so a named teacher on a later matching row no longer replaces
                ' it.
                If dataset_calificaciones_ins.Tables(1).Rows(i).Item("profesor") IsNot DBNull.Value Then
                    If Crea_Renglon_calificaciones_AlumnosParciales.Cells(Busca_IndiceColumna(parcialesxmateria, COL.profesor)).Value Is Nothing Then
                        Crea_Renglon_calificaciones_AlumnosParciales.Cells(Busca_IndiceColumna(parcialesxmateria, COL.profesor)).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("profesor"))
                    End If
                Else
                    If Crea_Renglon_calificaciones_AlumnosParciales.Cells(Busca_IndiceColumna(parcialesxmateria, COL.profesor)).Value Is Nothing Then
                        Crea_Renglon_calificaciones_AlumnosParciales.Cells(Busca_IndiceColumna(parcialesxmateria, COL.profesor)).Value = "TEMPORAL DESCONOCIDO"
                    End If
                End If

                ' Subject key, name, cycle and period are overwritten with table 1's values, so
                ' the subject name shown comes from the kardex record whenever one matches.
                Crea_Renglon_calificaciones_AlumnosParciales.Cells(0).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("clave_materia"))
                Crea_Renglon_calificaciones_AlumnosParciales.Cells(1).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("materia"))
                Crea_Renglon_calificaciones_AlumnosParciales.Cells(Busca_IndiceColumna(parcialesxmateria, COL.ciclo)).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("clave_ciclo_escolar"))
                Crea_Renglon_calificaciones_AlumnosParciales.Cells(Busca_IndiceColumna(parcialesxmateria, COL.periodo)).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("periodo"))
                ' The RPE cell filled here is what Busca_materia_lista_calificaciones_kardex later
                ' reads to decide whether a kardex record already has a row.
                If Crea_Renglon_calificaciones_AlumnosParciales.Cells(Busca_IndiceColumna(parcialesxmateria, COL.rpe)).Value Is Nothing Then
                    rpe_profesor = dataset_calificaciones_ins.Tables(1).Rows(i).Item("rpe_profesor")
                    Crea_Renglon_calificaciones_AlumnosParciales.Cells(Busca_IndiceColumna(parcialesxmateria, COL.rpe)).Value = rpe_profesor
                End If


                ' Grade precedence is ordinario, extraordinario, titulo, regularizacion,
                ' examen_pasantia, and only the first value that is not "-" is considered. If
                ' ordinario has a value but its cell is already filled, the ElseIf chain stops
                ' there and no other grade is written for that record.
                If CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("ordinario")) <> "-" Then
                    If Crea_Renglon_calificaciones_AlumnosParciales.Cells(Busca_IndiceColumna(parcialesxmateria, COL.ordinario)).Value Is Nothing Then
                        Crea_Renglon_calificaciones_AlumnosParciales.Cells(Busca_IndiceColumna(parcialesxmateria, COL.ordinario)).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("ordinario"))
                    End If
                ElseIf CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("extraordinario")) <> "-" Then
                    Crea_Renglon_calificaciones_AlumnosParciales.Cells(Busca_IndiceColumna(parcialesxmateria, COL.extraordinario)).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("extraordinario"))
                ElseIf CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("titulo")) <> "-" Then
                    Crea_Renglon_calificaciones_AlumnosParciales.Cells(Busca_IndiceColumna(parcialesxmateria, COL.titulo)).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("titulo"))
                ElseIf CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("regularizacion")) <> "-" Then
                    Crea_Renglon_calificaciones_AlumnosParciales.Cells(Busca_IndiceColumna(parcialesxmateria, COL.regularizacion)).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("regularizacion"))
                ElseIf CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("examen_pasantia")) <> "-" Then
                    Crea_Renglon_calificaciones_AlumnosParciales.Cells(Busca_IndiceColumna(parcialesxmateria, COL.pasantia)).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("examen_pasantia"))
                End If

            End If
        Next

    End Function

    'Crea_Renglon_calificaciones_kardex: Funcion básica para el despliegue de calificaciones provenientes del kardex del alumno 
    'Para esta función, el dataset solo tendrá las calificaciones que se van a desplegar, por lo tanto, las operaciones se realizan sin más validación 
    Private Function Crea_Renglon_calificaciones_kardex(ByVal indice As Int16, ByVal clave_materia As Int32, ByVal ciclo As String, ByVal periodo As String, ByVal dv_calificaciones As DataGridView, ByVal dataset_calificaciones_ins As DataSet, ByVal parcialesxmateria As Int16) As DataGridViewRow
        ' Every table-1 row with the same subject, cycle and period writes the same cells with no
        ' empty-cell checks, so the last matching record's teacher, RPE and key values remain.
        ' Grade cells of different types from different records can coexist.
        Crea_Renglon_calificaciones_kardex = New DataGridViewRow
        Crea_Renglon_calificaciones_kardex.CreateCells(dv_calificaciones)
        Dim i As Int16
        For i = 0 To dataset_calificaciones_ins.Tables(1).Rows.Count() - 1
            If dataset_calificaciones_ins.Tables(1).Rows(i).Item("clave_materia") = clave_materia AndAlso dataset_calificaciones_ins.Tables(1).Rows(i).Item("clave_ciclo_escolar") = ciclo AndAlso dataset_calificaciones_ins.Tables(1).Rows(i).Item("periodo") = periodo Then
                Crea_Renglon_calificaciones_kardex.Cells(0).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("clave_materia"))
                Crea_Renglon_calificaciones_kardex.Cells(1).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("materia"))
                Crea_Renglon_calificaciones_kardex.Cells(Busca_IndiceColumna(parcialesxmateria, COL.ciclo)).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("clave_ciclo_escolar"))
                Crea_Renglon_calificaciones_kardex.Cells(Busca_IndiceColumna(parcialesxmateria, COL.periodo)).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("periodo"))
                ' A DBNull teacher becomes "TEMPORAL DESCONOCIDO", as in the partials builder.
                If Not dataset_calificaciones_ins.Tables(1).Rows(i).Item("profesor") Is DBNull.Value Then
                    Crea_Renglon_calificaciones_kardex.Cells(Busca_IndiceColumna(parcialesxmateria, COL.profesor)).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("profesor"))
                Else
                    Crea_Renglon_calificaciones_kardex.Cells(Busca_IndiceColumna(parcialesxmateria, COL.profesor)).Value = "TEMPORAL DESCONOCIDO"
                End If
                Crea_Renglon_calificaciones_kardex.Cells(Busca_IndiceColumna(parcialesxmateria, COL.rpe)).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("rpe_profesor"))
                ' Same grade precedence as the partials builder: the first of ordinario,
                ' extraordinario, titulo, regularizacion and examen_pasantia that is not "-".
                If CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("ordinario")) <> "-" Then
                    Crea_Renglon_calificaciones_kardex.Cells(Busca_IndiceColumna(parcialesxmateria, COL.ordinario)).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("ordinario"))
                ElseIf CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("extraordinario")) <> "-" Then
                    Crea_Renglon_calificaciones_kardex.Cells(Busca_IndiceColumna(parcialesxmateria, COL.extraordinario)).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("extraordinario"))
                ElseIf CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("titulo")) <> "-" Then
                    Crea_Renglon_calificaciones_kardex.Cells(Busca_IndiceColumna(parcialesxmateria, COL.titulo)).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("titulo"))
                ElseIf CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("regularizacion")) <> "-" Then
                    Crea_Renglon_calificaciones_kardex.Cells(Busca_IndiceColumna(parcialesxmateria, COL.regularizacion)).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("regularizacion"))
                ElseIf CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("examen_pasantia")) <> "-" Then
                    Crea_Renglon_calificaciones_kardex.Cells(Busca_IndiceColumna(parcialesxmateria, COL.pasantia)).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("examen_pasantia"))
                End If
            End If
        Next
    End Function

    Private Function Crea_Renglon_calificaciones_kardex2(ByVal indice As Int16, ByVal clave_materia As Int32, ByVal ciclo As String, ByVal periodo As String, ByVal dv_calificaciones As DataGridView, ByVal dataset_calificaciones_ins As DataSet, ByVal parcialesxmateria As Int16, ByVal rpe_profesor As String, ByVal mes As Int16) As DataGridViewRow
        ' Matches table-1 rows on subject, cycle, period, teacher RPE and regularization month, so
        ' records of the same subject with a different teacher or month stay apart. It also fills
        ' the act date and modality cells that the other builders leave empty.
        Crea_Renglon_calificaciones_kardex2 = New DataGridViewRow
        Dim i As Int16

        ' An empty grid gives the row no cells to index, so Nothing is returned and
        ' Crea_lista_materias_calificaciones skips it.
        If (dv_calificaciones.ColumnCount > 0) Then
            Crea_Renglon_calificaciones_kardex2.CreateCells(dv_calificaciones)
            For i = 0 To dataset_calificaciones_ins.Tables(1).Rows.Count() - 1
                ' rpe_profesor and mes come from the kardex record that triggered this row, so
                ' that record always matches at least once here.
                If dataset_calificaciones_ins.Tables(1).Rows(i).Item("clave_materia") = clave_materia AndAlso dataset_calificaciones_ins.Tables(1).Rows(i).Item("clave_ciclo_escolar") = ciclo AndAlso dataset_calificaciones_ins.Tables(1).Rows(i).Item("periodo") = periodo AndAlso dataset_calificaciones_ins.Tables(1).Rows(i).Item("rpe_profesor") = rpe_profesor AndAlso dataset_calificaciones_ins.Tables(1).Rows(i).Item("mesregularizacion") = mes Then
                    Crea_Renglon_calificaciones_kardex2.Cells(0).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("clave_materia"))
                    Crea_Renglon_calificaciones_kardex2.Cells(1).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("materia"))
                    Crea_Renglon_calificaciones_kardex2.Cells(Busca_IndiceColumna(parcialesxmateria, COL.ciclo)).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("clave_ciclo_escolar"))
                    Crea_Renglon_calificaciones_kardex2.Cells(Busca_IndiceColumna(parcialesxmateria, COL.periodo)).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("periodo"))
                    If Not dataset_calificaciones_ins.Tables(1).Rows(i).Item("profesor") Is DBNull.Value Then
                        Crea_Renglon_calificaciones_kardex2.Cells(Busca_IndiceColumna(parcialesxmateria, COL.profesor)).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("profesor"))
                    Else
                        Crea_Renglon_calificaciones_kardex2.Cells(Busca_IndiceColumna(parcialesxmateria, COL.profesor)).Value = "TEMPORAL DESCONOCIDO"
                    End If
                    Crea_Renglon_calificaciones_kardex2.Cells(Busca_IndiceColumna(parcialesxmateria, COL.rpe)).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("rpe_profesor"))
                    If CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("ordinario")) <> "-" Then
                        Crea_Renglon_calificaciones_kardex2.Cells(Busca_IndiceColumna(parcialesxmateria, COL.ordinario)).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("ordinario"))
                    ElseIf CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("extraordinario")) <> "-" Then
                        Crea_Renglon_calificaciones_kardex2.Cells(Busca_IndiceColumna(parcialesxmateria, COL.extraordinario)).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("extraordinario"))
                    ElseIf CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("titulo")) <> "-" Then
                        Crea_Renglon_calificaciones_kardex2.Cells(Busca_IndiceColumna(parcialesxmateria, COL.titulo)).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("titulo"))
                    ElseIf CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("regularizacion")) <> "-" Then
                        Crea_Renglon_calificaciones_kardex2.Cells(Busca_IndiceColumna(parcialesxmateria, COL.regularizacion)).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("regularizacion"))
                    ElseIf CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("examen_pasantia")) <> "-" Then
                        Crea_Renglon_calificaciones_kardex2.Cells(Busca_IndiceColumna(parcialesxmateria, COL.pasantia)).Value = CStr(dataset_calificaciones_ins.Tables(1).Rows(i).Item("examen_pasantia"))
                    End If

                    'Nuevos campos de la captura de calificaciones
                    'La fecha del acta
                    If Not dataset_calificaciones_ins.Tables(1).Rows(i).Item("fecha_acta") Is Nothing AndAlso Not dataset_calificaciones_ins.Tables(1).Rows(i).Item("fecha_acta") Is DBNull.Value Then
                        ' The act date is stored as the column's own object rather than through
                        ' CStr, unlike the text cells above.
                        Crea_Renglon_calificaciones_kardex2.Cells(Busca_IndiceColumna(parcialesxmateria, COL.fecha)).Value = dataset_calificaciones_ins.Tables(1).Rows(i).Item("fecha_acta")
                    End If
                    'La modalidad de certificación de la materia
                    If Not dataset_calificaciones_ins.Tables(1).Rows(i).Item("id_tipo_modalidad") Is Nothing AndAlso Not dataset_calificaciones_ins.Tables(1).Rows(i).Item("id_tipo_modalidad") Is DBNull.Value Then
                        ' Any exception while assigning the modality value is caught and ignored.
                        ' The modality cell keeps its previous value, and the rest of the row is
                        ' still returned.
                        Try
                            Crea_Renglon_calificaciones_kardex2.Cells(Busca_IndiceColumna(parcialesxmateria, COL.modalidad)).Value = dataset_calificaciones_ins.Tables(1).Rows(i).Item("id_tipo_modalidad")
                        Catch ex As Exception

                        End Try
                    End If



                End If
            Next
            Return Crea_Renglon_calificaciones_kardex2
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Logical columns that follow the partial columns. Busca_IndiceColumna adds an offset equal to
    ''' each member's declared position, 0 for ordinario up to 10 for modalidad, so the enum order
    ''' and that Select Case describe the same layout.
    ''' </summary>
    Enum COL
        ordinario
        extraordinario
        titulo
        regularizacion
        pasantia
        profesor
        ciclo
        periodo
        rpe
        fecha
        modalidad
    End Enum
    ''' <summary>
    ''' Returns the zero-based position of the first row whose subject, cycle and period match, or
    ''' -1 when none does. The result starts at 0 and grows by one per non-matching row, and Exit
    ''' Function returns its current value. Example: a match on the third row returns 2, and an
    ''' empty or Nothing collection returns -1.
    ''' </summary>
    Private Function Busca_materia_lista_calificaciones_parciales(ByVal lmaterias_calif As Collection, ByVal clave_materia As String, ByVal ciclo As String, ByVal periodo As String, ByVal parcialesxmateria As Int16) As Int16
        Dim renglon As DataGridViewRow
        Busca_materia_lista_calificaciones_parciales = 0
        If Not lmaterias_calif Is Nothing Then
            For Each renglon In lmaterias_calif
                ' Both the stored subject key and the parameter go through CInt, so a non-numeric
                ' key raises an InvalidCastException instead of failing the match.
                If CInt(renglon.Cells(0).Value) = CInt(clave_materia) AndAlso CStr(renglon.Cells(Busca_IndiceColumna(parcialesxmateria, COL.ciclo)).Value) = ciclo AndAlso CStr(renglon.Cells(Busca_IndiceColumna(parcialesxmateria, COL.periodo)).Value) = periodo Then
                    Exit Function
                End If
                Busca_materia_lista_calificaciones_parciales = Busca_materia_lista_calificaciones_parciales + 1
            Next
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Works like the partials lookup, but also requires the RPE cell to equal rpe_profesor. The
    ''' cell goes through CInt, so an empty RPE cell reads as 0. Example: with rows A, B, C, a match
    ''' on B returns 1 and no match returns -1.
    ''' </summary>
    Private Function Busca_materia_lista_calificaciones_kardex(ByVal lmaterias_calif As Collection, ByVal clave_materia As String, ByVal ciclo As String, ByVal periodo As String, ByVal rpe_profesor As String, ByVal parcialesxmateria As Int16) As Int16
        Dim renglon As DataGridViewRow
        Busca_materia_lista_calificaciones_kardex = 0
        If Not lmaterias_calif Is Nothing Then
            For Each renglon In lmaterias_calif
                If CInt(renglon.Cells(0).Value) = CInt(clave_materia) AndAlso CStr(renglon.Cells(Busca_IndiceColumna(parcialesxmateria, COL.ciclo)).Value) = ciclo AndAlso CStr(renglon.Cells(Busca_IndiceColumna(parcialesxmateria, COL.periodo)).Value) = periodo AndAlso CInt(renglon.Cells(Busca_IndiceColumna(parcialesxmateria, COL.rpe)).Value) = rpe_profesor Then
                    Exit Function
                End If
                Busca_materia_lista_calificaciones_kardex = Busca_materia_lista_calificaciones_kardex + 1
            Next
        End If
        Return -1
    End Function

    'Existe_Materia_Lista: Funcion que informa si existe o no la materia en la lista
    Friend Function Existe_Materia_Lista(ByVal lista_materias_calif As Collection, ByVal clave_materia As String) As Boolean
        ' Compares only cell 0, the subject key, so a row for that subject in any cycle or period
        ' counts as present. A Nothing or empty collection returns False.
        Dim renglon As DataGridViewRow
        If Not lista_materias_calif Is Nothing AndAlso lista_materias_calif.Count > 0 Then
            For Each renglon In lista_materias_calif
                If renglon.Cells(0).Value = clave_materia Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Column layout: 0 is the subject key, 1 the subject name, then parcialesxmateria partial
    ''' columns, then the COL columns in enum order. The loop computes 2 + parcialesxmateria, and a
    ''' zero or negative count leaves 2.
    ''' </summary>
    Private Function Busca_IndiceColumna(ByVal parcialesxmateria As Int16, ByVal columna As COL) As Int16
        Dim i As Int16
        Busca_IndiceColumna = 2
        For i = 1 To parcialesxmateria
            Busca_IndiceColumna = Busca_IndiceColumna + 1
        Next

        ' Example with 6 partials: the base is 8, so ordinario is column 8, pasantia 12, profesor
        ' 13, ciclo 14, periodo 15, rpe 16, fecha 17 and modalidad 18.
        Select Case columna
            Case COL.ordinario
                Return Busca_IndiceColumna + 0
            Case COL.extraordinario
                Return Busca_IndiceColumna + 1
            Case COL.titulo
                Return Busca_IndiceColumna + 2
            Case COL.regularizacion
                Return Busca_IndiceColumna + 3
            Case COL.pasantia
                Return Busca_IndiceColumna + 4
            Case COL.profesor
                Return Busca_IndiceColumna + 5
            Case COL.ciclo
                Return Busca_IndiceColumna + 6
            Case COL.periodo
                Return Busca_IndiceColumna + 7
            Case COL.rpe
                Return Busca_IndiceColumna + 8
            Case COL.fecha
                Return Busca_IndiceColumna + 9
            Case COL.modalidad
                Return Busca_IndiceColumna + 10
            ' Reached only for values outside the declared members, which get the same index as
            ' ordinario.
            Case Else
                Return Busca_IndiceColumna
        End Select

    End Function

    ''' <summary>
    ''' Holds a revalidated subject key, the key of the subject actually taken, and career and
    ''' study-plan keys. The two subject keys arrive as Int32 and are kept as strings by implicit
    ''' conversion. The fields are private and set only by the constructor, so the Regresa_ getters
    ''' are read-only, and a default instance returns Nothing from each.
    ''' </summary>
    Friend Structure MAT_REVALIDADA
        Private mrevalidada As String
        Private mllevada As String
        Private carrera As String
        Private plan_estudio As String
        Friend Sub New(ByVal materia_rev As Int32, ByVal materia_llev As Int32, ByVal cve_carrera As String, ByVal cve_plan_estudio As String)
            mrevalidada = materia_rev
            mllevada = materia_llev
            carrera = cve_carrera
            plan_estudio = cve_plan_estudio
        End Sub
        Friend Function Regresa_Carrera() As String
            Return carrera
        End Function
        Friend Function Regresa_PlanEstudio() As String
            Return plan_estudio
        End Function
        Friend Function Regresa_Mllevada() As String
            Return mllevada
        End Function
        Friend Function Regresa_MRevalidada() As String
            Return mrevalidada
        End Function
    End Structure

    ''' <summary>
    ''' Key/name pair with public, writable fields and no checks on either value.
    ''' </summary>
    Friend Structure materias_revalidadas_tmp
        Public clave As String
        Public nombre As String
        Public Sub New(ByVal str_clave As String, ByVal str_nombre As String)
            clave = str_clave
            nombre = str_nombre
        End Sub
    End Structure




End Module
