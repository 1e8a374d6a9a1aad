Imports System.Data.SqlClient

''' <summary>
''' Typed data set behind the form's lists. The tables are created in this order because the form
''' indexes Tables(0) to Tables(3).
''' </summary>
Partial Public Class DataSet1
    Inherits DataSet

    ''' <summary>
    ''' Each table's index in Tables is set by the order of these calls, from 0 to 6.
    ''' CiclosEscolares1 at index 4 is the only one built from its own class, so its rows are
    ''' CiclosEscolares1Row objects. The others get their columns from NuevaTabla.
    ''' </summary>
    Public Sub New()
        Tables.Add(NuevaTabla("TiposExamen", "clave_tipo_examen", GetType(Integer), "nombre", GetType(String)))
        Tables.Add(NuevaTabla("Profesores", "rpe_profesor", GetType(Integer), "profesor", GetType(String)))
        Tables.Add(NuevaTabla("CiclosEscolares", "clave", GetType(String), "periodo", GetType(String)))
        Tables.Add(NuevaTabla("ModalidadPre_Inscripciones", "id_tipo_modalidad", GetType(Integer), "tipo_modalidad", GetType(String)))
        Tables.Add(New CiclosEscolares1DataTable())
        Tables.Add(NuevaTabla("TiposElectivaLibre", "id_tipo_electiva", GetType(Integer), "nombre", GetType(String)))
        ' A single name and type pair gives a table with one column.
        Tables.Add(NuevaTabla("NumeroDeExamenes", "numero_examenes", GetType(Integer)))
    End Sub

    ''' <summary>Columns come in pairs: name, then type.</summary>
    Private Shared Function NuevaTabla(ByVal nombre As String, ByVal ParamArray columnas() As Object) As DataTable
        Dim tabla As New DataTable(nombre)
        ' The loop steps over the arguments two at a time, so they must come in whole pairs. For
        ' example, ("T", "a", GetType(Integer)) runs only with i = 0 and adds column a as Integer.
        ' An odd count makes columnas(i + 1) fall outside the array on the last name. With no
        ' arguments the table has no columns.
        For i As Integer = 0 To columnas.Length - 1 Step 2
            ' The second element of each pair must be a Type, or the CType conversion throws.
            tabla.Columns.Add(CStr(columnas(i)), CType(columnas(i + 1), Type))
        Next
        Return tabla
    End Function

    Public ReadOnly Property TiposExamen() As DataTable
        Get
            ' The table is looked up by the name given in the constructor, so this property does
            ' not depend on the table's position.
            Return Tables("TiposExamen")
        End Get
    End Property

    Public ReadOnly Property Profesores() As DataTable
        Get
            Return Tables("Profesores")
        End Get
    End Property

    Public ReadOnly Property CiclosEscolares() As DataTable
        Get
            Return Tables("CiclosEscolares")
        End Get
    End Property

    Public ReadOnly Property ModalidadPre_Inscripciones() As DataTable
        Get
            Return Tables("ModalidadPre_Inscripciones")
        End Get
    End Property

    Public ReadOnly Property CiclosEscolares1() As CiclosEscolares1DataTable
        Get
            ' The cast succeeds because the constructor added a CiclosEscolares1DataTable, and
            ' that class names itself CiclosEscolares1.
            Return CType(Tables("CiclosEscolares1"), CiclosEscolares1DataTable)
        End Get
    End Property

    Public ReadOnly Property TiposElectivaLibre() As DataTable
        Get
            Return Tables("TiposElectivaLibre")
        End Get
    End Property

    Public ReadOnly Property NumeroDeExamenes() As DataTable
        Get
            Return Tables("NumeroDeExamenes")
        End Get
    End Property

    Public Class CiclosEscolares1DataTable
        Inherits TypedTableBase(Of CiclosEscolares1Row)

        Public Sub New()
            ' This name must match the one used by the CiclosEscolares1 property's lookup.
            TableName = "CiclosEscolares1"
            Columns.Add("clave_ciclo_escolar", GetType(String))
            Columns.Add("periodo", GetType(String))
            Columns.Add("mesInicio", GetType(Integer))
            Columns.Add("mesFin", GetType(Integer))
            Columns.Add("fin_cursos", GetType(Date))
            Columns.Add("ciclo_meses", GetType(String))
        End Sub

        ''' <summary>
        ''' Rows made by NewRow or by an adapter's Fill come out as CiclosEscolares1Row, which is
        ''' what gives the typed properties their access.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New CiclosEscolares1Row(builder)
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(CiclosEscolares1Row)
        End Function
    End Class

    Public Class CiclosEscolares1Row
        Inherits DataRow

        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public ReadOnly Property clave_ciclo_escolar() As String
            Get
                ' CStr throws on DBNull, so reading a row whose value is NULL raises an exception.
                Return CStr(Me("clave_ciclo_escolar"))
            End Get
        End Property

        Public ReadOnly Property periodo() As String
            Get
                Return CStr(Me("periodo"))
            End Get
        End Property
    End Class
End Class

Namespace DataSet1TableAdapters

    ''' <summary>
    ''' Shared part of the seven adapters: fills a table from a stored procedure on
    ''' My.Settings.escolarConnectionString.
    ''' </summary>
    Public MustInherit Class AdaptadorBase
        Inherits System.ComponentModel.Component

        ''' <summary>
        ''' True by default, so each Fill replaces the table's rows.
        ''' </summary>
        Public Property ClearBeforeFill As Boolean = True

        Protected Function Llenar(ByVal tabla As DataTable, ByVal procedimiento As String, ByVal ParamArray parametros() As SqlParameter) As Integer
            ' When this is False, rows are appended. The tables from NuevaTabla have no primary
            ' key, so filling twice adds the same rows twice.
            If ClearBeforeFill Then tabla.Clear()
            ' Each call opens its own connection to the configured database, and Using disposes
            ' both objects even when Fill throws.
            Using conexion As New SqlConnection(My.Settings.escolarConnectionString),
                  adapter As New SqlDataAdapter(procedimiento, conexion)
                adapter.SelectCommand.CommandType = CommandType.StoredProcedure
                adapter.SelectCommand.Parameters.AddRange(parametros)
                ' Fill opens the closed connection itself and closes it again. The return value is
                ' the number of rows it added.
                Return adapter.Fill(tabla)
            End Using
        End Function

        Protected Shared Function Parametro(ByVal nombre As String, ByVal tipo As SqlDbType, ByVal valor As Object) As SqlParameter
            ' A Nothing value is sent as SQL NULL. Boxed Short arguments are never Nothing, so a
            ' zero goes to the server as 0.
            Return New SqlParameter(nombre, tipo) With {.Value = If(valor, DBNull.Value)}
        End Function

        ''' <summary>Parameters of both cycle adapters.</summary>
        Protected Shared Function ParametrosCiclos(ByVal carrera As String, ByVal plan As String, ByVal area As Short, ByVal generacion As Short) As SqlParameter()
            ' The plan string is bound to an Int parameter and converted only when the command
            ' runs, so a non-numeric plan throws inside Fill.
            Return {Parametro("@carrera", SqlDbType.Char, carrera), Parametro("@plan", SqlDbType.Int, plan), Parametro("@area_especializacion", SqlDbType.SmallInt, area), Parametro("@generacion", SqlDbType.Int, generacion)}
        End Function
    End Class

    Public Class TiposExamenTableAdapter
        Inherits AdaptadorBase

        Public Function Fill(ByVal tabla As DataTable) As Integer
            Return Llenar(tabla, "Regresa_TiposExamen")
        End Function
    End Class

    Public Class ProfesoresTableAdapter
        Inherits AdaptadorBase

        Public Function Fill(ByVal tabla As DataTable) As Integer
            Return Llenar(tabla, "Regresa_Profesores")
        End Function
    End Class

    Public Class CiclosEscolaresTableAdapter
        Inherits AdaptadorBase

        Public Function Fill(ByVal tabla As DataTable, ByVal carrera As String, ByVal plan As String, ByVal area As Short, ByVal generacion As Short) As Integer
            ' The same four parameters are sent as in CiclosEscolares1TableAdapter; only the
            ' procedure differs.
            Return Llenar(tabla, "Regresa_CiclosEscolares", ParametrosCiclos(carrera, plan, area, generacion))
        End Function
    End Class

    Public Class CiclosEscolares1TableAdapter
        Inherits AdaptadorBase

        Public Function Fill(ByVal tabla As DataTable, ByVal carrera As String, ByVal plan As String, ByVal area As Short, ByVal generacion As Short) As Integer
            ' This fills the typed CiclosEscolares1 table, including the month and end-of-course
            ' columns.
            Return Llenar(tabla, "Regresa_CiclosPeriodos", ParametrosCiclos(carrera, plan, area, generacion))
        End Function
    End Class

    Public Class ModalidadPre_InscripcionesTableAdapter
        Inherits AdaptadorBase

        Public Function Fill(ByVal tabla As DataTable) As Integer
            Return Llenar(tabla, "Regresa_ModalidadesPreInscripcion")
        End Function
    End Class

    Public Class TiposElectivaLibreTableAdapter
        Inherits AdaptadorBase

        Public Function Fill(ByVal tabla As DataTable) As Integer
            Return Llenar(tabla, "Regresa_TiposElectivaLibre")
        End Function
    End Class

    Public Class NumeroDeExamenesTableAdapter
        Inherits AdaptadorBase

        Public Function Fill(ByVal tabla As DataTable, ByVal clave_materia As String, ByVal carrera As String, ByVal plan As String) As Integer
            ' clave_materia is a string bound to an Int parameter, so a non-numeric key throws
            ' when Fill runs.
            Return Llenar(tabla, "Regresa_NumeroDeExamenes", Parametro("@clave_materia", SqlDbType.Int, clave_materia), Parametro("@carrera", SqlDbType.Char, carrera), Parametro("@plan", SqlDbType.Int, plan))
        End Function
    End Class

End Namespace
