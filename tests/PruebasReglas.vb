''' <summary>Las reglas en que descansan los trabajos: validaciones, prioridades y repeticiones.</summary>
Public Class PruebasReglas

    <Fact>
    Public Sub CadaCampoVacioTieneSuMensaje()
        Using e As New Escenario()
            Dim dialogo = e.Abrir("200001", "1101")
            ' The first click comes before any step, so it sees every field empty; each later
            ' click comes after one more field is filled. The final no-op step lets a sixth click
            ' run with every selection made, so only the grade is missing. Six clicks give the six
            ' messages below, in this order.
            Dim pasos As Action() = {Sub() dialogo.cb_tipo_examen.SelectedValue = 1,
                                     Sub() dialogo.cb_ciclo_periodo.SelectedValue = "2023-2024 - 01",
                                     Sub() dialogo.cb_profesor.SelectedValue = 1001,
                                     Sub() dialogo.cb_tipo_ingreso.SelectedValue = 12,
                                     Sub() dialogo.dtp_fecha.Checked = True,
                                     Sub() Return}
            For Each paso As Action In pasos
                dialogo.b_insertar.PerformClick()
                paso()
            Next
            Assert.Equal({"AVISO: Es necesario que Seleccione el tipo de EXAMEN", "AVISO: Es necesario que Seleccione el CICLO Y PERIODO",
                          "AVISO: Es necesario que Seleccione el PROFESOR", "AVISO: Es necesario que Seleccione el TIPO DE INGRESO",
                          "AVISO: Es necesario que Seleccione la FECHA", "AVISO: Es necesario que capture la CALIFICACION"}, e.Mensajes)
            ' Every click stopped at validation, so nothing reached the kardex.
            Assert.Empty(e.Kardex(200001))
        End Using
    End Sub

    <Fact>
    Public Sub LaCalificacionSeValidaSegunElTipoDeExamen()
        Using e As New Escenario()
            Dim dialogo = e.Abrir("200001", "1102")
            ' Each attempt is expected to fail with one message, in order. With exam type 1, "11"
            ' is out of range and "AC" is not a number. Type 13 refuses "8", and type 12 refuses
            ' the letters "AB".
            e.Insertar(dialogo, 1, "2023-2024 - 01", #10/15/2023#, "11")
            e.Insertar(dialogo, 1, "2023-2024 - 01", #10/15/2023#, "AC")
            e.Insertar(dialogo, 13, "2023-2024 - 01", #10/15/2023#, "8")
            e.Insertar(dialogo, 12, "2023-2024 - 01", #10/15/2023#, "AB")
            Assert.Equal({"ERROR: NO es permitida esta Calificación", "ERROR: Solamente se Permiten Números",
                          "ERROR: NO es permitida esta Calificación", "ERROR: Solamente se Permiten Números"}, e.Mensajes)
            Assert.Empty(e.Kardex(200001))
        End Using
    End Sub

    <Fact>
    Public Sub FechaFueraDelCicloYCicloAnteriorALaGeneracion()
        Using e As New Escenario()
            Dim dialogo = e.Abrir("200001", "1101")
            ' Cycle period 01 covers August to December of the first year (see
            ' ElCicloMuestraSusMeses), so March 2023 falls outside 2023-2024 - 01.
            e.Insertar(dialogo, 1, "2023-2024 - 01", #3/10/2023#, "8")
            ' This date does fit the 2019-2020 - 01 cycle, but that cycle starts before the
            ' student's 2020 generation, which gives the second message.
            e.Insertar(dialogo, 1, "2019-2020 - 01", #10/10/2019#, "8")
            Assert.Equal({"ERROR: La FECHA no es válida, es necesario que se encuentre dentro de los meses del ciclo y periodo",
                          "AVISO: El año del ciclo escolar, no puede ser menor que la generación: 2020 del alumno."}, e.Mensajes)
            Assert.Empty(e.Kardex(200001))
        End Using
    End Sub

    <Fact>
    Public Sub ExtraordinarioTrasOrdinarioYPrioridadDeTipos()
        Using e As New Escenario()
            ' Seeds the grade summary with one row whose "ordinario" is "5.5", so the
            ' extraordinary grade should update this row rather than add another.
            e.Calificaciones.Rows.Add("GARCÍA LÓPEZ JUAN", "1001", "2023-2024", "01", "000", "0", Nothing, "12", "5.5")
            Dim dialogo = e.Abrir("200002", "1101")
            ' Whitespace-only observations must leave the stored text untouched, as the "Alumno
            ' regular" check below confirms.
            dialogo.tbxObservaciones.Text = "   "
            ' An extraordinary after the seeded ordinary is accepted silently and fills
            ' "extraordinario" as "7.0" on the same summary row.
            e.Insertar(dialogo, 2, "2023-2024 - 01", #12/15/2023#, "7")
            Assert.Empty(e.Mensajes)
            Dim fila = Assert.Single(e.Calificaciones.Rows.Cast(Of DataRow))
            Assert.Equal({"5.5", "7.0"}, {fila("ordinario"), fila("extraordinario")})
            Assert.Equal("Alumno regular", e.Observaciones(200002))

            ' Once an extraordinary exists, a new ordinary in the same cycle is refused.
            e.Insertar(e.Abrir("200002", "1101"), 1, "2023-2024 - 01", #12/1/2023#, "8")
            Assert.Equal({"AVISO: Ya tiene registrada calificación de EXTRAORDINARIO, favor de eliminarla antes"}, e.Mensajes)
            ' Two records: the one student 200002 already had before the test, plus the new
            ' extraordinary.
            Assert.Equal(2, e.Kardex(200002).Length)
        End Using
    End Sub

    <Fact>
    Public Sub TiposDeExamenRepetidosOFueraDeOrden()
        Using e As New Escenario()
            ' Student 200002 already has an ordinary in this cycle, which gives the first message.
            e.Insertar(e.Abrir("200002", "1101"), 1, "2023-2024 - 01", #12/1/2023#, "8")
            ' Answers "No" to the confirmation, so the extraordinary without an ordinary is
            ' dropped after the question is asked.
            e.Respuesta = "No"
            e.Insertar(e.Abrir("200001", "1101"), 2, "2023-2024 - 01", #12/1/2023#, "7")
            Dim dialogo = e.Abrir("200001", "1101")
            ' The ordinary "4" is accepted without a message, and the extraordinary "7" that
            ' follows is refused for its grade.
            e.Insertar(dialogo, 1, "2023-2024 - 01", #12/1/2023#, "4")
            e.Insertar(dialogo, 2, "2023-2024 - 01", #12/8/2023#, "7")
            ' Student 200004's only prior record is a direct exam, so a regularization is refused
            ' even with its month chosen.
            e.Insertar(e.Abrir("200004", "1102"), 4, "2023-2024 - 01", #12/8/2023#, "7", "Diciembre")
            Assert.Equal({"AVISO: Ya tiene registrado el ORDINARIO en el ciclo",
                          "PREGUNTA: No tiene Registrada calificación de ORDINARIO" & vbCrLf & vbCrLf & "¿Desea registrar el EXTRAORDINARIO, aún así ?",
                          "AVISO: La calificación no es válida para EXTRAORDINARIO",
                          "AVISO: Tipo de exámen no válido.Debe tener registrado otro exámen, para registrar un REGULARIZACIÓN."}, e.Mensajes)
            ' Of all attempts for 200001, only the ordinary graded 4 was stored, formatted as
            ' "4.0".
            Assert.Equal({"4.0"}, e.Kardex(200001).Select(Function(r) r("calificacion")))
            Assert.Single(e.Kardex(200002))
            Assert.Single(e.Kardex(200004))
        End Using
    End Sub

    <Fact>
    Public Sub CalificacionAprobatoriaDosVecesSeRechaza()
        Using e As New Escenario()
            e.Insertar(e.Abrir("200001", "1101"), 1, "2023-2024 - 01", #10/15/2023#, "9")
            ' The second approving grade is refused even though it sits in a different cycle, so
            ' the check spans cycles.
            e.Insertar(e.Abrir("200001", "1101"), 1, "2022-2023 - 02", #3/10/2023#, "9")
            Assert.Equal({"ERROR: Existe ya una calificación APROBATORIA"}, e.Mensajes)
            Assert.Single(e.Kardex(200001))
        End Using
    End Sub

    <Fact>
    Public Sub LaElectivaPideModalidadYRespetaLaDeSuInscripcion()
        Using e As New Escenario()
            Dim dialogo = e.Abrir("200003", "1201")
            ' No modality is chosen yet on this elective, so the first attempt stops there.
            e.Insertar(dialogo, 1, "2023-2024 - 01", #10/15/2023#, "5")
            dialogo.cbTipoModalidad.SelectedValue = 2
            ' The modality chosen here differs from how the subject was registered in this cycle,
            ' which gives the inscription error.
            e.Insertar(dialogo, 1, "2023-2024 - 01", #10/15/2023#, "5")
            dialogo.cbTipoModalidad.SelectedValue = 2
            ' In period 02 the conflict is with the pre-inscription instead, and the message says
            ' so.
            e.Insertar(dialogo, 1, "2023-2024 - 02", #3/15/2024#, "5")
            Assert.Equal({"AVISO: Es necesario seleccionar el tipo de modalidad.",
                          "ERROR: No se puede insertar la calificación. Es necesario eliminar la inscripción de la materia." & vbCrLf & vbCrLf & "INSCRITA en: 2023-2024-01" & vbCrLf & vbCrLf & " como: PRESENCIAL",
                          "ERROR: No se puede insertar la calificación. Es necesario cambiar la pre-inscripción de la materia." & vbCrLf & vbCrLf & "PREINSCRITA en: 2023-2024-02" & vbCrLf & vbCrLf & " como: PRESENCIAL"}, e.Mensajes)
            dialogo.cbTipoModalidad.SelectedValue = 1
            ' The modality matching the inscription is accepted and stored as "id_tipo_electiva"
            ' 1.
            e.Insertar(dialogo, 1, "2023-2024 - 01", #10/15/2023#, "5")
            Assert.Equal(1, Assert.Single(e.Kardex(200003))("id_tipo_electiva"))
        End Using
    End Sub

    <Fact>
    Public Sub SiFallaLaConsultaDeInscripcionOLaDeOportunidadNoSeInserta()
        Using e As New Escenario()
            ' Keeps the table so it can be put back after the first check.
            Dim inscripciones As DataTable = e.Servidor.Procedimientos.Tablas("inscripciones")
            ' With "inscripciones" removed, the inscription lookup fails. The test expects the raw
            ' SqlException text first and then a generic validation message.
            e.Servidor.Procedimientos.Tablas.Remove("inscripciones")
            Dim dialogo = e.Abrir("200001", "1101")
            e.Insertar(dialogo, 1, "2023-2024 - 01", #10/15/2023#, "8")
            Assert.Equal(2, e.Mensajes.Count)
            Assert.StartsWith("ERROR: System.Data.SqlClient.SqlException", e.Mensajes(0))
            Assert.Equal("ERROR: Ocurrió un excepción al validar.", e.Mensajes(1))
            Assert.Empty(e.Kardex(200001))

            ' Sin servidor en la cadena que usa el cálculo de la oportunidad.
            e.Servidor.Procedimientos.Tablas.Add("inscripciones", inscripciones)
            e.Mensajes.Clear()
            ' Binding to port 0 gets a free loopback port. Stopping the listener leaves nothing
            ' listening there, so connecting fails, and the 2-second timeout keeps the failure
            ' fast.
            Dim libre As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
            libre.Start()
            Dim puerto As Integer = CType(libre.LocalEndpoint, Net.IPEndPoint).Port
            libre.Stop()
            Global.Inserta_Kardex_Directo.My.MySettings.Default.ChangeConnectionString = "Data Source=127.0.0.1," & puerto & ";User ID=prueba;Password=prueba;Connect Timeout=2"
            e.Insertar(dialogo, 1, "2023-2024 - 01", #10/15/2023#, "8")
            ' The failed connection must produce exactly one error message and still block the
            ' insert.
            Assert.StartsWith("ERROR: ", Assert.Single(e.Mensajes))
            Assert.Empty(e.Kardex(200001))
        End Using
    End Sub

    <Fact>
    Public Sub SinClavesDeInglesElDialogoSeCierra()
        Using e As New Escenario()
            ' Clears the flag on the first row marked as English, so the fixture needs at least
            ' one such row or Select(...)(0) throws. With it cleared, loading fails and the dialog
            ' is expected to close itself.
            e.Servidor.Procedimientos.Tablas("materias").Select("ingles = 1")(0)("ingles") = 0
            Dim dialogo = e.Abrir("200001", "1101")
            Assert.Equal({"AVISO: Ocurrió un error al buscar las claves de materia"}, e.Mensajes)
            Assert.False(dialogo.Visible)
        End Using
    End Sub
End Class
