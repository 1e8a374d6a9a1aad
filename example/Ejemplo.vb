' Ejemplo de uso de la biblioteca: hace la parte del programa que la llama. Arma la tabla de
' calificaciones del alumno en una rejilla, la tabla DTCampos y la lista de materias, abre el
' diálogo y, al cerrarse, escribe si se actualizó y las filas de la tabla.
' Uso: Ejemplo.exe [cadena de conexión] [clave única] [clave de materia]
Imports Inserta_Kardex_Directo

Module Ejemplo
    Sub Main(ByVal args() As String)
        Dim cadena As String = If(args.Length > 0, args(0), "Data Source=127.0.0.1,1433;Initial Catalog=escolar;User ID=escolar;Password=escolar")
        Dim clave_unica As String = If(args.Length > 1, args(1), "200001")
        Dim clave_materia As String = If(args.Length > 2, args(2), "1101")

        Dim ds As New DataSet()
        Dim calificaciones As DataTable = ds.Tables.Add("Calificaciones")
        For Each columna As String In {"profesor", "rpeProfesor", "cicloEscolar", "periodo", "claveGrupo", "mesRegularizacion", "tipoModalidadP", "tipoModalidadK",
                                       "ordinario", "extraordinario", "titulo", "regularizacion", "pasantia", "acreditacion", "documento"}
            calificaciones.Columns.Add(columna)
        Next
        ' Tipo de examen (como texto) -> columna de calificación.
        Dim campos As New DataTable()
        campos.Columns.Add("id")
        campos.Columns.Add("variable")
        For Each par As String In {"1|ordinario", "2|extraordinario", "3|titulo", "4|regularizacion", "5|pasantia", "12|acreditacion", "13|documento"}
            campos.Rows.Add(par.Split("|"c))
        Next
        Dim materias As New ArrayList From {New String() {"1101", "CÁLCULO DIFERENCIAL"}, New String() {"1102", "PROGRAMACIÓN"},
                                            New String() {"1201", "ELECTIVA DE HUMANIDADES"}, New String() {"1301", "INGLÉS I"}}

        Dim padre As New Form With {.Text = "Kardex del alumno " & clave_unica, .Width = 1200, .Height = 720, .StartPosition = FormStartPosition.CenterScreen}
        Dim rejilla As New DataGridView With {.Dock = DockStyle.Fill, .DataSource = calificaciones}
        padre.Controls.Add(rejilla)
        AddHandler padre.Shown,
            Sub()
                Dim dialogo As New FInsertaKardexDirecto(False, clave_materia, materias, New ArrayList, New ArrayList, "ING", "2013", clave_unica, "EJEMPLO", cadena,
                                                         1, 1, 0, 1, 2020, 0, rejilla, True, "L"c, "", clave_materia = "1201", False, "015", campos, 0)
                Dim actualizada As Boolean
                dialogo.MuestraDialogo(ds, padre, actualizada)
                Console.WriteLine("actualizada = " & actualizada)
                For Each fila As DataRow In calificaciones.Rows
                    Console.WriteLine(String.Join(" | ", fila.ItemArray))
                Next
                padre.Close()
            End Sub
        Application.Run(padre)
    End Sub
End Module
