' SUSTITUTO (stand-in) de SQL Server: las tablas de la base escolar en memoria, cargadas de un
' archivo de texto, y los procedimientos almacenados que llama el formulario, hechos sobre ellas.
'
' Formato del archivo: "[tabla]", luego una línea con las columnas "nombre[:int|:fecha]" separadas
' por "|", luego una línea por fila. NULL es un valor nulo; "#" empieza un comentario.
Imports System.Globalization

''' <summary>
''' Loads tables from text lines into DataTables, one per "[name]" header with its column line, and
''' serves stored procedure names through Ejecutar, which matches the lower-cased name to filtered
''' copies made by Seleccionar. Ejecutar first stores the call's parameters in a field that Igual,
''' Texto and InsertaKardex read afterwards, so these helpers give correct matches only during an
''' Ejecutar call. Each result set becomes a DataTable in the returned list, and inserts and updates
''' change the loaded tables in place.
''' </summary>
Public Class Procedimientos
    Public ReadOnly Property Tablas As New Dictionary(Of String, DataTable)(StringComparer.OrdinalIgnoreCase)
    Private parametros As Dictionary(Of String, Object)

    Public Sub New(ByVal lineas As IEnumerable(Of String))
        Dim tabla As DataTable = Nothing
        For Each linea As String In lineas.Select(Function(l) l.Trim()).Where(Function(l) l <> "" AndAlso Not l.StartsWith("#"))
            If linea.StartsWith("[") Then
                tabla = New DataTable(linea.Trim("["c, "]"c))
                Tablas.Add(tabla.TableName, tabla)
            ElseIf tabla.Columns.Count = 0 Then
                For Each columna As String In linea.Split("|"c)
                    Dim partes As String() = columna.Split(":"c)
                    tabla.Columns.Add(partes(0), If(partes.Length = 1, GetType(String), If(partes(1) = "int", GetType(Integer), GetType(Date))))
                Next
            Else
                Dim valores As String() = linea.Split("|"c)
                Dim fila As DataRow = tabla.NewRow()
                For i As Integer = 0 To tabla.Columns.Count - 1
                    If valores(i) <> "NULL" Then fila(i) = Convert.ChangeType(valores(i), tabla.Columns(i).DataType, CultureInfo.InvariantCulture)
                Next
                tabla.Rows.Add(fila)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Ejecuta un procedimiento; regresa sus resultados en orden: un DataTable por cada conjunto de
    ''' filas y un Integer por cada instrucción que modificó filas.
    ''' </summary>
    Public Function Ejecutar(ByVal nombre As String, ByVal parametros As Dictionary(Of String, Object)) As List(Of Object)
        Me.parametros = parametros
        Select Case nombre.ToLowerInvariant()
            Case "regresa_tiposexamen"
                Return Resultados(Seleccionar("tipos_examen", Nothing, "clave_tipo_examen", "nombre"))
            Case "regresa_profesores"
                Return Resultados(Seleccionar("profesores", Nothing, "rpe_profesor", "profesor"))
            Case "regresa_modalidadespreinscripcion"
                Return Resultados(Seleccionar("modalidades", Nothing, "id_tipo_modalidad", "tipo_modalidad"))
            Case "regresa_tiposelectivalibre"
                Return Resultados(Seleccionar("tipos_electiva", Nothing, "id_tipo_electiva", "nombre"))
            Case "regresa_ciclosperiodos"
                Return Resultados(CiclosDeLaCarrera("clave_ciclo_escolar", "periodo", "mesInicio", "mesFin", "fin_cursos", "ciclo_meses"))
            Case "regresa_ciclosescolares"
                Dim ciclos As DataTable = CiclosDeLaCarrera("clave_ciclo_escolar", "periodo")
                Dim combo As New DataTable()
                combo.Columns.Add("clave")
                combo.Columns.Add("periodo")
                For Each fila As DataRow In ciclos.Rows
                    Dim valor As String = fila("clave_ciclo_escolar") & " - " & fila("periodo")
                    combo.Rows.Add(valor, valor)
                Next
                Return Resultados(combo)
            Case "regresa_numerodeexamenes"
                Return Resultados(Seleccionar("materias", Function(f) Igual(f, "clave_materia") AndAlso Igual(f, "clave_carrera", "@carrera") AndAlso Igual(f, "plan"), "numero_examenes"))
            Case "regresa_claves_ingles"
                Return Resultados(Seleccionar("materias", Function(f) CInt(f("ingles")) = 1, "clave_materia"))
            Case "consulta_materia_inscrita_preinscrita"
                Dim columnas As String() = {"clave_materia_insertar", "clave_materia_revalidada", "clave_materia_intermedia", "clave_ciclo_escolar", "periodo", "id_tipo_electiva"}
                Return Resultados(Seleccionar("inscripciones", Function(f) Igual(f, "clave_unica"), columnas),
                                  Seleccionar("preinscripciones", Function(f) Igual(f, "clave_unica"), columnas),
                                  Seleccionar("kardex", Function(f) Igual(f, "clave_unica"), "clave_materia", "clave_tipo_examen", "clave_ciclo_escolar", "periodo"),
                                  Seleccionar("tipos_electiva", Nothing, "id_tipo_electiva", "nombre"))
            Case "regresamateriakardex_x_claveunicaxcicloxperiodo2"
                ' Sin @ciclo ni @periodo regresa los registros de todos los ciclos.
                Return Resultados(Seleccionar("kardex", Function(f) DelAlumnoYMateria(f) AndAlso
                                                  (Not parametros.ContainsKey("@ciclo") OrElse Igual(f, "clave_ciclo_escolar", "@ciclo")) AndAlso
                                                  (Not parametros.ContainsKey("@periodo") OrElse Igual(f, "periodo")),
                                              "clave_materia", "clave_ciclo_escolar", "periodo", "clave_tipo_examen", "calificacion", "fecha_acta", "estado_materia",
                                              "numero_oportunidad", "id_tipo_modalidad", "mesregularizacion", "rpe_profesor", "clave_grupo"))
            Case "existe_calificacion_aprobatoria2"
                Dim existe As Boolean = Tablas("kardex").AsEnumerable().Any(Function(f) DelAlumnoYMateria(f) AndAlso CStr(f("estado_materia")) = "A")
                Return Resultados(Valor("existe", If(existe, 1, 0)))
            Case "inserta_kardex_directo6"
                Return Resultados(Valor("resultado", InsertaKardex()))
            Case "verificar_regusxcarrera"
                Return Resultados(Seleccionar("planes", Function(f) Igual(f, "clave_carrera") AndAlso Igual(f, "plan"), "regularizaciones"))
            Case "regresa_observaciones"
                Return Resultados(Seleccionar("alumnos", Function(f) Igual(f, "clave_unica"), "observaciones"))
            Case "actualiza_observaciones"
                Dim alumnos As DataRow() = Tablas("alumnos").AsEnumerable().Where(Function(f) Igual(f, "clave_unica")).ToArray()
                For Each alumno As DataRow In alumnos
                    alumno("observaciones") = parametros("@cadena_autorizo")
                Next
                Return New List(Of Object) From {alumnos.Length}
            Case Else
                ' An unknown name throws InvalidOperationException here, unlike SQL Server, which
                ' reports a missing stored procedure as a SqlException.
                Throw New InvalidOperationException("No se encontró el procedimiento almacenado '" & nombre & "'.")
        End Select
    End Function

    ''' <summary>
    ''' Escribe el registro del kardex: 1 si es nuevo; si ya hay uno de la misma materia, ciclo,
    ''' periodo, tipo de examen y mes lo actualiza y regresa 5 cuando cambió la calificación, 2 si no.
    ''' </summary>
    Private Function InsertaKardex() As Integer
        Dim kardex As DataTable = Tablas("kardex")
        Dim fila As DataRow = kardex.AsEnumerable().FirstOrDefault(Function(f) DelAlumnoYMateria(f) AndAlso Igual(f, "clave_ciclo_escolar", "@ciclo") AndAlso
                                                                        Igual(f, "periodo") AndAlso Igual(f, "clave_tipo_examen", "@tipo_examen") AndAlso Igual(f, "mesregularizacion", "@mes"))
        Dim resultado As Integer = 1
        If fila Is Nothing Then
            fila = kardex.NewRow()
            kardex.Rows.Add(fila)
        Else
            resultado = If(CStr(fila("calificacion")) <> Texto("@calif"), 5, 2)
        End If
        Dim columnas As String(,) = {{"clave_unica", "@clave_unica"}, {"clave_materia", "@clave_materia"}, {"clave_carrera", "@carrera"}, {"plan", "@plan"},
                                     {"clave_grupo", "@clave_grupo"}, {"clave_ciclo_escolar", "@ciclo"}, {"periodo", "@periodo"}, {"clave_tipo_examen", "@tipo_examen"},
                                     {"numero_oportunidad", "@num_oportunidad"}, {"calificacion", "@calif"}, {"estado_materia", "@edo_materia"},
                                     {"rpe_profesor", "@rpe_profesor"}, {"fecha_acta", "@fecha_acta"}, {"id_tipo_modalidad", "@id_tipo_modalidad"},
                                     {"mesregularizacion", "@mes"}, {"generacion", "@generacion"}, {"id_tipo_electiva", "@id_tipo_electiva"}, {"modifico", "@modifico"}}
        For i As Integer = 0 To columnas.GetLength(0) - 1
            Dim valor As Object = parametros(columnas(i, 1))
            fila(columnas(i, 0)) = If(TypeOf valor Is String, CStr(valor).Trim(), valor)
        Next
        Return resultado
    End Function

    Private Function CiclosDeLaCarrera(ByVal ParamArray columnas() As String) As DataTable
        Dim ciclos As DataTable = Seleccionar("ciclos", Function(f) Igual(f, "clave_carrera", "@carrera"), columnas)
        ciclos.DefaultView.Sort = "clave_ciclo_escolar DESC, periodo DESC"
        Return ciclos.DefaultView.ToTable()
    End Function

    Private Function DelAlumnoYMateria(ByVal f As DataRow) As Boolean
        Return Igual(f, "clave_unica") AndAlso Igual(f, "clave_materia") AndAlso Igual(f, "clave_carrera", "@carrera") AndAlso Igual(f, "plan")
    End Function

    ''' <summary>La columna es igual al parámetro del mismo nombre, o al indicado.</summary>
    Private Function Igual(ByVal fila As DataRow, ByVal columna As String, Optional ByVal parametro As String = Nothing) As Boolean
        Dim valor As Object = fila(columna)
        ' Both sides are trimmed of leading and trailing spaces and compared as strings, unlike
        ' SQL Server, whose equality ignores only trailing spaces, so " 12" and "12" match here
        ' but not there.
        Return valor IsNot DBNull.Value AndAlso CStr(valor).Trim() = Texto(If(parametro, "@" & columna))
    End Function

    Private Function Texto(ByVal parametro As String) As String
        Dim valor As Object = Nothing
        If Not parametros.TryGetValue(parametro, valor) OrElse valor Is DBNull.Value Then Return Nothing
        Return CStr(valor).Trim()
    End Function

    Private Function Seleccionar(ByVal origen As String, ByVal filtro As Func(Of DataRow, Boolean), ByVal ParamArray columnas() As String) As DataTable
        Dim tabla As DataTable = Tablas(origen)
        Dim resultado As New DataTable()
        For Each columna As String In columnas
            resultado.Columns.Add(columna, tabla.Columns(columna).DataType)
        Next
        For Each fila As DataRow In tabla.Rows
            If filtro Is Nothing OrElse filtro(fila) Then resultado.Rows.Add(columnas.Select(Function(c) fila(c)).ToArray())
        Next
        Return resultado
    End Function

    Private Shared Function Valor(ByVal columna As String, ByVal numero As Integer) As DataTable
        Dim tabla As New DataTable()
        tabla.Columns.Add(columna, GetType(Integer))
        tabla.Rows.Add(numero)
        Return tabla
    End Function

    Private Shared Function Resultados(ByVal ParamArray tablas() As DataTable) As List(Of Object)
        Return New List(Of Object)(tablas)
    End Function
End Class
