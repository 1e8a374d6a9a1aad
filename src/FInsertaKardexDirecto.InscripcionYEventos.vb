' A partial Windows Forms class that checks whether a grade may be inserted and moves the user
' through the entry controls. ValidaRespuesta calls EstaMateria_Inscrita_Preinscrita, which fills
' a DataSet through Consulta_Materia_Inscrita_PreInscrita_BD. It then scans the first two result
' tables for the form's subject in the requested term, and Verifica_Modalidad_Igual and
' Regresa_TipoModalidad compare elective types against the fourth table. The check reads form
' state set elsewhere (clave_unica, cve_materia, plan_estudios, carrera, generacion,
' idElectivaLibre, sqlconexion). The event handlers share one pattern: the active control turns
' LightYellow, Leave turns it white, and Enter hands focus to the next field.
Partial Public Class FInsertaKardexDirecto
    Inherits System.Windows.Forms.Form

#Region "Métodos y Funciones"

#Region "ValidaRespuesta"

    ''' <summary>
    ''' Turns the numeric result of the enrolment check into a yes/no answer, showing an error box
    ''' for every blocking case. Result 1 or 2 appends the detail text that the check wrote into
    ''' mensaje, and only 0 (or any unlisted value) lets the insert go ahead.
    ''' </summary>
    Private Function ValidaRespuesta(ByVal ciclo As String, ByVal periodo As String) As Boolean
        Dim mensaje As String = ""
        ' mensaje is passed by reference and is filled only when the result is 1 or 2, so it stays
        ' empty for the other outcomes.
        Dim resultado As Short = EstaMateria_Inscrita_Preinscrita(ciclo, periodo, mensaje)
        If resultado = -1 Then
            MessageBox.Show("Ocurrió un excepción al validar.", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        ElseIf resultado = 1 Then
            MessageBox.Show("No se puede insertar la calificación. Es necesario eliminar la inscripción de la materia." & vbCrLf & vbCrLf & mensaje, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        ElseIf resultado = 2 Then
            MessageBox.Show("No se puede insertar la calificación. Es necesario cambiar la pre-inscripción de la materia." & vbCrLf & vbCrLf & mensaje, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Else
            Return True
        End If
    End Function

#End Region

#Region "Valida si la materia existe"

    ''' <summary>
    ''' Returns -1 when the query fails or throws, 1 for a blocking row in the first table, 2 for a
    ''' blocking row in the second table, and 0 when nothing blocks. The first table is scanned
    ''' completely before the second, so a subject that blocks in both reports 1. A row blocks only
    ''' when it names the subject, belongs to the same cycle-period and has a different elective
    ''' type.
    ''' </summary>
    Private Function EstaMateria_Inscrita_Preinscrita(ByVal ciclo As String, ByVal periodo As String, ByRef msg As String) As Short
        Try
            Dim errores As Boolean = False
            ' CShort throws if plan_estudios is not a valid Short; the Catch below turns that into
            ' -1 without a message of its own.
            Dim ds As DataSet = Consulta_Materia_Inscrita_PreInscrita_BD(clave_unica, cve_materia, CShort(plan_estudios), carrera, errores, generacion)
            ' A query that raised an error (already shown to the user) or gave no DataSet back
            ' blocks the insert as an exception.
            If errores OrElse ds Is Nothing Then
                Return -1
            End If
            ' Consulta returns a DataSet only when it holds at least one table. Reaching Tables(1)
            ' and, later, Tables(3) needs more result sets, and a missing one throws into the
            ' Catch, giving -1.
            If ds.Tables(0) IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
                For i As Short = 0 To ds.Tables(0).Rows.Count - 1
                    ' The subject may appear as the inserted, revalidated or intermediate key, and
                    ' any one of the three matching is enough. Each DBNull check runs first,
                    ' through AndAlso, so a null column is never compared with cve_materia.
                    If (ds.Tables(0).Rows(i)("clave_materia_insertar") IsNot DBNull.Value AndAlso ds.Tables(0).Rows(i)("clave_materia_insertar") = cve_materia) OrElse _
                       (ds.Tables(0).Rows(i)("clave_materia_revalidada") IsNot DBNull.Value AndAlso ds.Tables(0).Rows(i)("clave_materia_revalidada") = cve_materia) OrElse _
                       (ds.Tables(0).Rows(i)("clave_materia_intermedia") IsNot DBNull.Value AndAlso ds.Tables(0).Rows(i)("clave_materia_intermedia") = cve_materia) Then
                        ' The term is compared as joined text. For example, ciclo "10" and periodo
                        ' "2" give "10-2", which matches a row whose clave_ciclo_escolar is 10 and
                        ' periodo is 2.
                        If ciclo & "-" & periodo = ds.Tables(0).Rows(i)("clave_ciclo_escolar") & "-" & ds.Tables(0).Rows(i)("periodo") Then
                            ' An empty answer means the elective type is the same or cannot be
                            ' named, so this row does not block and the scan continues.
                            msg = Verifica_Modalidad_Igual(ds.Tables(0).Rows(i), idElectivaLibre, ds)
                            If msg <> "" Then
                                ' Builds the detail shown to the user, for example "INSCRITA en:
                                ' 10-2", two line breaks, then " como: " and the name of the row's
                                ' elective type.
                                msg = "INSCRITA en: " & ds.Tables(0).Rows(i)("clave_ciclo_escolar") & "-" & ds.Tables(0).Rows(i)("periodo") & vbCrLf & vbCrLf & " como: " & msg
                                Return 1
                            End If
                        End If
                    End If
                Next
            End If
            ' Same scan over the second result table, labelled PREINSCRITA and reported as 2.
            If ds.Tables(1) IsNot Nothing AndAlso ds.Tables(1).Rows.Count > 0 Then
                For j As Short = 0 To ds.Tables(1).Rows.Count - 1
                    If (ds.Tables(1).Rows(j)("clave_materia_insertar") IsNot DBNull.Value AndAlso ds.Tables(1).Rows(j)("clave_materia_insertar") = cve_materia) OrElse _
                       (ds.Tables(1).Rows(j)("clave_materia_revalidada") IsNot DBNull.Value AndAlso ds.Tables(1).Rows(j)("clave_materia_revalidada") = cve_materia) OrElse _
                       (ds.Tables(1).Rows(j)("clave_materia_intermedia") IsNot DBNull.Value AndAlso ds.Tables(1).Rows(j)("clave_materia_intermedia") = cve_materia) Then
                        If ciclo & "-" & periodo = ds.Tables(1).Rows(j)("clave_ciclo_escolar") & "-" & ds.Tables(1).Rows(j)("periodo") Then
                            msg = Verifica_Modalidad_Igual(ds.Tables(1).Rows(j), idElectivaLibre, ds)
                            If msg <> "" Then
                                msg = "PREINSCRITA en: " & ds.Tables(1).Rows(j)("clave_ciclo_escolar") & "-" & ds.Tables(1).Rows(j)("periodo") & vbCrLf & vbCrLf & " como: " & msg
                                Return 2
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' Any other failure, such as a missing column or table, also blocks the insert with
            ' the generic exception message.
            Return -1
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Runs the stored procedure with five parameters taken from the caller. It returns the filled
    ''' DataSet, or Nothing in two cases. On an exception it shows the message and sets errore to
    ''' True; when the procedure yields no tables, errore stays False.
    ''' </summary>
    Private Function Consulta_Materia_Inscrita_PreInscrita_BD(ByVal clave_unica As String, ByVal clave_materia As String, ByVal plan As Short, ByVal carrera As String, ByRef errore As Boolean, ByVal generacion As Short) As DataSet
        Dim da As New System.Data.SqlClient.SqlDataAdapter("Consulta_Materia_Inscrita_PreInscrita", sqlconexion)
        Dim ds As DataSet = Nothing
        da.SelectCommand.CommandType = CommandType.StoredProcedure
        da.SelectCommand.Parameters.Add("@clave_unica", SqlDbType.Int, 7)
        da.SelectCommand.Parameters("@clave_unica").Value = clave_unica
        da.SelectCommand.Parameters.Add("@clave_materia", SqlDbType.Int, 5)
        da.SelectCommand.Parameters("@clave_materia").Value = clave_materia
        da.SelectCommand.Parameters.Add("@plan", SqlDbType.Int, 4)
        da.SelectCommand.Parameters("@plan").Value = plan
        da.SelectCommand.Parameters.Add("@cve_carrera", SqlDbType.Char, 3)
        da.SelectCommand.Parameters("@cve_carrera").Value = carrera
        da.SelectCommand.Parameters.Add("@generacion", SqlDbType.Int, 4)
        da.SelectCommand.Parameters("@generacion").Value = generacion
        Try
            ' Opening the connection explicitly means Fill leaves it open, so the Close calls on
            ' both paths are required. If sqlconexion is already open, Open throws and the Catch
            ' path runs.
            sqlconexion.Open()
            ds = New DataSet()
            da.Fill(ds)
            da.Dispose()
            sqlconexion.Close()
            ' Once Tables.Count > 0, the Tables(0) test already succeeds, so this condition passes
            ' whenever any result set came back.
            If ds IsNot Nothing AndAlso ds.Tables IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso (ds.Tables(0) IsNot Nothing OrElse ds.Tables(1) IsNot Nothing) Then
                Return ds
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString(), "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            errore = True
        End Try
        ' Reached after an exception or an empty result, so the connection is closed here if Fill
        ' left it open.
        If sqlconexion.State = ConnectionState.Open Then sqlconexion.Close()
        da.Dispose()
        Return Nothing
    End Function

#End Region

#Region "Valida modalidad materia"

    ''' <summary>
    ''' When idElectivaLibre is 0 no type check is made and nothing blocks. Otherwise a row whose
    ''' id_tipo_electiva differs yields that type's name. For example, with idElectivaLibre 3 and a
    ''' row of type 5, the result is the name listed for 5 in the fourth table, or "" if that table
    ''' has no row for 5.
    ''' </summary>
    Private Function Verifica_Modalidad_Igual(ByVal dROW As DataRow, ByVal idElectivaLibre As Short, ByVal DS As DataSet) As String
        If idElectivaLibre <> 0 Then
            If dROW("id_tipo_electiva") <> idElectivaLibre Then
                Return Regresa_TipoModalidad(CShort(dROW("id_tipo_electiva")), DS)
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Searches the fourth result table linearly and returns the nombre of the first row with that
    ''' id. It returns "" when the table is empty or has no matching row.
    ''' </summary>
    Private Function Regresa_TipoModalidad(ByVal id_tipo_electiva As Short, ByVal DS As DataSet) As String
        If DS.Tables(3) IsNot Nothing AndAlso DS.Tables(3).Rows.Count > 0 Then
            For i As Short = 0 To DS.Tables(3).Rows.Count - 1
                If id_tipo_electiva = DS.Tables(3).Rows(i)("id_tipo_electiva") Then
                    Return CStr(DS.Tables(3).Rows(i)("nombre"))
                End If
            Next
        End If
        Return ""
    End Function

    ''' <summary>
    ''' X_DOCUMENTO always maps to LETRAS. X_ACREDITACION maps to ENTEROS only while aceptaLiterales
    ''' is False, and every other combination, including X_ACREDITACION with literals accepted, maps
    ''' to DESCONOCIDO.
    ''' </summary>
    Private Function Regresa_Actualiza_Acepta_literalesxTipoExamenDirecto(ByVal tipo_examen As FInsertaKardexDirecto.TEXAMEN_DIRECTOS) As FInsertaKardexDirecto.TIPO_VALIDACION
        If tipo_examen = FInsertaKardexDirecto.TEXAMEN_DIRECTOS.X_DOCUMENTO Then
            Return FInsertaKardexDirecto.TIPO_VALIDACION.LETRAS
        ElseIf tipo_examen = FInsertaKardexDirecto.TEXAMEN_DIRECTOS.X_ACREDITACION And Not aceptaLiterales Then
            Return FInsertaKardexDirecto.TIPO_VALIDACION.ENTEROS
        Else
            Return FInsertaKardexDirecto.TIPO_VALIDACION.DESCONOCIDO
        End If
    End Function

