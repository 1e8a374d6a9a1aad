' Form for entering a grade record for one subject. The constructor takes its context from the
' caller: subject key, subject lists, career, study plan, student key, connection string and a
' source grid. It keeps these in fields before the form loads. Load fills the lookup tables and
' prepares each combo box. It then sets the earliest allowed date and reads the English subject
' keys, closing the form if those cannot be obtained. Shown moves focus to the exam type combo,
' and OrdenarElementosPanel moves height between layout rows as optional combos appear or hide.
Imports System.Data.SqlClient
Imports ComunesCalif
Imports Compartida

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FInsertaKardexDirecto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stays False until Load has filled every combo, so it marks when setup is finished.
    ''' </summary>
    Dim inicio As Boolean = False
    Dim ds_calificaciones_ins As DataSet
    Dim list_materias As ArrayList
    Dim cve_materia As String = ""
    Dim list_matrevalidadas As ArrayList
    Dim list_materias_revalidadas_encontradas As ArrayList
    Dim carrera As String
    Dim plan_estudios As String
    Dim clave_materia_revalidada As String
    Dim clave_unica As String
    Dim modifico As String
    Dim sqlconexion As SqlConnection
    Dim area_materia As Integer
    Dim obj_areas As ForAll.AREAS
    Dim obj_calif As N_EXAMENES
    Dim lista_materias_calif As Collection
    Dim actualizar As Boolean
    Dim renglon As Int16 = 0
    Dim nivel_servicio_social As Int16
    Dim departamento As Int16
    Dim nivel_materia As Int16
    Dim generacion As Int16
    Dim parcialesxmateria As Int16
    Dim registro_nuevo As Boolean
    ''' <summary>
    ''' True only when both the subject area and the department are zero; Load passes it on when it
    ''' builds the exam type list.
    ''' </summary>
    Dim es_taller As Boolean
    Dim clave_grado As Char
    Private DT_Ingles As DataTable
    Private idElectivaLibre As Int16 = 0
    Private esElectivaLibre As Boolean
    Private aceptaLiterales As Boolean
    Private facultad As String
    Private OBJ_COMPARTIDA As New ForAll
    Private tipoRegistroKardex As TREGISTRO_KARDEX
    Private DTCampos As DataTable
    Private areaEspecializacion As Short = 0

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lytSuperior As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lytInferior As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lytPrincipal As System.Windows.Forms.TableLayoutPanel

    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Prepara_Controles runs before any field is assigned, so it cannot depend on the values
    ''' copied below. Several parameters share names with fields, which is why those fields are
    ''' assigned through Me.
    ''' </summary>
    Public Sub New(ByVal tiene_calificacion As Boolean, ByVal cve_materia1 As String, ByVal lmaterias As ArrayList, ByVal lmatrevalidadas As ArrayList, ByVal lmaterias_revalidadas_encontradas As ArrayList, ByVal carrera1 As String, ByVal plan_estudios1 As String, ByVal clave_unica1 As String, ByVal modifico1 As String, ByVal cadena As String, ByVal area_materia1 As Integer, ByVal dpto As Int16, ByVal nivel_ss As Int16, ByVal nivel_mat As Int16, ByVal generacion1 As Int16, parcialesxmateria1 As Int16, ByVal datos As DataGridView, ByVal registro_nuevo1 As Boolean, ByVal grado As Char, ByVal nombre_revalidada As String, ByVal esElectivaLibre As Boolean, ByVal aceptaLiterales As Boolean, ByVal facultad As String, ByVal DTCampos As DataTable, ByVal areaEspecializacion As Short)
        InitializeComponent()
        Prepara_Controles(True)
        cve_materia = cve_materia1
        list_materias = lmaterias
        list_materias_revalidadas_encontradas = lmaterias_revalidadas_encontradas
        list_matrevalidadas = lmatrevalidadas
        carrera = carrera1
        plan_estudios = plan_estudios1
        clave_unica = clave_unica1
        modifico = modifico1
        area_materia = area_materia1
        actualizar = False
        departamento = dpto
        nivel_servicio_social = nivel_ss
        nivel_materia = nivel_mat
        generacion = generacion1
        clave_grado = grado

        ' The setting is assigned before the connection below reads escolarConnectionString, so
        ' this order must be kept.
        My.Settings.ChangeConnectionString = cadena
        sqlconexion = New SqlConnection(My.Settings.escolarConnectionString)
        lab_nombre_materia.Text = OBJ_COMPARTIDA.Busca_Nombre_Materia2(cve_materia1, list_materias) + " ( " + cve_materia1 + " )"
        lab_nombre_materia.Refresh()
        parcialesxmateria = parcialesxmateria1
        registro_nuevo = registro_nuevo1
        Me.aceptaLiterales = aceptaLiterales
        Me.DTCampos = DTCampos
        Me.areaEspecializacion = areaEspecializacion
        ' Example: area 0 and department 0 give True; area 0 and department 3 give False.
        If area_materia = 0 AndAlso departamento = 0 Then
            es_taller = True
        Else
            es_taller = False
        End If
        lab_revalidadas2.Text = nombre_revalidada
        lab_revalidadas2.Refresh()
        CopiarDataGridView(datos)
        ' The modality label and combo are shown only for free electives. Otherwise the field
        ' keeps its default False.
        If esElectivaLibre Then
            labTipoModalidad.Visible = True
            labTipoModalidad.Refresh()
            cbTipoModalidad.Visible = True
            cbTipoModalidad.Refresh()
            Me.esElectivaLibre = esElectivaLibre
        End If
        Me.facultad = facultad

    End Sub
    ''' <summary>
    ''' Each column is cloned because a grid column can belong to only one DataGridView. The data
    ''' source itself is shared, so both grids show the same rows.
    ''' </summary>
    Private Sub CopiarDataGridView(ByVal Datos As DataGridView)
        For Each Column As DataGridViewColumn In Datos.Columns
            Dim NewColumn As DataGridViewColumn = DirectCast(Column.Clone(), DataGridViewColumn)
            dv_calificaciones.Columns.Add(NewColumn)
        Next
        dv_calificaciones.DataSource = Datos.DataSource
    End Sub
    ''' <summary>
    ''' The table adapters must fill DataSet1 before the Agregar_Datos helpers run, because those
    ''' helpers edit the bound tables.
    ''' </summary>
    Private Sub FInsertaKardexDirecto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.TiposElectivaLibreTableAdapter.Fill(Me.DataSet1.TiposElectivaLibre)
        Me.ProfesoresTableAdapter.Fill(Me.DataSet1.Profesores)
        Me.CiclosPeriodosTableAdapter.Fill(Me.DataSet1.CiclosEscolares1, carrera, plan_estudios, areaEspecializacion, generacion)
        Me.ModalidadPre_InscripcionesTableAdapter.Fill(Me.DataSet1.ModalidadPre_Inscripciones)
        Me.CiclosEscolaresTableAdapter.Fill(Me.DataSet1.CiclosEscolares, carrera, plan_estudios, areaEspecializacion, generacion)
        Me.TiposExamenTableAdapter.Fill(Me.DataSet1.TiposExamen)
        Agregar_Datos_TextBox_Tipo_Examen(cb_tipo_examen, es_taller, aceptaLiterales)
        Agregar_Datos_TextBox_Profesor(cb_profesor)
        ' Reads the last cycle item before the cycle combo is altered on the next line and takes
        ' the first four characters of its second column as a year. If that text begins with YYYY,
        ' MinDate becomes January 1 of YYYY. Both day and month are 01, so the parsed date is the
        ' same in any culture order. An empty combo makes the index -1 and throws.
        dtp_fecha.MinDate = CDate("01/01/" & CStr(CType(cb_ciclo_periodo.Items.Item(cb_ciclo_periodo.Items.Count - 1), System.Data.DataRowView)(1)).Substring(0, 4))
        Agregar_Datos_TextBox_CicloPeriodo(cb_ciclo_periodo)
        Agregar_Datos_TextBox_ModalidadInscripcion(cb_tipo_ingreso)
        obj_calif = New N_EXAMENES(0, 0, 0, 0)
        inicio = True
        ' A failed connection or an empty key table ends in Me.Close, so the form never stays open
        ' without these keys.
        Try
            DT_Ingles = Regresa_Claves_Ingles_BD(New SqlConnection(My.Settings.escolarConnectionString))
        Catch ex As Exception
            MessageBox.Show("NO se logró conectar a la BD")
            Me.Close()
        End Try
        If DT_Ingles Is Nothing OrElse DT_Ingles.Rows.Count = 0 Then
            MessageBox.Show("Ocurrió un error al buscar las claves de materia", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        End If
    End Sub
    Private Sub FInsertaKardexDirecto_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        cb_tipo_examen.BackColor = Color.LightYellow
        cb_tipo_examen.SelectAll()
        cb_tipo_examen.Focus()
    End Sub
    'Ajusta los componentes con la nueva celda
    Private Sub OrdenarElementosPanel()
        ' Worked case: row 1 of height 30 gives dif 10, so row 1 becomes 20 and row 3 grows by 10.
        ' Showing the combos again takes half of 20, which is 10, and restores 30. The third and
        ' the half therefore undo each other.
        Dim dif As Double = 0

        Dim combos_nuevos_visibles As Boolean = (cb_mes.Visible OrElse cbTipoModalidad.Visible)
        Dim combos_ocultos As Boolean = (lytInformacion.RowStyles(2).Height = 0)

        ' Acts only when visibility and the row state disagree, so repeated calls do not shrink or
        ' grow the rows again.
        If Not combos_nuevos_visibles AndAlso Not combos_ocultos Then
            dif = lytPrincipal.RowStyles(1).Height * (1 / 3)

            '--Se esconden los combos del área de Información---'
            lytInformacion.RowStyles(2).Height = 0
            With lytPrincipal.RowStyles(1)
                .Height -= dif
            End With
            With lytPrincipal.RowStyles(3)
                .Height += dif
            End With
        ElseIf combos_nuevos_visibles AndAlso combos_ocultos Then
            '--Se vuelven a mostrar los combos del área de Información---'
            dif = lytPrincipal.RowStyles(1).Height * 0.5
            lytInformacion.RowStyles(2).Height = 100 / 3
            With lytPrincipal.RowStyles(1)
                .Height += dif

            End With
            With lytPrincipal.RowStyles(3)
                .Height -= dif

            End With

        End If
        lytPrincipal.Update()
    End Sub
    ''' <summary>
    ''' Expects the combo's DataSource to be a BindingSource over a DataSet, and works on that set's
    ''' fourth table. Inserting the placeholder row with id -1 at position 0 lets index 0 select it,
    ''' provided the filter keeps it. Each call inserts another placeholder, so this runs once, from
    ''' Load.
    ''' </summary>
    Private Sub Agregar_Datos_TextBox_ModalidadInscripcion(ByRef combo_box As ComboBox)
        Dim b_s As BindingSource = Nothing
        b_s = CType(combo_box.DataSource, BindingSource)
        Dim ds_anterior As DataSet = b_s.DataSource
        Dim row As DataRow
        row = ds_anterior.Tables(3).NewRow()
        row.Item(0) = -1
        row.Item(1) = "[Selecciona]"
        ds_anterior.Tables(3).Rows.InsertAt(row, 0)
        b_s.Filter = Selecciona_Filtro(TIPOFILTRO.CON_CAL)
        combo_box.DataSource = b_s
        combo_box.Refresh()
        combo_box.DisplayMember = "tipo_modalidad"
        combo_box.ValueMember = "id_tipo_modalidad"
        combo_box.SelectionStart = 0
        combo_box.SelectedIndex = 0
    End Sub
End Class
