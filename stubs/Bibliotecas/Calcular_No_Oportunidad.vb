' SUSTITUTO (stand-in) de la biblioteca externa Calcular_No_Oportunidad, que no se puede obtener:
' solo los miembros que llama el formulario, escritos a partir de sus llamadas.
Imports System.Data.SqlClient

Namespace Calcular_No_Oportunidad

    Public Class CCalcularNoOportunidad
        Private ReadOnly clave_unica, clave_materia, cadena_conexion, carrera, plan As String
        Private ReadOnly tipo_examen As Int16

        Public Sub New(ByVal clave_unica As String, ByVal clave_materia As String, ByVal ciclo As String, ByVal periodo As String, ByVal cadena_conexion As String, ByVal tipo_examen As Int16, ByVal carrera As String, ByVal plan As String, ByVal parcialesxmateria As Int16)
            Me.clave_unica = clave_unica
            Me.clave_materia = clave_materia
            Me.cadena_conexion = cadena_conexion
            Me.tipo_examen = tipo_examen
            Me.carrera = carrera
            Me.plan = plan
        End Sub

        ''' <summary>
        ''' noOportunidad1: registros anteriores de este tipo de examen más uno; noOportunidad2: todos
        ''' los registros anteriores de la materia más uno, de todos los ciclos del kardex.
        ''' </summary>
        Public Sub Calcula_Oportunidad_Nueva(ByVal texto As String, ByRef noOportunidad1 As Int16, ByRef noOportunidad2 As Int16, ByRef msg_error As String, ByVal generacion As Int16)
            Try
                Dim dt As New DataTable
                Using conexion As New SqlConnection(cadena_conexion),
                      adapter As New SqlDataAdapter("RegresaMateriaKardex_x_ClaveUnicaxCicloxPeriodo2", conexion)
                    adapter.SelectCommand.CommandType = CommandType.StoredProcedure
                    adapter.SelectCommand.Parameters.Add("@clave_unica", SqlDbType.Int).Value = clave_unica
                    adapter.SelectCommand.Parameters.Add("@carrera", SqlDbType.Char, 3).Value = carrera
                    adapter.SelectCommand.Parameters.Add("@plan", SqlDbType.Int).Value = plan
                    adapter.SelectCommand.Parameters.Add("@generacion", SqlDbType.Int).Value = generacion
                    adapter.SelectCommand.Parameters.Add("@clave_materia", SqlDbType.Int).Value = clave_materia
                    adapter.Fill(dt)
                End Using
                noOportunidad1 = CShort(dt.Select("clave_tipo_examen = " & tipo_examen).Length + 1)
                noOportunidad2 = CShort(dt.Rows.Count + 1)
            Catch ex As Exception
                msg_error = ex.Message
            End Try
        End Sub
    End Class

End Namespace
