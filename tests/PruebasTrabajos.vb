Imports System.Reflection

''' <summary>Una prueba por cada trabajo del diálogo, como lo usan su llamador y su usuario.</summary>
Public Class PruebasTrabajos

    ''' <summary>
    ''' Reads one column from each bound DataRowView item and turns it into a string with CStr, so
    ''' lists compare the same whatever the column type.
    ''' </summary>
    Private Shared Function Valores(ByVal combo As ComboBox, ByVal columna As String) As List(Of String)
        Return combo.Items.Cast(Of DataRowView)().Select(Function(r) CStr(r(columna))).ToList()
    End Function

    <Fact>
    Public Sub AbreConSusListasLlenas()
        Using e As New Escenario()
            Dim dialogo = e.Abrir("200001", "1101")
            Assert.Equal("CÁLCULO DIFERENCIAL ( 1101 )", dialogo.lab_nombre_materia.Text)
            ' Values are compared in the order the combos are filled. The "-1" entries in the
            ' professor and intake lists are placeholder rows that come before the real ones.
            Assert.Equal({"0", "1", "2", "3", "4", "5", "12", "13"}, Valores(dialogo.cb_tipo_examen, "clave_tipo_examen"))
            Assert.Equal({"1000-2000 - S1", "2023-2024 - 02", "2023-2024 - 01", "2022-2023 - 02", "2022-2023 - 01", "2019-2020 - 01"}, Valores(dialogo.cb_ciclo_periodo, "periodo"))
            Assert.Equal({"-1", "1001", "1002", "1003"}, Valores(dialogo.cb_profesor, "rpe_profesor"))
            Assert.Equal({"-1", "10", "11", "12", "13", "14"}, Valores(dialogo.cb_tipo_ingreso, "id_tipo_modalidad"))
            Assert.Equal(New Date(2019, 1, 1), dialogo.dtp_fecha.MinDate)
            Assert.True(dialogo.dv_calificaciones.Columns.Contains("ordinario"))
            ' Subject 1101 is not an elective, so the modality selector stays hidden.
            Assert.False(dialogo.cbTipoModalidad.Visible)
            Assert.Empty(e.Mensajes)

            ' Una materia de menos de 3 exámenes no ofrece extraordinario ni título; una electiva
            ' muestra su modalidad.
            Assert.Equal({"0", "1", "4", "5", "12", "13"}, Valores(e.Abrir("200001", "1102").cb_tipo_examen, "clave_tipo_examen"))
            ' The elective's modality list starts with the "Elegir" placeholder.
            Dim electiva = e.Abrir("200003", "1201")
            Assert.True(electiva.cbTipoModalidad.Visible)
            Assert.Equal({"Elegir", "PRESENCIAL", "EN LÍNEA"}, Valores(electiva.cbTipoModalidad, "nombre"))
        End Using
    End Sub

    Private Shared Sub Teclear(ByVal dialogo As Inserta_Kardex_Directo.FInsertaKardexDirecto, ByVal texto As String)
        dialogo.tb_calificacion.Text = texto
        ' OnKeyPress is protected, so reflection calls it with character 13 (Enter) to raise
        ' KeyPress as if the user had typed it.
        GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dialogo.tb_calificacion, {New KeyPressEventArgs(ChrW(13))})
    End Sub

    <Fact>
    Public Sub CalificacionTecleadaSeFormatea()
        Using e As New Escenario()
            Dim dialogo = e.Abrir("200001", "1101")
            Teclear(dialogo, "8")
            ' A whole number is reformatted with one decimal: "8" becomes "8.0". "NP" is kept as
            ' typed.
            Assert.Equal("8.0", dialogo.tb_calificacion.Text)
            Teclear(dialogo, "NP")
            Assert.Equal("NP", dialogo.tb_calificacion.Text)
            Assert.Empty(e.Mensajes)
            Teclear(dialogo, "11")
            Teclear(dialogo, "AC")
            ' The two texts differ only in the accent on "válida": "11" gives the first and "AC"
            ' the second, so each exact string is checked.
            Assert.Equal({"AVISO: calificación no válida", "AVISO: calificación no valida"}, e.Mensajes)
        End Using
    End Sub

    <Fact>
    Public Sub InsertaLaCalificacionEnElKardex()
        Using e As New Escenario()
            Dim dialogo = e.Nuevo("200001", "1101")
            Dim actualizada As Boolean
            ' MuestraDialogo runs the callback while the dialog is shown, then returns the data
            ' set and sets the flag passed by reference.
            Dim regresado = e.MuestraDialogo(dialogo, Sub()
                                                          dialogo.tbxObservaciones.Text = "Presentó en ventanilla"
                                                          e.Insertar(dialogo, 1, "2023-2024 - 01", #10/15/2023#, "8")
                                                          ' After a successful insert, the button and the
                                                          ' grade box are disabled so the same grade cannot be
                                                          ' sent twice.
                                                          Assert.False(dialogo.b_insertar.Enabled)
                                                          Assert.False(dialogo.tb_calificacion.Enabled)
                                                      End Sub, actualizada)
            Assert.Empty(e.Mensajes)
            Assert.True(actualizada)
            ' The returned data set is the same instance the scenario holds, not a copy.
            Assert.Same(e.Datos, regresado)
            Dim registro = Assert.Single(e.Kardex(200001))
            Assert.Equal("8.0", registro("calificacion"))
            Assert.Equal("A", registro("estado_materia"))
            Assert.Equal(1, registro("numero_oportunidad"))
            Assert.Equal(#10/15/2023#, registro("fecha_acta"))
            Dim fila = Assert.Single(e.Calificaciones.Rows.Cast(Of DataRow))
            Assert.Equal({"GARCÍA LÓPEZ JUAN", "1001", "2023-2024", "01", "000", "8.0"}, {fila("profesor"), fila("rpeProfesor"), fila("cicloEscolar"), fila("periodo"), fila("claveGrupo"), fila("ordinario")})
            ' The note is appended as a space, a line break, today's date as dd/MM/yyyy, two
            ' spaces and the typed text.
            Assert.Equal(" " & vbCrLf & Date.Now.ToString("dd/MM/yyyy") & "  Presentó en ventanilla", e.Observaciones(200001))
        End Using
    End Sub

    <Fact>
    Public Sub CancelarCierraYRegresaElDataSet()
        Using e As New Escenario()
            Dim dialogo = e.Nuevo("200001", "1101")
            ' The flag starts True, so the assertion below shows the dialog itself reset it when
            ' closed without an insert.
            Dim actualizada As Boolean = True
            Assert.Same(e.Datos, e.MuestraDialogo(dialogo, Sub() Assert.True(dialogo.Visible), actualizada))
            Assert.False(actualizada)
            Assert.False(dialogo.Visible)
        End Using
    End Sub
    <Fact>
    Public Sub RegularizacionPideMesUnaPorMesYTopeDeLaCarrera()
        Using e As New Escenario()
            Dim dialogo = e.Abrir("200002", "1101")
            ' Row 2 of the layout holds the month selector and has zero height until
            ' regularization (type 4) is chosen.
            Assert.Equal(0, dialogo.lytInformacion.RowStyles(2).Height)
            dialogo.cb_tipo_examen.SelectedValue = 4
            Assert.True(dialogo.cb_mes.Visible)
            Assert.True(dialogo.lytInformacion.RowStyles(2).Height > 0)
            ' The first attempt has no month, so it is refused. November is then stored as
            ' opportunity 1, a second November in the same cycle is refused, and December becomes
            ' opportunity 2.
            e.Insertar(dialogo, 4, "2023-2024 - 01", #11/20/2023#, "5")
            e.Insertar(dialogo, 4, "2023-2024 - 01", #11/20/2023#, "5", "Noviembre")
            e.Insertar(dialogo, 4, "2023-2024 - 01", #11/22/2023#, "5", "Noviembre")
            e.Insertar(dialogo, 4, "2023-2024 - 01", #12/5/2023#, "5", "Diciembre")
            ' El mismo mes en otro ciclo no cuenta como repetido; lo detiene el tope de la carrera.
            e.Insertar(dialogo, 4, "2022-2023 - 01", #11/20/2022#, "5", "Noviembre")
            Assert.Equal({"AVISO: Es necesario que seleccione el MES",
                          "AVISO: Ya tiene registrado el REGULARIZACIÓN en el ciclo",
                          "AVISO: Solamente tienes: 2. no es posible insertar esta calificación en oportunidad: 3"}, e.Mensajes)
            Dim regularizaciones = e.Kardex(200002).Where(Function(r) CInt(r("clave_tipo_examen")) = 4).ToList()
            ' Each stored regularization is keyed as "cycle month opportunity", for example
            ' "2023-2024 12 2".
            Assert.Equal({"2023-2024 11 1", "2023-2024 12 2"}, regularizaciones.Select(Function(r) r("clave_ciclo_escolar") & " " & r("mesregularizacion") & " " & r("numero_oportunidad")))
            Dim fila = Assert.Single(e.Calificaciones.Rows.Cast(Of DataRow))
            Assert.Equal({"2023-2024", "5.0"}, {fila("cicloEscolar"), fila("regularizacion")})
        End Using
    End Sub

    <Fact>
    Public Sub ExamenDirectoRechazadoSiSeInscribioOCurso()
        Using e As New Escenario()
            e.Insertar(e.Abrir("200003", "1201"), 12, "2023-2024 - 01", #10/15/2023#, "8")
            e.Insertar(e.Abrir("200002", "1101"), 13, "2023-2024 - 01", #10/15/2023#, "AC")
            e.Insertar(e.Abrir("200004", "1102"), 12, "2023-2024 - 01", #10/15/2023#, "9")
            ' In order, the refusals are: a type-12 exam on a subject inscribed in that cycle; a
            ' type-13 exam on one already taken; and a type-12 exam when a type-12 record already
            ' exists in 2022-2023-02.
            Assert.Equal({"ERROR: INSCRITA en: 2023-2024-01" & vbCrLf & vbCrLf & "Este examen no permite haberla tenido inscrita.",
                          "ERROR: La materia ya fué CURSADA en: 2023-2024-01" & vbCrLf & vbCrLf & "Este examen no permite haberla cursado.",
                          "ERROR: Ya tiene un registro con ese tipo de examen en: 2022-2023-02" & vbCrLf & vbCrLf & "Este examen no permite tener otro registro con el mismo tipo de examen a registrar."}, e.Mensajes)
            Assert.Empty(e.Kardex(200003))
            ' Students 200002 and 200004 each keep only the single record they had before the
            ' test.
            Assert.Single(e.Kardex(200002))
            Assert.Single(e.Kardex(200004))
        End Using
    End Sub

    <Fact>
    Public Sub ElCicloMuestraSusMeses()
        Using e As New Escenario()
            Dim dialogo = e.Abrir("200001", "1101")
            dialogo.cb_ciclo_periodo.SelectedValue = "2022-2023 - 02"
            ' Period 02 covers January to June of the cycle's second year, so 2022-2023 shows
            ' 2023.
            Assert.Equal("ENERO - JUNIO 2023", dialogo.lab_periodo.Text)
            dialogo.cb_ciclo_periodo.SelectedValue = "2019-2020 - 01"
            ' Period 01 covers August to December of the first year, so 2019-2020 shows 2019.
            Assert.Equal("AGOSTO - DICIEMBRE 2019", dialogo.lab_periodo.Text)
        End Using
    End Sub
End Class
