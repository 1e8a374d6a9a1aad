Imports System.Reflection
Imports Inserta_Kardex_Directo
Imports ServidorSql

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Una prueba: el sustituto de SQL Server en un puerto libre con datos nuevos, la parte del
''' llamador (tabla de calificaciones en una rejilla, DTCampos y lista de materias) y las cajas de
''' mensaje, que se contestan solas y se anotan como "título: mensaje".
''' </summary>
Friend NotInheritable Class Escenario
    Implements IDisposable

    Public ReadOnly Servidor As New ServidorTds()
    Public ReadOnly Mensajes As New List(Of String)
    ''' <summary>Respuesta a las preguntas Sí/No.</summary>
    Public Respuesta As String = "Yes"
    Public ReadOnly Datos As New DataSet()
    Public ReadOnly Calificaciones As DataTable = Datos.Tables.Add("Calificaciones")
    ''' <summary>
    ''' A Windows Forms timer, so ContestarMensaje runs on the UI thread, and only while some
    ''' message loop is pumping. That loop can be a modal message box's own loop, MuestraDialogo's
    ''' modal loop or Application.DoEvents.
    ''' </summary>
    Private ReadOnly reloj As New Timer With {.Interval = 30}
    Private ReadOnly padre As New Form
    Private ReadOnly rejilla As New DataGridView With {.Dock = DockStyle.Fill}

    Public Sub New()
        Servidor.Start()
        ' The last seven names equal the "variable" values of the campos table built in Nuevo, for
        ' example "acreditacion" with id 12.
        For Each columna As String In {"profesor", "rpeProfesor", "cicloEscolar", "periodo", "claveGrupo", "mesRegularizacion", "tipoModalidadP", "tipoModalidadK",
                                       "ordinario", "extraordinario", "titulo", "regularizacion", "pasantia", "acreditacion", "documento"}
            Calificaciones.Columns.Add(columna)
        Next
        AddHandler reloj.Tick, AddressOf ContestarMensaje
        reloj.Start()
    End Sub

    Public ReadOnly Property Cadena As String
        Get
            ' Servidor.Puerto is only known after the constructor has called Start, which picked a
            ' free port by passing 0.
            Return "Data Source=127.0.0.1," & Servidor.Puerto & ";Initial Catalog=escolar;User ID=prueba;Password=prueba"
        End Get
    End Property

    ''' <summary>Crea el diálogo como lo hace el llamador, con la generación 2020 de la carrera ING.</summary>
    Public Function Nuevo(ByVal clave_unica As String, ByVal clave_materia As String) As FInsertaKardexDirecto
        Dim campos As New DataTable()
        campos.Columns.Add("id")
        campos.Columns.Add("variable")
        For Each par As String In {"1|ordinario", "2|extraordinario", "3|titulo", "4|regularizacion", "5|pasantia", "12|acreditacion", "13|documento"}
            campos.Rows.Add(par.Split("|"c))
        Next
        Dim materias As New ArrayList From {New String() {"1101", "CÁLCULO DIFERENCIAL"}, New String() {"1102", "PROGRAMACIÓN"}, New String() {"1201", "ELECTIVA DE HUMANIDADES"}}
        ' The grid is bound and its form shown only on the first call, so later dialogs in the
        ' same test share this grid and the Calificaciones table.
        If rejilla.Parent Is Nothing Then
            rejilla.DataSource = Calificaciones
            padre.Controls.Add(rejilla)
            padre.Show()
        End If
        Return New FInsertaKardexDirecto(False, clave_materia, materias, New ArrayList, New ArrayList, "ING", "2013", clave_unica, "PRUEBA", Cadena,
                                         1, 1, 0, 1, 2020, 0, rejilla, True, "L"c, "", clave_materia = "1201", False, "015", campos, 0)
    End Function

    ''' <summary>Abre el diálogo sin esperar a que se cierre.</summary>
    Public Function Abrir(ByVal clave_unica As String, ByVal clave_materia As String) As FInsertaKardexDirecto
        Dim dialogo As FInsertaKardexDirecto = Nuevo(clave_unica, clave_materia)
        dialogo.Show(padre)
        ' Pumps pending messages so the dialog's load and first paint have run before the caller
        ' touches its controls.
        Application.DoEvents()
        Return dialogo
    End Function

    ''' <summary>MuestraDialogo; la acción corre ya abierto el diálogo y luego se pulsa Cancelar.</summary>
    Public Function MuestraDialogo(ByVal dialogo As FInsertaKardexDirecto, ByVal accion As Action, ByRef actualizada As Boolean) As DataSet
        ' An exception thrown inside the Tick handler would surface inside the modal loop. It is
        ' kept here instead and rethrown after MuestraDialogo returns, together with the captured
        ' message texts.
        Dim fallo As Exception = Nothing
        Dim paso As New Timer With {.Interval = 200}
        AddHandler paso.Tick, Sub()
                                  ' Stopped first so the action runs exactly once, even if it
                                  ' pumps messages and the timer would tick again.
                                  paso.Stop()
                                  Try
                                      accion()
                                  Catch ex As Exception
                                      fallo = ex
                                  End Try
                                  ' Cancel is clicked even after a failure, so the modal call
                                  ' always returns.
                                  dialogo.bCancelar.PerformClick()
                              End Sub
        paso.Start()
        Dim resultado As DataSet = dialogo.MuestraDialogo(Datos, padre, actualizada)
        If fallo IsNot Nothing Then Throw New Exception("Falló dentro del diálogo; mensajes: " & String.Join(" / ", Mensajes), fallo)
        Return resultado
    End Function

    ''' <summary>Llena los campos como el usuario y pulsa Insertar.</summary>
    Public Sub Insertar(ByVal dialogo As FInsertaKardexDirecto, ByVal tipo As Integer, ByVal cicloPeriodo As String, ByVal fecha As Date, ByVal calificacion As String,
                        Optional ByVal mes As String = "", Optional ByVal profesor As Integer = 1001, Optional ByVal ingreso As Integer = 12)
        dialogo.cb_tipo_examen.SelectedValue = tipo
        dialogo.cb_mes.Text = mes
        dialogo.cb_ciclo_periodo.SelectedValue = cicloPeriodo
        dialogo.cb_profesor.SelectedValue = profesor
        dialogo.cb_tipo_ingreso.SelectedValue = ingreso
        dialogo.dtp_fecha.Value = fecha
        dialogo.dtp_fecha.Checked = True
        dialogo.tb_calificacion.Text = calificacion
        ' PerformClick runs the insert handler synchronously. Any message box it raises is
        ' answered by ContestarMensaje, and DoEvents then drains the messages posted meanwhile.
        dialogo.b_insertar.PerformClick()
        Application.DoEvents()
    End Sub

    Public Function Kardex(ByVal clave_unica As Integer) As DataRow()
        ' Reads the server's in-memory table directly rather than over SQL, so a test sees exactly
        ' what the procedures wrote.
        Return Servidor.Procedimientos.Tablas("kardex").Select("clave_unica = " & clave_unica)
    End Function

    Public Function Observaciones(ByVal clave_unica As Integer) As Object
        ' Indexing with (0) throws when no student has that key. A null observation comes back as
        ' DBNull.
        Return Servidor.Procedimientos.Tablas("alumnos").Select("clave_unica = " & clave_unica)(0)("observaciones")
    End Function

    Private Sub ContestarMensaje(ByVal sender As Object, ByVal e As EventArgs)
        ' ToList takes a snapshot, because clicking a button closes the box and changes OpenForms
        ' during the loop.
        For Each caja As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If caja.GetType().FullName <> "System.Windows.Forms.MessageBox+MessageBoxForm" Then Continue For
            ' Relies on the non-public MessageBoxForm type and its msgbox_text field of Mono's
            ' Windows Forms. On another implementation no form matches and no box is answered.
            Dim texto As Object = caja.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(caja)
            Mensajes.Add(caja.Text & ": " & CStr(texto))
            Dim botones As List(Of Button) = Todos(caja).OfType(Of Button)().ToList()
            ' First throws if the box has neither a button captioned Respuesta nor an OK button.
            Dim boton As Button = If(botones.FirstOrDefault(Function(b) b.Text = Respuesta), botones.First(Function(b) b.Text = "OK"))
            boton.PerformClick()
        Next
    End Sub

    Private Shared Function Todos(ByVal control As Control) As IEnumerable(Of Control)
        ' Flattens the control tree depth-first: each child is followed by all of its descendants,
        ' so buttons nested in panels are found too.
        Return control.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(Todos(c)))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        reloj.Stop()
        ' Snapshot again, since closing a form removes it from OpenForms. Stopping the server
        ' afterwards ends its accept loop through the caught exception.
        For Each forma As Form In Application.OpenForms.Cast(Of Form)().ToList()
            forma.Close()
        Next
        padre.Dispose()
        Servidor.Stop()
    End Sub
End Class
