' Validates a direct exam entry before it is written to the kardex, and picks the kind of grade
' validation a preinscription modality accepts. ValidaExamenDirecto checks the grade first. It
' then loads the student's enrolled, preinscribed and completed records in one query, and rejects
' the entry with a message box and False if the subject appears in them. The modality helper
' switches revalidation modalities to letter grades, so callers can choose the validation type
' before calling the exam check. Dispose releases the designer component container.
Imports System.Data.SqlClient
Imports ComunesCalif.ControlesCalif
Imports Compartida_NEG.ConsultasCompartida_NEG
Imports Compartida_NEG.ValidacionesCompartida_NEG
Imports Compartida_NEG.UtilidadesCompartida_NEG
Imports Compartida_NEG.UtilidadesCompartidaGeneral_NEG
Imports Valida_Datos_Calificaciones.Valida_Calificaciones_2015_NEG
Partial Public Class FInsertaKardexDirecto
    Inherits System.Windows.Forms.Form

    'LAS 3 PRINCIPALES
    'kardex

    'Requerido por el Diseñador de Windows Forms

    Private Function ValidaExamenDirecto(ByVal obj_tipo_validacion As TIPO_VALIDACION, ByVal calificacion As String, ByVal clave_unica As String, ByVal clave_materia As String, ByVal plan As Short, ByVal carrera As String, ByVal generacion As Short, ByVal tipo_examen As TEXAMEN_DIRECTOS, ByRef tipoRegistroKardex As TREGISTRO_KARDEX) As Boolean

        ' The grade is checked before any database access, and a rejected grade returns False at
        ' once without a message box from this method.
        If ValidarCalificacion(obj_tipo_validacion, calificacion.Trim, tipoRegistroKardex) Then

            Dim errores As Boolean = False
            ' The query reports failure through the ByRef errores flag. The DataSet is read as
            ' enrollment rows in table 0 and trajectory rows in table 2.
            Dim ds As DataSet = Consulta_Materia_Inscrita_PreInscrita_BD(clave_unica, clave_materia, plan, carrera, errores, generacion)
            If Not ds Is Nothing Then
                ' The enrollment and course checks run only when errores is False after the query.
                If errores = False Then

                    Try
                        Dim texto As String = ""

                        ' A subject counts as enrolled when its key matches any of the three key
                        ' columns: inserted, revalidated or intermediate. They are tested in that
                        ' order, with DBNull checked first so a null value is never compared.
                        If Not ds.Tables(0) Is Nothing Then
                            If ds.Tables(0).Rows.Count > 0 Then
                                For i As Short = 0 To ds.Tables(0).Rows.Count - 1
                                    Dim bandera_clave As Boolean
                                    If ds.Tables(0).Rows(i)("clave_materia_insertar") IsNot DBNull.Value AndAlso ds.Tables(0).Rows(i)("clave_materia_insertar") = clave_materia Then
                                        bandera_clave = True
                                    ElseIf ds.Tables(0).Rows(i)("clave_materia_revalidada") IsNot DBNull.Value AndAlso ds.Tables(0).Rows(i)("clave_materia_revalidada") = clave_materia Then
                                        bandera_clave = True
                                    ElseIf ds.Tables(0).Rows(i)("clave_materia_intermedia") IsNot DBNull.Value AndAlso ds.Tables(0).Rows(i)("clave_materia_intermedia") = clave_materia Then
                                        bandera_clave = True
                                    End If
                                    If bandera_clave Then
                                        ' When the helper returns text, it is shown after "como:"
                                        ' to say under which modality the subject was enrolled. An
                                        ' empty result gives the shorter message.
                                        texto = Verifica_Modalidad_Igual(ds.Tables(0).Rows(i), idElectivaLibre, ds)
                                        If texto <> "" Then
                                            texto = "INSCRITA en: " & ds.Tables(0).Rows(i)("clave_ciclo_escolar") & "-" & ds.Tables(0).Rows(i)("periodo") & vbNewLine & vbNewLine & " como: " & texto & vbNewLine & vbNewLine & "Este examen no permite haberla tenido inscrita."
                                        Else
                                            texto = "INSCRITA en: " & ds.Tables(0).Rows(i)("clave_ciclo_escolar") & "-" & ds.Tables(0).Rows(i)("periodo") & vbNewLine & vbNewLine & "Este examen no permite haberla tenido inscrita."
                                        End If

                                        MessageBox.Show(texto, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        ' The first matching row ends the scan, so only one
                                        ' conflict is ever reported.
                                        Return False
                                    End If
                                Next
                            End If
                        End If
                        ' Only accreditation exams get this check. It reports an earlier
                        ' accreditation record of the same subject with its own message, ahead of
                        ' the general completed-subject check below, which would otherwise reject
                        ' that same row.
                        If tipo_examen = TEXAMEN_DIRECTOS.X_ACREDITACION Then
                            If Not ds.Tables(2) Is Nothing Then
                                If ds.Tables(2).Rows.Count > 0 Then
                                    For i As Short = 0 To ds.Tables(2).Rows.Count - 1
                                        If ds.Tables(2).Rows(i)("clave_materia") = clave_materia Then
                                            If ds.Tables(2).Rows(i)("clave_tipo_examen") = TEXAMEN_DIRECTOS.X_ACREDITACION Then
                                                texto = "Ya tiene un registro con ese tipo de examen en: " & ds.Tables(2).Rows(i)("clave_ciclo_escolar") & "-" & ds.Tables(2).Rows(i)("periodo") & vbNewLine & vbNewLine & "Este examen no permite tener otro registro con el mismo tipo de examen a registrar."

                                                MessageBox.Show(texto, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                Return False
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End If
                        'cursada trayectoria
                        If Not ds.Tables(2) Is Nothing Then
                            ' Any trajectory row for the subject rejects every direct exam type,
                            ' whatever exam type that row records.
                            If ds.Tables(2).Rows.Count > 0 Then
                                For i As Short = 0 To ds.Tables(2).Rows.Count - 1
                                    If ds.Tables(2).Rows(i)("clave_materia") = clave_materia Then

                                        texto = "La materia ya fué CURSADA en: " & ds.Tables(2).Rows(i)("clave_ciclo_escolar") & "-" & ds.Tables(2).Rows(i)("periodo") & vbNewLine & vbNewLine & "Este examen no permite haberla cursado."

                                        MessageBox.Show(texto, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        Return False


                                    End If
                                Next
                            End If
                        End If


                    Catch ex As Exception
                        ' Any exception while reading rows, such as a missing table index or
                        ' column, is shown in full and treated as a failed validation.
                        MessageBox.Show(ex.ToString, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End Try
                End If
            End If
        Else
            Return False
        End If


        ' This is reached when no check rejected the entry. It is also reached when the query
        ' returned Nothing or set errores, because both cases skip the row checks.
        Return True
    End Function
    ''' <summary>
    ''' The four revalidation values, arriving or leaving, local or external, always return LETRAS
    ''' whatever tipo_validacion is passed. Every other modality returns tipo_validacion unchanged.
    ''' </summary>
    Private Function Regresa_Actualiza_Acepta_literalesxTipoModalidadPreinscripcion(ByVal tipo_modalidad As MODALIDADES, ByVal tipo_validacion As TIPO_VALIDACION) As TIPO_VALIDACION
        If tipo_modalidad = MODALIDADES.REVALIDACION_NIVEL_JALVIVIO_LLEGADA OrElse
                    tipo_modalidad = MODALIDADES.REVALIDACION_NIVEL_UNIVERSIDAD_EXTERNA_LLEGADA OrElse
                    tipo_modalidad = MODALIDADES.REVALIDACION_NIVEL_JALVIVIO_SALIDA OrElse
                    tipo_modalidad = MODALIDADES.REVALIDACION_NIVEL_UNIVERSIDAD_EXTERNA_SALIDA Then
            Return TIPO_VALIDACION.LETRAS
        End If
        Return tipo_validacion
    End Function

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally ensures the base form is disposed even if disposing the component container
        ' throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
