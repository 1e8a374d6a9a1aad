' Validates a grade typed directly on the form for one student and subject, then records it
' through the stored procedure Inserta_kardex_directo6. Valida_Datos checks the form's selections
' in a fixed order and passes the grade text to Validar_Dato_Calificacion and ValidarCalificacion.
' As a side effect it sets the form field tipoRegistroKardex, which Inserta_Kardex_BD later sends
' along with the form's student, subject, plan and career fields. Inserta_Kardex_BD opens the
' shared sqlconexion only around the fill and maps the procedure's first result cell to an INSERTO
' value. Reiniciar_Campos and Prepara_Controles reset or lock the inputs, and a grid cell click
' either loads a row or clears them.
Imports System.Data.SqlClient
Imports Compartida.ForAll

Partial Public Class FInsertaKardexDirecto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' registra la calificación del sujeto en la materia seleccionada
    ''' </summary>
    ''' <param name="calificacion">calificación o evaluación obtenida</param>
    ''' <param name="clave_ciclo_escolar">ciclo escolar seleccionado</param>
    ''' <param name="periodo">periodo (1 ó 2) seleccionado</param>
    ''' <param name="tipo_examen">tipo_examen seleccionado</param>
    ''' <param name="rpe_profesor">clave rpe del profesor</param>
    ''' <param name="fecha_acta">fecha del acta</param>
    ''' <param name="no_oportunidad">numero de oportunidad a insertar</param>
    ''' <param name="msg_error">idioma español, si se presento un error, este lo explica</param>
    ''' <param name="edo_materia">estado de la materia (R, N, A, X)</param>
    ''' <returns>
    ''' INSERTO.SI/NO/ACTUALIZO_ALGO/ACTUALIZO_CALIF/ERROR
    ''' </returns>
    Private Function Inserta_Kardex_BD(ByVal calificacion As String, ByVal clave_ciclo_escolar As String, ByVal periodo As String, ByVal tipo_examen As Int16, ByVal rpe_profesor As String, ByVal fecha_acta As String, ByVal no_oportunidad As Int16, ByRef msg_error As String, ByVal edo_materia As Char, ByVal id_logtramite As Int16, ByVal mesRegularizacion As Int16, ByVal idTipoProceso As PROCESO_CALENDARIO, ByVal modalidad As Int16) As INSERTO
        ' The adapter runs over the shared sqlconexion; every exit path either closes the
        ' connection before returning or passes through salir, which closes it.
        Dim sqlAdapter As New SqlDataAdapter("Inserta_kardex_directo6", sqlconexion)
        Dim dt_respuesta As DataTable = Nothing

        ' The approved-grade check reads the grade box text, not the calificacion argument. If
        ' Existe_Calificacion_Aprobatoria_BD reports SI, the message is set and control jumps
        ' straight to salir. The procedure is never called and the result is ERRROR.
        If Regresa_EdoMateriaxCalificacion(tb_calificacion.Text, clave_grado) = "A"c Then
            If Existe_Calificacion_Aprobatoria_BD(msg_error) = INSERTO.SI Then
                msg_error = "Existe ya una calificación APROBATORIA"
                GoTo salir
            End If
        End If

        Try
            sqlAdapter.SelectCommand.CommandType = CommandType.StoredProcedure
            sqlAdapter.SelectCommand.Parameters.Add("@clave_unica", SqlDbType.Int, 7).Value = Me.clave_unica
            sqlAdapter.SelectCommand.Parameters.Add("@clave_materia", SqlDbType.Int, 5).Value = Me.cve_materia
            ' The group "000", zero attendances, acta number 0, tipo_materia 11,
            ' edo_preinscripcion 1 and option "X" are fixed for every direct insert; only the
            ' argument and form-field values vary between calls.
            sqlAdapter.SelectCommand.Parameters.Add("@clave_grupo", SqlDbType.Char, 3).Value = "000"
            sqlAdapter.SelectCommand.Parameters.Add("@ciclo", SqlDbType.Char, 9).Value = clave_ciclo_escolar
            sqlAdapter.SelectCommand.Parameters.Add("@periodo", SqlDbType.Char, 2).Value = periodo
            sqlAdapter.SelectCommand.Parameters.Add("@tipo_examen", SqlDbType.Int, 2).Value = tipo_examen
            sqlAdapter.SelectCommand.Parameters.Add("@num_oportunidad", SqlDbType.Int, 2).Value = no_oportunidad
            sqlAdapter.SelectCommand.Parameters.Add("@calif", SqlDbType.Char, 4)
            sqlAdapter.SelectCommand.Parameters("@calif").Value = calificacion
            sqlAdapter.SelectCommand.Parameters.Add("@modifico", SqlDbType.Char, 50).Value = modifico
            ' The modification date is today's date sent as a short date string; the SmallDateTime
            ' parameter takes it from that text.
            sqlAdapter.SelectCommand.Parameters.Add("@fecha_modificacion", SqlDbType.SmallDateTime).Value = Date.Today.ToShortDateString
            sqlAdapter.SelectCommand.Parameters.Add("@num_asistencias", SqlDbType.Int, 3).Value = 0
            sqlAdapter.SelectCommand.Parameters.Add("@edo_materia", SqlDbType.Char, 1).Value = edo_materia
            sqlAdapter.SelectCommand.Parameters.Add("@rpe_profesor", SqlDbType.Int, 5).Value = rpe_profesor
            sqlAdapter.SelectCommand.Parameters.Add("@numero_acta", SqlDbType.Char, 6).Value = 0
            sqlAdapter.SelectCommand.Parameters.Add("@fecha_acta", SqlDbType.SmallDateTime).Value = fecha_acta
            ' The modality here comes from the tipo de ingreso combo, while the modalidad argument
            ' goes separately to @id_tipo_modalidad2 below.
            sqlAdapter.SelectCommand.Parameters.Add("@id_tipo_modalidad", SqlDbType.Int, 2).Value = cb_tipo_ingreso.SelectedValue
            sqlAdapter.SelectCommand.Parameters.Add("@carrera", SqlDbType.Char, 3).Value = carrera
            sqlAdapter.SelectCommand.Parameters.Add("@plan", SqlDbType.Int, 4).Value = plan_estudios
            sqlAdapter.SelectCommand.Parameters.Add("@mes", SqlDbType.Int, 2).Value = mesRegularizacion
            sqlAdapter.SelectCommand.Parameters.Add("@generacion", SqlDbType.Int, 4).Value = generacion
            sqlAdapter.SelectCommand.Parameters.Add("@autorizo", SqlDbType.VarChar, 70).Value = modifico
            sqlAdapter.SelectCommand.Parameters.Add("@nivel", SqlDbType.Int, 2).Value = nivel_materia
            sqlAdapter.SelectCommand.Parameters.Add("@tipo_materia", SqlDbType.Int, 2).Value = 11
            sqlAdapter.SelectCommand.Parameters.Add("@edo_preinscripcion", SqlDbType.Int, 1).Value = 1
            sqlAdapter.SelectCommand.Parameters.Add("@id_opcion_servicio", SqlDbType.Char, 1).Value = "X"
            sqlAdapter.SelectCommand.Parameters.Add("@errror", SqlDbType.VarChar, 200).Value = ""
            sqlAdapter.SelectCommand.Parameters.Add("@id_logaplicacion", SqlDbType.Int, 2).Value = LOGAPLICACION.ALTA
            sqlAdapter.SelectCommand.Parameters.Add("@id_logtramite", SqlDbType.Int, 2).Value = id_logtramite
            sqlAdapter.SelectCommand.Parameters.Add("@id_logproceso", SqlDbType.Int, 2).Value = LOGPROCESO.KARDEX
            sqlAdapter.SelectCommand.Parameters.Add("@id_tipo_electiva", SqlDbType.Int, 1).Value = idElectivaLibre
            sqlAdapter.SelectCommand.Parameters.Add("@clave_materia_revalidacion_normal", SqlDbType.Int, 5).Value = Me.cve_materia
            sqlAdapter.SelectCommand.Parameters.Add("@id_tipo_modalidad2", SqlDbType.Int, 2).Value = modalidad
            ' This carries the record type that Valida_Datos left in the form field, so that
            ' validation must run first for the value to reflect the current grade.
            sqlAdapter.SelectCommand.Parameters.Add("@tipo_registro_kardex", SqlDbType.Int, 2).Value = tipoRegistroKardex
            ' A process type of zero is sent as SQL NULL instead of 0.
            sqlAdapter.SelectCommand.Parameters.Add(New SqlParameter("@id_logtipo_proceso", SqlDbType.Int, 2)).Value = If(idTipoProceso <> 0, CObj(idTipoProceso), DBNull.Value)
            sqlconexion.Open()
            dt_respuesta = New DataTable
            sqlAdapter.Fill(dt_respuesta)
            sqlAdapter.Dispose()
            sqlconexion.Close()
            ' Only the first cell of the first row is read. Codes 1, -1, 0, 2 and 5 map to SI,
            ' ERRROR, NO, ACTUALIZO_ALGO and ACTUALIZO_CALIF. Any other code, or an empty result,
            ' falls through to salir and returns ERRROR.
            If dt_respuesta IsNot Nothing AndAlso dt_respuesta.Rows.Count > 0 Then
                If dt_respuesta.Rows(0)(0) = 1 Then
                    Return INSERTO.SI
                ElseIf dt_respuesta.Rows(0)(0) = -1 Then
                    MessageBox.Show("Ocurrió un error al intentar insertar la calificación", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return INSERTO.ERRROR
                ElseIf dt_respuesta.Rows(0)(0) = 0 Then
                    MessageBox.Show("NO Insertó, ocurrió un error", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return INSERTO.NO
                ElseIf dt_respuesta.Rows(0)(0) = 2 Then
                    MessageBox.Show("Los datos fueron actualizados correctamente", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return INSERTO.ACTUALIZO_ALGO
                ElseIf dt_respuesta.Rows(0)(0) = 5 Then
                    MessageBox.Show("La calificación y los datos fueron actualizados correctamente", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return INSERTO.ACTUALIZO_CALIF
                End If
            End If
        Catch ex As Exception
            ' The full exception text is kept for the caller, and execution continues at salir,
            ' which closes the connection if it is still open.
            msg_error = ex.ToString
        End Try

salir:
        If sqlconexion.State = ConnectionState.Open Then sqlconexion.Close()
        sqlAdapter.Dispose()
        ' A message is filled in only when none was set earlier, for example when the procedure
        ' returned an unlisted code or no rows.
        If msg_error = "" Then msg_error = "NO se pudo conectar al SERVIDOR"
        Return INSERTO.ERRROR
    End Function

    ''' <summary>
    ''' Checks the inputs in a fixed order and stops at the first failure, showing a message and
    ''' focusing the control at fault. On success obj_tipo_validacion holds the grade rule that was
    ''' applied, and tipoRegistroKardex has been updated for the insert.
    ''' </summary>
    Private Function Valida_Datos(ByRef obj_tipo_validacion As TIPO_VALIDACION, ByVal cve_materia As String, ByVal DT_Ingles As DataTable, ByVal esElectivaLibre As Boolean, ByVal plan As Int16, ByVal carrera As String, generacion As Int16) As Boolean
        'verificamos que se haya seleccionado el tipo exámen
        If Me.cb_tipo_examen.SelectedValue = 0 Then
            MessageBox.Show("Es necesario que Seleccione el tipo de EXAMEN", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.cb_tipo_examen.Focus()
            Me.cb_tipo_examen.Select()
            Return False
        End If
        'verificamos que se haya seleccionado el ciclo y periodo
        If Me.cb_ciclo_periodo.SelectedValue = "1000-2000 - S1" Then
            MessageBox.Show("Es necesario que Seleccione el CICLO Y PERIODO", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.cb_ciclo_periodo.Focus()
            Me.cb_ciclo_periodo.Select()
            Return False
        End If

        'verificamos que se haya seleccionado el profesor
        If Me.cb_profesor.SelectedValue = -1 Then
            MessageBox.Show("Es necesario que Seleccione el PROFESOR", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.cb_profesor.Focus()
            Me.cb_profesor.Select()
            Return False
        End If
        'verificamos que se haya seleccionado el tipo de ingreso
        If Me.cb_tipo_ingreso.SelectedValue = -1 Then
            MessageBox.Show("Es necesario que Seleccione el TIPO DE INGRESO", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.cb_tipo_ingreso.Focus()
            Me.cb_tipo_ingreso.Select()
            Return False
        End If
        'verificamos que se haya capturado la fecha
        If Me.dtp_fecha.Checked = False Then
            MessageBox.Show("Es necesario que Seleccione la FECHA", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.dtp_fecha.Focus()
            Me.dtp_fecha.Select()
            Return False
        End If
        'verficamos que se haya capturado la calificación
        If Me.tb_calificacion.Text = "" OrElse Me.tb_calificacion.Text.Length = 0 Then
            MessageBox.Show("Es necesario que capture la CALIFICACION", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.tb_calificacion.Focus()
            Me.tb_calificacion.Select()
            Return False
        ElseIf Me.tb_calificacion.Text <> "" AndAlso Me.tb_calificacion.Text.Length > 0 Then
            ' The accepted grade format starts from the exam type and may then be replaced by the
            ' one for the selected tipo de ingreso. When it stays DESCONOCIDO, the form's own
            ' aceptaLiterales flag decides the rule.
            Dim aceptaLiteralesxTipoExamen = Regresa_Actualiza_Acepta_literalesxTipoExamenDirecto(cb_tipo_examen.SelectedValue)
            ' The record type is cleared before validation because the validators set it by
            ' reference, so a value from an earlier attempt cannot leak in.
            tipoRegistroKardex = TREGISTRO_KARDEX.DESCONOCIDO
            aceptaLiteralesxTipoExamen = Regresa_Actualiza_Acepta_literalesxTipoModalidadPreinscripcion(Me.cb_tipo_ingreso.SelectedValue, aceptaLiteralesxTipoExamen)
            Dim aceptaLiteralesINSCRIP As Boolean = False
            ' Only X_ACREDITACION and X_DOCUMENTO exams take the ValidaExamenDirecto path when a
            ' format is fixed by exam type or modality.
            If Me.cb_tipo_examen.SelectedValue = TEXAMEN_DIRECTOS.X_ACREDITACION OrElse Me.cb_tipo_examen.SelectedValue = TEXAMEN_DIRECTOS.X_DOCUMENTO Then
                aceptaLiteralesINSCRIP = True
            End If
            If Not Validar_Dato_Calificacion(Me.area_materia, Me.tb_calificacion.Text, obj_tipo_validacion, cve_materia, DT_Ingles, Me.aceptaLiterales, aceptaLiteralesINSCRIP, clave_unica, plan, carrera, generacion, Me.cb_tipo_examen.SelectedValue, tipoRegistroKardex, aceptaLiteralesxTipoExamen) Then
                Me.tb_calificacion.Focus()
                Me.tb_calificacion.Select()
                Return False
            End If

            ' After the grade passes, the record type is set as follows. An X_ACREDITACION exam
            ' whose grade maps to state "R" becomes REG_ADMINISTRATIVO. Any other type except
            ' NO_SE becomes CALIFICACION. For NO_SE the validator's value is kept.
            Dim edoMateria = Regresa_EdoMateriaxCalificacion(Me.tb_calificacion.Text, clave_grado)
            If Me.cb_tipo_examen.SelectedValue = TEXAMEN_DIRECTOS.X_ACREDITACION AndAlso edoMateria = "R" Then
                tipoRegistroKardex = TREGISTRO_KARDEX.REG_ADMINISTRATIVO
            ElseIf Me.cb_tipo_examen.SelectedValue <> TEXAMEN_DIRECTOS.NO_SE Then
                tipoRegistroKardex = TREGISTRO_KARDEX.CALIFICACION
            End If
        End If
        ' The month check is skipped when no exam type value is present or it is -1.
        If Me.cb_tipo_examen.SelectedValue IsNot Nothing AndAlso Me.cb_tipo_examen.SelectedValue <> -1 Then
            ' REGU is the only exam type that requires a month.
            If Me.cb_tipo_examen.SelectedValue = TIPOEXAMENVAL.REGU AndAlso (Me.cb_mes.Text Is Nothing OrElse Me.cb_mes.Text = "") Then
                MessageBox.Show("Es necesario que seleccione el MES", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.cb_mes.Focus()
                Me.cb_mes.SelectAll()
                Return False
            End If
        End If
        If Not Me.Validar_Fecha_en_Periodo() Then
            Return False
        End If

        If Me.generacion <> 0 AndAlso Me.generacion > 0 Then
            ' The cycle text is cut before the last hyphen and its first four characters are read
            ' as the year. For "2019-2020 - S1", LastIndexOf gives 10, Substring(0, 9) gives
            ' "2019-2020", and the year is 2019. A student with generacion 2020 is then rejected.
            ' Only positive generations are compared.
            Dim new_ciclo = CStr(Me.cb_ciclo_periodo.SelectedValue).Substring(0, CStr(Me.cb_ciclo_periodo.SelectedValue).LastIndexOf("-") - 1)
            If Me.generacion > CInt(new_ciclo.Substring(0, 4)) Then
                MessageBox.Show("El año del ciclo escolar, no puede ser menor que la generación: " + Me.generacion.ToString() + " del alumno.", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
        End If
        ' For electives both a modality other than the first entry and an idElectivaLibre of 1 or
        ' more are required; idElectivaLibre is what the insert sends as @id_tipo_electiva.
        If esElectivaLibre Then
            Dim idx = Me.cbTipoModalidad.SelectedIndex
            If idx = 0 OrElse Me.idElectivaLibre < 1 Then
                MessageBox.Show("Es necesario seleccionar el tipo de modalidad.", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
        End If
        Return True
    End Function

    Private Sub dv_calificaciones_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        ' Clicks are ignored until inicio is set, and when more than one cell is selected.
        If inicio = True Then
            If DirectCast(sender, DataGridView).SelectedCells.Count = 1 Then
                ' The condition holds for columns 5, 6, 7 and 8. For example, column 6 loads that
                ' row and remembers it in renglon, while column 2 resets the inputs without
                ' locking them.
                If Not (e.ColumnIndex <> 5 AndAlso e.ColumnIndex <> 6 AndAlso e.ColumnIndex <> 7) OrElse e.ColumnIndex = 8 Then
                    Mostrar_Datos_Seleccionados(e.ColumnIndex, e.RowIndex)
                    renglon = e.RowIndex
                Else
                    Reiniciar_Campos(True, False)
                End If
            End If
        End If
    End Sub

    Private Function Selecciona_Filtro(ByVal tipo_filtro As TIPOFILTRO) As String
        ' CON_CAL and SIN_CAL yield the same filter expression; any other value yields an empty
        ' string.
        Select Case tipo_filtro
            Case TIPOFILTRO.CON_CAL
                Return "id_tipo_modalidad in (-1,10,11,12,13,14)"
            Case TIPOFILTRO.SIN_CAL
                Return "id_tipo_modalidad in (-1,10,11,12,13,14)"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Enables or disables the selection controls together and always unchecks the date, so
    ''' Valida_Datos will require a date to be picked again.
    ''' </summary>
    Private Sub Prepara_Controles(ByVal habilita As Boolean)
        'inicializamos los valores en los controles
        Me.cb_ciclo_periodo.Enabled = habilita
        Me.cb_ciclo_periodo.Refresh()
        Me.cb_tipo_examen.Enabled = habilita
        Me.cb_tipo_examen.Refresh()
        Me.cb_profesor.Enabled = habilita
        Me.cb_profesor.Refresh()
        Me.cb_tipo_ingreso.Enabled = habilita
        Me.cb_tipo_ingreso.Refresh()
        Me.dtp_fecha.Enabled = habilita
        Me.dtp_fecha.Checked = False
        Me.dtp_fecha.Refresh()
    End Sub

    ''' <summary>
    ''' Chooses the grade rule and returns it through obj_tipo_validacion. With no rule fixed by
    ''' exam type, the form's literal flag picks ALPHA_NUMERO_LETRAS or ALPHA_NUMERO, and the
    ''' trimmed text is checked by ValidarCalificacion.
    ''' </summary>
    Private Function Validar_Dato_Calificacion(ByRef area_materia As Integer, ByVal calificacion As String, ByRef obj_tipo_validacion As TIPO_VALIDACION, ByVal cve_materia As String, ByVal DT_Ingles As DataTable, ByVal aceptaLiterales As Boolean, ByVal es_TipoExamenDirecto As Boolean, clave_unica As String, plan As Int16, carrera As String, generacion As Int16, tipo_examen As TEXAMEN_DIRECTOS, ByRef tipoRegistroKardex As TREGISTRO_KARDEX, aceptaLiteralesxTipoExamen As TIPO_VALIDACION) As Boolean
        If aceptaLiteralesxTipoExamen = TIPO_VALIDACION.DESCONOCIDO Then
            If aceptaLiterales Then
                obj_tipo_validacion = TIPO_VALIDACION.ALPHA_NUMERO_LETRAS
            Else
                obj_tipo_validacion = TIPO_VALIDACION.ALPHA_NUMERO
            End If
            Return ValidarCalificacion(obj_tipo_validacion, calificacion.Trim, tipoRegistroKardex)
        Else
            ' A rule fixed by exam type or modality is adopted as is. Only direct exam types then
            ' go to ValidaExamenDirecto; all other types pass without checking the text here.
            obj_tipo_validacion = aceptaLiteralesxTipoExamen
            If es_TipoExamenDirecto Then
                Return ValidaExamenDirecto(obj_tipo_validacion, calificacion, clave_unica, cve_materia, plan, carrera, generacion, tipo_examen, tipoRegistroKardex)
            Else
                Return True
            End If

        End If

    End Function

    ''' <summary>
    ''' Returns True for empty input in every known rule, so the non-empty check in Valida_Datos is
    ''' what makes the grade mandatory. Each rejection shows its own message before returning False.
    ''' </summary>
    Private Function ValidarCalificacion(ByVal obj_tipo_validacion As TIPO_VALIDACION, ByVal calificacion As String, ByRef tipoRegistroKardex As TREGISTRO_KARDEX) As Boolean
        Dim posible_numero As Double = 0
        If obj_tipo_validacion = TIPO_VALIDACION.ALPHA_NUMERO Then
            'validamos segun el tipo de material
            If Not calificacion Is DBNull.Value AndAlso Not calificacion Is Nothing AndAlso calificacion <> "" Then
                Try
                    ' SD and NP are accepted in any case and with surrounding spaces, before any
                    ' numeric conversion is tried.
                    If calificacion.ToUpper.Trim = "SD" OrElse calificacion.ToUpper.Trim = "NP" Then
                        tipoRegistroKardex = TREGISTRO_KARDEX.CALIFICACION
                        Return True
                    End If
                    ' Text that CDbl cannot convert, such as "abc", throws and is reported as
                    ' "numbers only". The parsed value is then passed back as text to
                    ' Validar_Calificacion_Numerica, so "-3" fails there on the minus sign.
                    posible_numero = CDbl(calificacion)
                    If Not Validar_Calificacion_Numerica(posible_numero) = True Then
                        MessageBox.Show("Caracter NO Permitido", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    Else
                        tipoRegistroKardex = TREGISTRO_KARDEX.CALIFICACION
                    End If
                Catch ex As Exception
                    MessageBox.Show("Solamente se Permiten Números", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End Try
                '------------------validar valor maximo----------------
                If CDbl(calificacion) > 10 Then
                    MessageBox.Show("NO es permitida esta Calificación", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
            End If
        ElseIf obj_tipo_validacion = TIPO_VALIDACION.LETRAS Then
            'validamos segun el tipo de material
            If Not calificacion Is DBNull.Value AndAlso Not calificacion Is Nothing AndAlso calificacion <> "" Then
                ' Only AC and NA pass; the message differs when the record type was already
                ' REG_ADMINISTRATIVO on entry.
                If calificacion.ToUpper.Trim = "AC" OrElse calificacion.ToUpper.Trim = "NA" Then
                    tipoRegistroKardex = TREGISTRO_KARDEX.CALIFICACION
                    Return True
                ElseIf tipoRegistroKardex = TREGISTRO_KARDEX.REG_ADMINISTRATIVO Then
                    MessageBox.Show("Solo puede capturar AC ó NA", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                Else
                    MessageBox.Show("NO es permitida esta Calificación", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
            End If
        ElseIf obj_tipo_validacion = TIPO_VALIDACION.ENTEROS Then
            Dim posible_entero As Double = 0
            'validamos segun eel tipo de material
            If Not calificacion Is DBNull.Value AndAlso Not calificacion Is Nothing AndAlso calificacion <> "" Then
                Try
                    ' CInt rounds rather than truncates, so "7.6" is stored in posible_entero as 8
                    ' and passes. This branch checks no maximum.
                    posible_entero = CInt(calificacion)
                    If Not Validar_Calificacion_Numerica(posible_entero) = True Then
                        MessageBox.Show("Caracter NO Permitido", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    Else
                        tipoRegistroKardex = TREGISTRO_KARDEX.CALIFICACION
                    End If
                Catch ex As Exception
                    MessageBox.Show("Solamente se Permiten Números", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End Try
            End If
        ElseIf obj_tipo_validacion = TIPO_VALIDACION.ALPHA_NUMERO_LETRAS Then
            'validamos segun el tipo de material
            If Not calificacion Is DBNull.Value AndAlso Not calificacion Is Nothing AndAlso calificacion <> "" Then
                'validamos segun el tipo de material
                Try
                    If calificacion.ToUpper.Trim = "SD" OrElse calificacion.ToUpper.Trim = "NP" Then
                        tipoRegistroKardex = TREGISTRO_KARDEX.CALIFICACION
                        Return True
                    End If
                    ' In the mixed rule AC and NA are accepted as well as SD and NP. Numbers
                    ' follow the same path and 10 ceiling as ALPHA_NUMERO, but a failed conversion
                    ' shows the generic "not permitted" message.
                    If calificacion.ToUpper.Trim = "AC" OrElse calificacion.ToUpper.Trim = "NA" Then
                        tipoRegistroKardex = TREGISTRO_KARDEX.CALIFICACION
                        Return True
                    End If
                    posible_numero = CDbl(calificacion)
                    If Not Validar_Calificacion_Numerica(posible_numero) = True Then
                        MessageBox.Show("Caracter NO Permitido", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    Else
                        tipoRegistroKardex = TREGISTRO_KARDEX.CALIFICACION
                    End If
                Catch ex As Exception
                    MessageBox.Show("NO es permitida esta Calificación", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End Try
                '------------------validar valor maximo----------------
                If CDbl(calificacion) > 10 Then
                    MessageBox.Show("NO es permitida esta Calificación", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
            End If
        Else
            ' Any rule value not handled above is rejected outright.
            MessageBox.Show("validacion no válida", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Funcion que Regresa TRUE o FALSE si solo acepta numeros,
    ''' si se pueden insertar a la bd en la llave calificaciones
    ''' </summary>
    ''' <param name="calificacion">calificación a evaluar</param>
    ''' <returns>
    ''' TRUE o FALSE depende de si solo acepta numeros
    ''' </returns>
    Private Function Validar_Calificacion_Numerica(ByVal calificacion As String) As Boolean
        Try
            For x As Int16 = 0 To calificacion.Length - 1
                If Not Char.IsDigit(calificacion(x)) AndAlso CStr(calificacion(x)) <> "." Then
                    Return False
                End If
            Next
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Private Sub Reiniciar_Campos(ByVal reiniciar As Boolean, aprobo As Boolean)

        ' When aprobo is set, every input and the insert button are locked first, so the cleared
        ' form cannot be used for another capture.
        If aprobo Then
            Me.cb_tipo_ingreso.Enabled = False
            Me.cb_tipo_examen.Enabled = False
            Me.cb_ciclo_periodo.Enabled = False
            Me.cb_profesor.Enabled = False
            Me.tb_calificacion.Enabled = False
            Me.dtp_fecha.Enabled = False
            Me.b_insertar.Enabled = False
            Me.cbTipoModalidad.Enabled = False
        End If


        ' Each combo is moved back to its first entry and the grade text is cleared, regardless of
        ' aprobo.
        Me.cb_tipo_ingreso.SelectionStart = 0
        Me.cb_tipo_ingreso.SelectedIndex = 0
        Me.cb_tipo_ingreso.Refresh()
        Me.cb_tipo_examen.SelectionStart = 0
        Me.cb_tipo_examen.SelectedIndex = 0
        Me.cb_tipo_examen.Refresh()
        Me.cb_profesor.SelectionStart = 0
        Me.cb_profesor.SelectedIndex = 0
        Me.cb_profesor.Refresh()
        Me.cb_ciclo_periodo.SelectionStart = 0
        Me.cb_ciclo_periodo.SelectedIndex = 0
        Me.cb_ciclo_periodo.Refresh()
        Me.tb_calificacion.Text = ""
        Me.tb_calificacion.Refresh()
        Me.cbTipoModalidad.SelectionStart = 0
        Me.cbTipoModalidad.SelectedIndex = 0
        Me.cbTipoModalidad.Refresh()
        ' Unchecking the date makes Valida_Datos demand a new date before the next insert.
        Me.dtp_fecha.Checked = False
        Me.dtp_fecha.Refresh()
    End Sub
End Class
