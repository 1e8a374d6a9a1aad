' Partial form code that fills three combo boxes with a leading "[Selecciona]" row, validates a
' grade, writes it to the kardex, then mirrors it in the grades grid and the student's
' observations. The insert button runs the checks one after another; any failure ends the handler
' before a write. A successful insert feeds InsertarNuevoRegistroEnDGV, which rebinds the grid,
' hides empty columns and resizes the visible ones by content width. The code shares form fields
' throughout: clave_unica, cve_materia, carrera, plan_estudios, generacion, the sqlconexion
' connection, DTCampos and dv_calificaciones. The combo fillers must run on combos already bound
' to a BindingSource over a DataSet.
Imports System.Data.SqlClient
Imports ComunesCalif.Comunes
Imports Compartida

Partial Public Class FInsertaKardexDirecto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds a value-0 "[Selecciona]" row to the first table of the combo's DataSet and selects
    ''' index 0. When FiltrarTiposDeExamenDisponible returns True, the filter also hides exam types
    ''' 2 and 3. The added row passes that filter because its value is 0.
    ''' </summary>
    Private Sub Agregar_Datos_TextBox_Tipo_Examen(ByRef combo_box As ComboBox, ByVal taller As Boolean, ByVal aceptaLiterales As Boolean)
        Dim bs As BindingSource = Nothing

        bs = combo_box.DataSource

        ' The filter is set on the BindingSource before the extra row is added. It therefore
        ' applies to every row, including the one inserted below.
        If FiltrarTiposDeExamenDisponible() = True Then
            bs.Filter = "clave_tipo_examen not in (2,3)"
        End If

        ' The cast requires the BindingSource to wrap a DataSet. Any other source throws
        ' InvalidCastException here.
        Dim ds As DataSet = DirectCast(bs.DataSource, DataSet)
        Dim nr As DataRow = ds.Tables(0).NewRow
        nr.Item(0) = 0
        nr.Item(1) = "[Selecciona]"
        ds.Tables(0).Rows.InsertAt(nr, 0)

        combo_box.DataSource = bs
        combo_box.Refresh()

        combo_box.DisplayMember = "nombre"
        combo_box.ValueMember = "clave_tipo_examen"
        combo_box.SelectionStart = 0
        combo_box.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Has no declared return type, so the Boolean comes back as Object. Callers compare it with
    ''' True.
    ''' </summary>
    Private Function FiltrarTiposDeExamenDisponible()
        Try
            ' Loads the exam count for the current subject, career and plan into DataSet1 before
            ' the first row is read.
            Me.NumeroDeExamenesTableAdapter.Fill(Me.DataSet1.NumeroDeExamenes, cve_materia, carrera, plan_estudios)
            ' Only a count of exactly 3 leaves types 2 and 3 available. An empty result throws on
            ' Rows(0), and the Catch then returns True, so the filter is applied.
            If Me.DataSet1.NumeroDeExamenes.Rows(0).Item("numero_examenes") = 3 Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as the exam-type filler, but it works on table 1 of the DataSet and uses -1 as
    ''' the extra row's rpe_profesor value. No filter is applied.
    ''' </summary>
    Private Sub Agregar_Datos_TextBox_Profesor(ByRef combo_box As ComboBox)
        Dim bs As BindingSource = Nothing

        bs = combo_box.DataSource

        Dim ds As DataSet = DirectCast(bs.DataSource, DataSet)

        Dim nr As DataRow = ds.Tables(1).NewRow
        nr.Item(0) = -1
        nr.Item(1) = "[Selecciona]"
        ds.Tables(1).Rows.InsertAt(nr, 0)

        combo_box.DataSource = bs
        combo_box.Refresh()

        combo_box.DisplayMember = "profesor"
        combo_box.ValueMember = "rpe_profesor"
        combo_box.SelectionStart = 0
        combo_box.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Works on table 2. The added row displays "[Selecciona]" through the clave column and carries
    ''' "1000-2000 - S1" as its periodo value. That value is in the " - " shape that
    ''' b_insertar_Click splits, so it parses like the other entries.
    ''' </summary>
    Private Sub Agregar_Datos_TextBox_CicloPeriodo(ByRef combo_box As ComboBox)
        Dim bs As BindingSource = Nothing

        bs = combo_box.DataSource

        Dim ds As DataSet = DirectCast(bs.DataSource, DataSet)


        Dim nr As DataRow = ds.Tables(2).NewRow
        nr.Item(0) = "[Selecciona]"
        nr.Item(1) = "1000-2000 - S1"
        ds.Tables(2).Rows.InsertAt(nr, 0)


        combo_box.DataSource = bs
        combo_box.Refresh()

        combo_box.DisplayMember = "clave"
        combo_box.ValueMember = "periodo"
        combo_box.SelectionStart = 0
        combo_box.SelectedIndex = 0
    End Sub

    Private Sub b_insertar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles b_insertar.Click
        Dim tipo_val As TIPO_VALIDACION
        Dim msg_error As String = ""

        Try

            ' All later steps run only when Valida_Datos accepts the form. A False result leaves
            ' the handler without any message from this method.
            If Valida_Datos(tipo_val, cve_materia, DT_Ingles, esElectivaLibre, CShort(plan_estudios), carrera, generacion) Then

                Dim ciclo_escolar As String
                Dim periodo As String
                Dim materiaRegular_Extraordinario = False

                ' The cycle is everything before the character preceding the last "-". For
                ' "1000-2000 - S1", the last "-" is at index 10, so Substring(0, 9) gives
                ' "1000-2000".
                ciclo_escolar = CStr(cb_ciclo_periodo.SelectedValue).Substring(0, CStr(cb_ciclo_periodo.SelectedValue).LastIndexOf("-") - 1)
                ' The period is the two characters starting two places after the last "-".
                ' "1000-2000 - S1" gives "S1". A value shorter than that throws, and the outer
                ' Catch shows the message.
                periodo = CStr(cb_ciclo_periodo.SelectedValue).Substring(CStr(cb_ciclo_periodo.SelectedValue).LastIndexOf("-") + 2, 2)


                ' materiaRegular_Extraordinario starts as False. The same variable is then handed
                ' to this lookup and to both priority checks below. The kardex rows are fetched
                ' before ValidaRespuesta runs.
                Dim dtkardex As DataTable = RegresaMateriaKardex_x_ClaveUnicaxCicloxPeriodo_BD(ciclo_escolar, periodo, materiaRegular_Extraordinario)

                ' A negative answer from ValidaRespuesta stops the handler silently, before any
                ' priority check.
                If Not ValidaRespuesta(ciclo_escolar, periodo) Then
                    Exit Sub
                End If

                'validaciones de PRIORIDAD del tipo de examen
                If Verificar_Prioridad_TipoExamen(clave_unica, cb_tipo_examen.SelectedValue, ciclo_escolar, periodo, cve_materia, carrera, plan_estudios, generacion, dtkardex, materiaRegular_Extraordinario) Then
                    'validaciones de PRIORIDAD de la fecha del tipo de examen
                    If Verificar_Prioridad_FechaExamen(clave_unica, cb_tipo_examen.SelectedValue, ciclo_escolar, periodo, cve_materia, carrera, plan_estudios, dtp_fecha.Value.ToShortDateString, generacion, dtkardex, materiaRegular_Extraordinario) Then
                        'validaciones de repeticion del tipo de examen
                        If Validar_TipoExamen_Insertar(clave_unica, cve_materia, plan_estudios, carrera, ciclo_escolar, periodo, cb_tipo_examen.SelectedValue, IIf(cb_tipo_examen.SelectedValue <> TIPOEXAMENVAL.REGU, 0, RegresaMes(cb_mes.Text)), generacion, dtkardex) Then

                            Dim noOportunidad1 As Int16 = 0
                            Dim noOportunidad2 As Int16 = 0
                            ' The attempt calculator is given the application's settings
                            ' connection string, not sqlconexion. It also gets the selected exam
                            ' type and parcialesxmateria.
                            Dim noop As New Calcular_No_Oportunidad.CCalcularNoOportunidad(clave_unica, cve_materia, ciclo_escolar, periodo, My.Settings.escolarConnectionString.ToString, cb_tipo_examen.SelectedValue, carrera, plan_estudios, parcialesxmateria)

                            ' Any text left in msg_error counts as failure, and the handler stops
                            ' before inserting. After this call, only noOportunidad1 is read here.
                            noop.Calcula_Oportunidad_Nueva("", noOportunidad1, noOportunidad2, msg_error, generacion)
                            If msg_error <> "" Then
                                MessageBox.Show(msg_error, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Exit Sub
                            End If

                            ' REGU is the only type that carries a month and is capped by the
                            ' career's number of regularization attempts. An attempt number above
                            ' that cap stops before anything is inserted.
                            If (cb_tipo_examen.SelectedValue = TIPOEXAMENVAL.REGU) Then
                                ' The cap comes from the career and study plan. It is compared
                                ' against the attempt number just computed.
                                Dim noRegus = Verificar_RegusxCarrera_BD(plan_estudios, carrera)
                                If (noOportunidad1 > noRegus) Then
                                    MessageBox.Show("Solamente tienes: " + noRegus.ToString() + ". no es posible insertar esta calificación en oportunidad: " + noOportunidad1.ToString(), "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    cb_tipo_examen.Focus()
                                    cb_tipo_examen.SelectAll()
                                    Exit Sub
                                End If
                            End If
                            ' Reached only after every check above has passed. The computed
                            ' attempt number is passed on to the insert.
                            InsertarCalificacion(noOportunidad1)

                        End If
                    End If
                End If

            Else
                Exit Sub
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the grade of the dialog into the kardex and, when it went in, into the grid and the
    ''' student's notes. Nothing is recorded when DTCampos has no grid column for the exam type.
    ''' </summary>
    Private Sub InsertarCalificacion(ByVal noOportunidad As Int16)
        Dim msg_error As String = ""
        Dim campo As String = ""
        ' SelectedValue is converted implicitly to Int16. It is used both as the grade-column key
        ' and as the kardex exam type.
        Dim tipoExamen As Int16 = cb_tipo_examen.SelectedValue
        ' The grade is formatted before the column check, so the formatting runs even when the
        ' insert is refused below.
        Dim calificacion As String = ObtenerCalificacion(tipoExamen)

        ' campo receives the DTCampos "variable" name for this exam type. That name is the grid
        ' column later written by InsertarNuevoRegistroEnDGV.
        If Not ValidarTipoExamen(campo, tipoExamen.ToString) Then
            MessageBox.Show("No existe una columna de calificación para el tipo de EXAMEN seleccionado", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Dim ciclo_escolar As String = CStr(cb_ciclo_periodo.SelectedValue).Substring(0, CStr(cb_ciclo_periodo.SelectedValue).LastIndexOf("-") - 1)
        Dim periodo As String = CStr(cb_ciclo_periodo.SelectedValue).Substring(CStr(cb_ciclo_periodo.SelectedValue).LastIndexOf("-") + 2, 2)
        ' Only REGU stores a month taken from cb_mes. Every other exam type stores 0, matching the
        ' value the repetition check in b_insertar_Click received.
        Dim mes As Int16 = IIf(tipoExamen <> TIPOEXAMENVAL.REGU, 0, RegresaMes(cb_mes.Text))
        ' The subject state is derived from the raw text box, not from the formatted grade. Its
        ' value decides the second argument of Reiniciar_Campos.
        Dim edoMateria As Char = Regresa_EdoMateriaxCalificacion(tb_calificacion.Text, clave_grado)

        Dim resultado As INSERTO = Inserta_Kardex_BD(calificacion, ciclo_escolar, periodo, tipoExamen, cb_profesor.SelectedValue, dtp_fecha.Value.ToShortDateString, noOportunidad, msg_error, edoMateria, 0, mes, 0, cb_tipo_ingreso.SelectedValue)
        ' Three outcomes count as written: a new row, an updated grade, or another update. Any
        ' other result adds nothing to the grid or the observations.
        If resultado = INSERTO.SI OrElse resultado = INSERTO.ACTUALIZO_CALIF OrElse resultado = INSERTO.ACTUALIZO_ALGO Then
            ' Grid rows written from this dialog always use group key "000". Repeated inserts for
            ' the same professor, cycle and period therefore land in one row.
            InsertarNuevoRegistroEnDGV("000", cb_profesor.Text, cb_profesor.SelectedValue, ciclo_escolar, periodo, mes, tipoExamen, cb_tipo_ingreso.SelectedValue, calificacion, campo)
            InsertarObservacion()
            actualizar = True
            Reiniciar_Campos(True, edoMateria = "A"c)
        ElseIf msg_error <> "" Then
            MessageBox.Show(msg_error, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Function ObtenerCalificacion(ByVal tipoExamen As Int16) As String
        Dim calificacion As String
        Dim clscomunes = New ComunesCalif.Comunes

        ' Text accepted by EsValida_Formatear is rewritten by Formatear_Calificacion_WEB. Any
        ' other text is stored exactly as typed.
        If clscomunes.EsValida_Formatear(tb_calificacion.Text) Then
            calificacion = clscomunes.Formatear_Calificacion_WEB(tb_calificacion.Text, "015", tipoExamen, True, True)
        Else
            calificacion = tb_calificacion.Text
        End If


        Return calificacion
    End Function

    ''' <summary>
    ''' Returns a Boolean as Object. campo is set by reference even when the result is False, in
    ''' which case it is Nothing or empty.
    ''' </summary>
    Private Function ValidarTipoExamen(ByRef campo As String, ByVal tipoExamen As String)
        ' Compares the "id" column as a string with the exam type's text. Only the first matching
        ' row's "variable" is used.
        campo = DTCampos.AsEnumerable().Where(Function(r) r.Field(Of String)("id") = tipoExamen).Select(Function(r) r.Field(Of String)("variable")).FirstOrDefault
        If String.IsNullOrEmpty(campo) Then
            Return False
        End If
        Return True
    End Function

    Private Sub InsertarNuevoRegistroEnDGV(ByVal claveGrupo As String, ByVal profesor As String, ByVal rpeProfesor As String, ByVal cicloEscolar As String, ByVal periodo As String, ByVal mesRegularizacion As String,
                                           ByVal tipoExamen As Int16, ByVal modalidad As Int16, ByVal calificacion As String, ByVal campo As String)

        ' Expects the grid to be bound directly to a DataTable. The CType throws if it is bound to
        ' anything else.
        Dim dt = CType(dv_calificaciones.DataSource, DataTable)
        ' The Int16 exam type is passed as a String here. ObtenerCampoModalidad converts it back
        ' to Integer to look it up in its set.
        Dim campoModalidad = ObtenerCampoModalidad(tipoExamen)
        ' Rows are matched on professor, cycle, period and group. The grade and its modality are
        ' written into the row found, or into a new one.
        Dim row As DataRow = (From row1 In dt.Rows.Cast(Of Object)
                   Where row1("rpeProfesor") = rpeProfesor AndAlso
                         row1("CicloEscolar") = cicloEscolar AndAlso
                         row1("Periodo") = periodo AndAlso
                         row1("claveGrupo") = claveGrupo
                   Select row1).FirstOrDefault

        ' Lookups by DataRow column name ignore case when only one column matches. So
        ' "CicloEscolar" and "cicloEscolar" reach the same column.
        If row Is Nothing Then
            'row no existe
            row = dt.NewRow
            row("profesor") = profesor
            row("rpeProfesor") = rpeProfesor
            row("cicloEscolar") = cicloEscolar
            row("periodo") = periodo
            row("claveGrupo") = claveGrupo
            ' The regularization month is written only when a row is created. A matched row keeps
            ' the month it already had.
            row("mesRegularizacion") = mesRegularizacion
            dt.Rows.Add(row)
        End If
        row(campoModalidad) = modalidad
        row(campo) = calificacion
        ' The table is assigned back to the grid before the column layout is recalculated.
        dv_calificaciones.DataSource = dt
        PreparaColumnasDataGridView(dt)
    End Sub

    Private Function ObtenerCampoModalidad(ByVal tipoExamen As String) As String
        ' Types 9, 10 and 11 use "tipoModalidadP", and every other type uses "tipoModalidadK". For
        ' example, type 10 gives "tipoModalidadP" and type 2 gives "tipoModalidadK".
        Dim tiposModalidadP = New HashSet(Of Integer)({9, 10, 11})
        Dim modalidad = ""
        If tiposModalidadP.Contains(tipoExamen) Then
            modalidad = "tipoModalidadP"
        Else
            modalidad = "tipoModalidadK"
        End If

        Return modalidad
    End Function

    Private Sub InsertarObservacion()
        ' The ?. turns Nothing text into Nothing, so both Nothing and blank input skip the update.
        ' The trimmed value only decides whether to continue; ProcesarObservacion reads the text
        ' box again.
        Dim nuevaObservacion = tbxObservaciones.Text?.Trim
        If String.IsNullOrEmpty(nuevaObservacion) Then
            Exit Sub
        End If

        If Not ProcesarObservacion() Then
            MessageBox.Show("No se pudieron actualizar las observaciones", "ACTUALIZACIÓN DE OBSERVACIONES", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Function ProcesarObservacion() As Boolean

        Dim respuesta As Boolean = False
        Dim observaciones As String = Nothing
        ' When the read fails, nothing is written. When the read succeeds with no stored text,
        ' observaciones is still Nothing, and String.Format renders it as empty.
        If ObtenerObservaciones(observaciones) Then
            ' The new value is: old text, a space, a line break, today's date as dd/MM/yyyy, two
            ' spaces, then the box text untrimmed.
            observaciones = String.Format("{0} {1}{2}  {3}", observaciones, vbCrLf, DateTime.Now.ToString("dd/MM/yyyy"), tbxObservaciones.Text)
            Return ActualizarObservaciones(observaciones)
        Else
            Return False
        End If

    End Function

    Private Function ActualizarObservaciones(ByVal observaciones As String) As Boolean
        Try


            ' Opens its own connection from sqlconexion's connection string. This leaves the state
            ' of the shared sqlconexion object unchanged.
            Using conexion As New SqlClient.SqlConnection(sqlconexion.ConnectionString),
                cmd As New SqlClient.SqlCommand("Actualiza_Observaciones", conexion)
                cmd.CommandType = CommandType.StoredProcedure
                cmd.Parameters.AddWithValue("@clave_unica", clave_unica)
                cmd.Parameters.AddWithValue("@cadena_autorizo", observaciones)
                conexion.Open()
                Dim filas As Integer = cmd.ExecuteNonQuery()
                ' Success means the stored procedure reported at least one affected row.
                ' ExecuteNonQuery returns -1 when row counts are suppressed, and that is reported
                ' as failure.
                If filas > 0 Then
                    Return True
                Else
                    Return False
                End If
            End Using
        Catch ex As Exception
            Return False
        End Try

    End Function

    Private Function ObtenerObservaciones(ByRef observaciones As String) As Boolean
        Try


            Using conexion As New SqlClient.SqlConnection(sqlconexion.ConnectionString),
                cmd As New SqlClient.SqlCommand("Regresa_Observaciones", conexion)
                cmd.CommandType = CommandType.StoredProcedure
                cmd.Parameters.AddWithValue("@clave_unica", clave_unica)
                conexion.Open()
                Dim valor As Object = cmd.ExecuteScalar()
                ' A NULL or missing value leaves observaciones as the caller passed it, and the
                ' method still returns True. Only an exception returns False.
                If valor IsNot DBNull.Value AndAlso valor IsNot Nothing Then
                    observaciones = valor.ToString()
                End If
            End Using
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Private Sub PreparaColumnasDataGridView(ByVal DTCalificaciones As DataTable)
        OcultarColumnas(DTCalificaciones)
        AjustarColumnasConPorcentaje()
    End Sub

    ''' <summary>
    ''' A column is hidden when every row holds DBNull or an empty string, so an empty table hides
    ''' all columns. Each table column must have a grid column of the same name.
    ''' </summary>
    Private Sub OcultarColumnas(ByRef DTCalificaciones As DataTable)
        For Each cl As DataColumn In DTCalificaciones.Columns
            'Verifica que la columna contenga datos, sino oculta esa columna
            Dim ocultar As Boolean = True
            For Each ro As DataRow In DTCalificaciones.Rows
                If Not ro(cl) Is DBNull.Value AndAlso Not ro(cl).ToString = String.Empty Then
                    ocultar = False
                    Exit For
                End If
            Next
            If ocultar Then
                dv_calificaciones.Columns(cl.ColumnName).Visible = False
            Else
                dv_calificaciones.Columns(cl.ColumnName).Visible = True
            End If
        Next

        ' These five columns are always hidden after the data-based pass, whatever they contain.
        dv_calificaciones.Columns("rpeProfesor").Visible = False
        dv_calificaciones.Columns("claveGrupo").Visible = False
        dv_calificaciones.Columns("mesRegularizacion").Visible = False
        dv_calificaciones.Columns("tipoModalidadP").Visible = False
        dv_calificaciones.Columns("tipoModalidadK").Visible = False

    End Sub

    ''' <summary>
    ''' Fits the visible columns into the grid width minus 15 pixels, in proportion to their content
    ''' widths. For example, widths 60, 30 and 30 (total 120) on a 415-pixel grid use 400 pixels:
    ''' 200, 100 and 100.
    ''' </summary>
    Private Sub AjustarColumnasConPorcentaje()
        Dim anchoColumnasVisibles As List(Of Integer) = New List(Of Integer)
        Dim totalContenido As Integer = 0
        Dim ancho As Integer = dv_calificaciones.Width - 15
        Dim j As Int16 = 0

        'Calcular el porcentaje ( profesor -> 60, el resto de acuerdo al txt mas largo )
        'de cada columna con respecto al ancho del Dtgv , solo para las columnas visibles
        CalculaPorcentaje(anchoColumnasVisibles, totalContenido)

        'Una vez conocidos los porcentajes las columnas adoptan el ancho correspondiente
        For i As Integer = 0 To dv_calificaciones.ColumnCount - 1
            ' j follows the order of anchoColumnasVisibles. CalculaPorcentaje walks the same
            ' columns with the same Visible test, so the two sequences line up.
            If dv_calificaciones.Columns(i).Visible Then
                Dim porcentaje = anchoColumnasVisibles(j) / totalContenido
                Dim nuevoAncho As Integer = CInt(porcentaje * ancho)
                dv_calificaciones.Columns(i).Width = nuevoAncho
                j += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Appends one width per visible column, in column order, and adds it to totalContenido. Both
    ''' values are ByRef and accumulate onto whatever the caller passed in.
    ''' </summary>
    Private Sub CalculaPorcentaje(ByRef anchoColumnasVisibles As List(Of Integer), ByRef totalContenido As Integer)
        For Each col As DataGridViewColumn In dv_calificaciones.Columns
            'Que columna es visible
            If dv_calificaciones.Columns(col.Index).Visible Then
                Dim anchoMaximoTexto As Integer = 0
                If col.Name = "profesor" Then
                    ' The professor column gets a fixed weight of 60, whatever its contents.
                    anchoMaximoTexto = 60
                Else
                    'Calcular cual es el texto mas largo que hay dentro de la columna
                    For Each row As DataGridViewRow In dv_calificaciones.Rows
                        If Not row.Cells(col.Index).Value Is Nothing Then
                            Dim celdaLarga As String = row.Cells(col.Index).Value.ToString
                            ' Measures each non-Nothing cell in pixels with the grid's font and
                            ' keeps the widest. Header text is not measured.
                            anchoMaximoTexto = Math.Max(anchoMaximoTexto, TextRenderer.MeasureText(celdaLarga, dv_calificaciones.Font).Width)
                        End If
                    Next
                End If
                ' Agrega el ancho de la columna actual a anchoColumnasVisibles
                anchoColumnasVisibles.Add(anchoMaximoTexto)

                totalContenido += anchoMaximoTexto
            End If
        Next
    End Sub

    ''' <summary>
    ''' Asks the server whether the student already has a passing grade for the current subject,
    ''' career, plan and generation. It uses the shared sqlconexion, which is opened and closed
    ''' here.
    ''' </summary>
    Private Function Existe_Calificacion_Aprobatoria_BD(ByRef msg_error As String) As INSERTO
        Dim conectar As New SqlClient.SqlDataAdapter("Existe_Calificacion_Aprobatoria2", sqlconexion)
        Dim dt As DataTable = Nothing

        Try

            conectar.SelectCommand.CommandType = CommandType.StoredProcedure
            'insertar parametros al procedimiento almacendo
            conectar.SelectCommand.Parameters.Add("@clave_unica", SqlDbType.Int, 7)
            conectar.SelectCommand.Parameters("@clave_unica").Value = clave_unica
            conectar.SelectCommand.Parameters.Add("@clave_materia", SqlDbType.Int, 5)
            conectar.SelectCommand.Parameters("@clave_materia").Value = cve_materia
            conectar.SelectCommand.Parameters.Add("@carrera", SqlDbType.Char, 3)
            conectar.SelectCommand.Parameters("@carrera").Value = carrera
            conectar.SelectCommand.Parameters.Add("@plan", SqlDbType.Int, 4)
            conectar.SelectCommand.Parameters("@plan").Value = plan_estudios
            conectar.SelectCommand.Parameters.Add("@generacion", SqlDbType.Int, 4)
            conectar.SelectCommand.Parameters("@generacion").Value = generacion

            'abrir la conexion y obtener los datos mediante una lectura
            sqlconexion.Open()
            dt = New DataTable
            conectar.Fill(dt)
            conectar.Dispose()
            sqlconexion.Close()

            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    ' The first cell of the first row decides the result: 1 gives SI, -1 gives
                    ' ERRROR after a message box, and 0 gives NO. Empty results and any other
                    ' value fall through to ERRROR at the end.
                    If dt.Rows(0).Item(0) = 1 Then
                        'existe calificacion aprobatoria
                        Return INSERTO.SI
                    ElseIf dt.Rows(0).Item(0) = -1 Then
                        MessageBox.Show("no se pudo verificar el estado de la materia", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return INSERTO.ERRROR
                    ElseIf dt.Rows(0).Item(0) = 0 Then
                        'materia aprobatoria NO
                        Return INSERTO.NO
                    End If
                End If
            End If
        Catch a As Exception
            ' The exception text is kept only long enough to mark failure. It is replaced by a
            ' fixed message below.
            msg_error = a.ToString
        End Try

        ' Closes the shared connection if an exception left it open, so later users of sqlconexion
        ' find it closed.
        If sqlconexion.State = ConnectionState.Open Then sqlconexion.Close()
        conectar.Dispose()
        If msg_error <> "" Then
            msg_error = "NO se pudo conectar al SERVIDOR"
        End If
        Return INSERTO.ERRROR
    End Function
End Class