#End Region

#End Region

#Region "Eventos Control"

#Region "cb_tipo_examen"

    Private Sub cb_tipo_examen_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_tipo_examen.SelectedIndexChanged
        Dim mostrar As Boolean = False
        ' A SelectedValue of Nothing or -1 leaves the month fields as they are and skips the
        ' re-layout.
        If CType(sender, ComboBox).SelectedValue IsNot Nothing AndAlso CType(sender, ComboBox).SelectedValue <> -1 Then
            ' Only REGU shows the month fields; any other valid value hides them. The
            ' panel is then re-laid out.
            If CType(sender, ComboBox).SelectedValue = TIPOEXAMENVAL.REGU Then mostrar = True
            lab_mes.Visible = mostrar
            lab_mes.Refresh()
            cb_mes.Visible = mostrar
            cb_mes.Refresh()
            OrdenarElementosPanel()
        End If
    End Sub

    ''' <summary>
    ''' Removes the active-field highlight when focus leaves, whichever way it left.
    ''' </summary>
    Private Sub cb_tipo_examen_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_tipo_examen.Leave
        CType(sender, ComboBox).BackColor = Color.White
    End Sub

    Private Sub cb_tipo_examen_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cb_tipo_examen.KeyDown
        ' The Enter chain is exam type, term, teacher, grade, entry type,
        ' date. Separately, month goes to modality and then to the insert button.
        If e.KeyValue = Keys.Enter Then
            ' Clearing the text selection before moving on keeps this box from showing highlighted
            ' text once it is no longer active.
            CType(sender, ComboBox).BackColor = Color.White
            CType(sender, ComboBox).SelectionLength = 0
            cb_ciclo_periodo.BackColor = Color.LightYellow
            cb_ciclo_periodo.SelectAll()
            cb_ciclo_periodo.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The colour test makes this run once per visit. The first drop-down or keystroke highlights
    ''' the box and selects its text; later events find it already yellow and leave the selection
    ''' alone, so typing is not replaced on every keystroke.
    ''' </summary>
    Private Sub cb_tipo_examen_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_tipo_examen.DropDown
        If CType(sender, ComboBox).BackColor <> Color.LightYellow Then
            CType(sender, ComboBox).BackColor = Color.LightYellow
            CType(sender, ComboBox).SelectAll()
            CType(sender, ComboBox).Focus()
        End If
    End Sub

    Private Sub cb_tipo_examen_TextUpdate(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_tipo_examen.TextUpdate
        ' Same once-per-visit guard as the drop-down handler; TextUpdate fires on each keystroke.
        If CType(sender, ComboBox).BackColor <> Color.LightYellow Then
            CType(sender, ComboBox).BackColor = Color.LightYellow
            CType(sender, ComboBox).SelectAll()
            CType(sender, ComboBox).Focus()
        End If
    End Sub

#End Region

#Region "cb_ciclo_periodo"

    ''' <summary>
    ''' Finds the school-cycle row whose text "clave - periodo", joined with spaces around the
    ''' hyphen, equals the selected value. It shows that row's ciclo_meses and jumps to the teacher
    ''' box. For example, clave 10 and periodo 2 give "10 - 2". If no row matches, the label keeps
    ''' its previous text.
    ''' </summary>
    Private Sub cb_ciclo_periodo_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_ciclo_periodo.SelectedValueChanged
        If Not CType(sender, ComboBox).SelectedIndex = -1 Then
            If Me.DataSet1.CiclosEscolares1 IsNot Nothing Then
                For i As Short = 0 To Me.DataSet1.CiclosEscolares1.Rows.Count - 1
                    If CType(sender, ComboBox).SelectedValue = CStr(Me.DataSet1.CiclosEscolares1.Rows(i)("clave_ciclo_escolar")) & " - " & Me.DataSet1.CiclosEscolares1.Rows(i)("periodo") Then
                        lab_periodo.Text = CStr(Me.DataSet1.CiclosEscolares1.Rows(i)("ciclo_meses"))
                        lab_periodo.Refresh()
                        ' Focus moves here without the yellow highlight that the Enter path gives
                        ' the teacher box.
                        cb_profesor.Focus()
                        cb_profesor.SelectAll()
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

    Private Sub cb_ciclo_periodo_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_ciclo_periodo.Leave
        CType(sender, ComboBox).BackColor = Color.White
    End Sub

    Private Sub cb_ciclo_periodo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cb_ciclo_periodo.KeyDown
        ' Enter hands over from term to teacher, highlighting the teacher box first.
        If e.KeyValue = Keys.Enter Then
            CType(sender, ComboBox).BackColor = Color.White
            CType(sender, ComboBox).SelectionLength = 0
            cb_profesor.BackColor = Color.LightYellow
            cb_profesor.SelectAll()
            cb_profesor.Focus()
        End If
    End Sub

    Private Sub cb_ciclo_periodo_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_ciclo_periodo.DropDown
        If CType(sender, ComboBox).BackColor <> Color.LightYellow Then
            CType(sender, ComboBox).BackColor = Color.LightYellow
            CType(sender, ComboBox).SelectAll()
            CType(sender, ComboBox).Focus()
        End If
    End Sub

    Private Sub cb_ciclo_periodo_TextUpdate(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_ciclo_periodo.TextUpdate
        If CType(sender, ComboBox).BackColor <> Color.LightYellow Then
            CType(sender, ComboBox).BackColor = Color.LightYellow
            CType(sender, ComboBox).SelectAll()
            CType(sender, ComboBox).Focus()
        End If
    End Sub

#End Region

#Region "cb_profesor"

    Private Sub cb_profesor_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_profesor.Leave
        CType(sender, ComboBox).BackColor = Color.White
    End Sub

    Private Sub cb_profesor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cb_profesor.KeyDown
        ' Enter hands over from teacher to the grade box, with its text selected so that typing
        ' replaces it.
        If e.KeyValue = Keys.Enter Then
            CType(sender, ComboBox).BackColor = Color.White
            CType(sender, ComboBox).SelectionLength = 0
            tb_calificacion.BackColor = Color.LightYellow
            tb_calificacion.SelectAll()
            tb_calificacion.Focus()
        End If
    End Sub

    Private Sub cb_profesor_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_profesor.DropDown
        If CType(sender, ComboBox).BackColor <> Color.LightYellow Then
            CType(sender, ComboBox).BackColor = Color.LightYellow
            CType(sender, ComboBox).SelectAll()
            CType(sender, ComboBox).Focus()
        End If
    End Sub

    Private Sub cb_profesor_TextUpdate(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_profesor.TextUpdate
        If CType(sender, ComboBox).BackColor <> Color.LightYellow Then
            CType(sender, ComboBox).BackColor = Color.LightYellow
            CType(sender, ComboBox).SelectAll()
            CType(sender, ComboBox).Focus()
        End If
    End Sub

#End Region

#Region "tb_calificacion"

    ''' <summary>
    ''' A click highlights the grade box and selects its text, so a new grade overwrites the old
    ''' one.
    ''' </summary>
    Private Sub tb_calificacion_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tb_calificacion.MouseClick
        CType(sender, TextBox).BackColor = Color.LightYellow
        CType(sender, TextBox).SelectAll()
        CType(sender, TextBox).Focus()
    End Sub

    ''' <summary>
    ''' Checks the grade when focus leaves. For type "N" the text is reformatted for the selected
    ''' exam type. A result other than "-1" replaces the text and clears the highlight, while "-1"
    ''' warns the user, pulls focus back and leaves the box yellow. Any other type only clears the
    ''' highlight and keeps the text as typed.
    ''' </summary>
    Private Sub tb_calificacion_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tb_calificacion.Leave
        Dim validar As New Valida_Datos_Calificaciones.Validar()
        Dim comunes As New ComunesCalif.Comunes()
        Dim tipo As Char = validar.Valida_Calificacion(tb_calificacion.Text, aceptaLiterales)
        If tipo = "N"c Then
            Dim calificacion As String = comunes.Formatear_Calificacion_WEB(tb_calificacion.Text, "015", CType(cb_tipo_examen.SelectedValue, ComunesCalif.Comunes.TIPOSEXAMEN_MEDICINA), True, True)
            tb_calificacion.Refresh()
            If calificacion <> "-1" Then
                tb_calificacion.Text = calificacion
                comunes = Nothing
                CType(sender, TextBox).BackColor = Color.White
                CType(sender, TextBox).SelectionLength = 0
            ElseIf calificacion <> "" Then
                ' Calling Focus inside Leave sends the cursor back to the grade box, so the user
                ' stays there until the grade is accepted.
                tb_calificacion.Focus()
                tb_calificacion.Refresh()
                MessageBox.Show("calificación no válida", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        ElseIf tipo = "L"c Then
            CType(sender, TextBox).BackColor = Color.White
            CType(sender, TextBox).SelectionLength = 0
        Else
            CType(sender, TextBox).BackColor = Color.White
            CType(sender, TextBox).SelectionLength = 0
        End If
    End Sub

    Private Sub tb_calificacion_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tb_calificacion.KeyDown
        ' Enter hands over from grade to entry type. Unlike the combo boxes, this handler does not
        ' clear the text selection.
        If e.KeyValue = Keys.Enter Then
            CType(sender, TextBox).BackColor = Color.White
            cb_tipo_ingreso.BackColor = Color.LightYellow
            cb_tipo_ingreso.SelectAll()
            cb_tipo_ingreso.Focus()
        End If
    End Sub

#End Region

#Region "cb_tipo_ingreso"

    Private Sub cb_tipo_ingreso_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_tipo_ingreso.Leave
        CType(sender, ComboBox).BackColor = Color.White
    End Sub

    Private Sub cb_tipo_ingreso_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cb_tipo_ingreso.KeyDown
        ' Enter hands over from entry type to the date picker, highlighting it first.
        If e.KeyValue = Keys.Enter Then
            CType(sender, ComboBox).BackColor = Color.White
            CType(sender, ComboBox).SelectionLength = 0
            dtp_fecha.BackColor = Color.LightYellow
            dtp_fecha.Select()
            dtp_fecha.Focus()
        End If
    End Sub

    Private Sub cb_tipo_ingreso_TextUpdate(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_tipo_ingreso.TextUpdate
        If CType(sender, ComboBox).BackColor <> Color.LightYellow Then
            CType(sender, ComboBox).BackColor = Color.LightYellow
            CType(sender, ComboBox).SelectAll()
            CType(sender, ComboBox).Focus()
        End If
    End Sub

    Private Sub cb_tipo_ingreso_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_tipo_ingreso.DropDown
        If CType(sender, ComboBox).BackColor <> Color.LightYellow Then
            CType(sender, ComboBox).BackColor = Color.LightYellow
            CType(sender, ComboBox).SelectAll()
            CType(sender, ComboBox).Focus()
        End If
    End Sub

#End Region

#Region "cb_mes"

    Private Sub cb_mes_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_mes.Leave
        CType(sender, ComboBox).BackColor = Color.White
    End Sub

    Private Sub cb_mes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cb_mes.KeyDown
        ' The month field is reachable only when REGU made it visible.
        If e.KeyValue = Keys.Enter Then
            CType(sender, ComboBox).BackColor = Color.White
            CType(sender, ComboBox).SelectionLength = 0
            cbTipoModalidad.BackColor = Color.LightYellow
            cbTipoModalidad.Select()
            cbTipoModalidad.Focus()
        End If
    End Sub

    Private Sub cb_mes_TextUpdate(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_mes.TextUpdate
        If CType(sender, ComboBox).BackColor <> Color.LightYellow Then
            CType(sender, ComboBox).BackColor = Color.LightYellow
            CType(sender, ComboBox).SelectAll()
            CType(sender, ComboBox).Focus()
        End If
    End Sub

    Private Sub cb_mes_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_mes.DropDown
        If CType(sender, ComboBox).BackColor <> Color.LightYellow Then
            CType(sender, ComboBox).BackColor = Color.LightYellow
            CType(sender, ComboBox).SelectAll()
            CType(sender, ComboBox).Focus()
        End If
    End Sub

#End Region

#Region "cbTipoModalidad"

    Private Sub cbTipoModalidad_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbTipoModalidad.Leave
        CType(sender, ComboBox).BackColor = Color.White
    End Sub

    Private Sub cbTipoModalidad_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbTipoModalidad.KeyDown
        ' Enter on the modality box clears its highlight and moves focus to the insert button, so
        ' the next Enter can press it.
        If e.KeyValue = Keys.Enter Then
            CType(sender, ComboBox).BackColor = Color.White
            CType(sender, ComboBox).SelectionLength = 0
            b_insertar.Select()
            b_insertar.Focus()
        End If
    End Sub

    Private Sub cbTipoModalidad_TextUpdate(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbTipoModalidad.TextUpdate
        If CType(sender, ComboBox).BackColor <> Color.LightYellow Then
            CType(sender, ComboBox).BackColor = Color.LightYellow
            CType(sender, ComboBox).SelectAll()
            CType(sender, ComboBox).Focus()
        End If
    End Sub

    Private Sub cbTipoModalidad_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbTipoModalidad.DropDown
        If CType(sender, ComboBox).BackColor <> Color.LightYellow Then
            CType(sender, ComboBox).BackColor = Color.LightYellow
            CType(sender, ComboBox).SelectAll()
            CType(sender, ComboBox).Focus()
        End If
    End Sub

#End Region

#Region "dtp_fecha"

    ''' <summary>
    ''' Sending F4 as focus arrives opens the DateTimePicker's calendar drop-down straight away.
    ''' </summary>
    Private Sub dtp_fecha_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtp_fecha.Enter
        SendKeys.Send("{F4}")
    End Sub

#End Region

#Region "bCancelar"

    ''' <summary>
    ''' MouseMove below sets the red hover colours, and this restores white on red when the pointer
    ''' leaves.
    ''' </summary>
    Private Sub bCancelar_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles bCancelar.MouseLeave
        CType(sender, Button).BackColor = Color.White
        CType(sender, Button).ForeColor = Color.Red
    End Sub

    ''' <summary>
    ''' Fires on every mouse movement over the button; the colours it sets are the same each time.
    ''' </summary>
    Private Sub bCancelar_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles bCancelar.MouseMove
        CType(sender, Button).BackColor = Color.Red
        CType(sender, Button).ForeColor = Color.White
    End Sub

    ''' <summary>
    ''' Closes the form reporting DialogResult.OK, which is what a caller using ShowDialog receives.
    ''' </summary>
    Private Sub bCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bCancelar.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub

#End Region

#End Region
End Class
