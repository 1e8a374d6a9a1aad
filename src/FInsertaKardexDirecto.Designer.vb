Partial Class FInsertaKardexDirecto
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.cb_tipo_examen = New System.Windows.Forms.ComboBox
        Me.TiposExamenBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.DataSet1 = New Inserta_Kardex_Directo.DataSet1
        Me.cb_profesor = New System.Windows.Forms.ComboBox
        Me.ProfesoresBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.cb_ciclo_periodo = New System.Windows.Forms.ComboBox
        Me.CiclosEscolaresBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.cb_tipo_ingreso = New System.Windows.Forms.ComboBox
        Me.ModalidadPreInscripcionesBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.b_insertar = New System.Windows.Forms.Button
        Me.dv_calificaciones = New System.Windows.Forms.DataGridView
        Me.lab_nombre_materia = New System.Windows.Forms.Label
        Me.lab_revalidadas2 = New System.Windows.Forms.Label
        Me.lab_revalidadas1 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.dtp_fecha = New System.Windows.Forms.DateTimePicker
        Me.Label7 = New System.Windows.Forms.Label
        Me.tb_calificacion = New System.Windows.Forms.TextBox
        Me.lab_periodo = New System.Windows.Forms.Label
        Me.TiposExamenTableAdapter = New Inserta_Kardex_Directo.DataSet1TableAdapters.TiposExamenTableAdapter
        Me.CiclosEscolaresTableAdapter = New Inserta_Kardex_Directo.DataSet1TableAdapters.CiclosEscolaresTableAdapter
        Me.ModalidadPre_InscripcionesTableAdapter = New Inserta_Kardex_Directo.DataSet1TableAdapters.ModalidadPre_InscripcionesTableAdapter
        Me.CiclosPeriodosBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.CiclosPeriodosTableAdapter = New Inserta_Kardex_Directo.DataSet1TableAdapters.CiclosEscolares1TableAdapter
        Me.ProfesoresTableAdapter = New Inserta_Kardex_Directo.DataSet1TableAdapters.ProfesoresTableAdapter
        Me.lab_mes = New System.Windows.Forms.Label
        Me.cb_mes = New System.Windows.Forms.ComboBox
        Me.cbTipoModalidad = New System.Windows.Forms.ComboBox
        Me.TiposElectivaLibreBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.labTipoModalidad = New System.Windows.Forms.Label
        Me.TiposElectivaLibreTableAdapter = New Inserta_Kardex_Directo.DataSet1TableAdapters.TiposElectivaLibreTableAdapter
        Me.bCancelar = New System.Windows.Forms.Button
        Me.NumeroDeExamenesBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.NumeroDeExamenesTableAdapter = New Inserta_Kardex_Directo.DataSet1TableAdapters.NumeroDeExamenesTableAdapter
        Me.Label8 = New System.Windows.Forms.Label
        Me.tbxObservaciones = New System.Windows.Forms.TextBox
        Me.lytInformacion = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel9 = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel8 = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.lytObservaciones = New System.Windows.Forms.TableLayoutPanel
        Me.lytCalificaciones = New System.Windows.Forms.TableLayoutPanel
        Me.lbCalificaciones = New System.Windows.Forms.Label
        Me.TableLayoutPanel11 = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel12 = New System.Windows.Forms.TableLayoutPanel
        Me.lytSuperior = New System.Windows.Forms.TableLayoutPanel
        Me.lytInferior = New System.Windows.Forms.TableLayoutPanel
        Me.lytPrincipal = New System.Windows.Forms.TableLayoutPanel
        CType(Me.TiposExamenBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataSet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProfesoresBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CiclosEscolaresBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ModalidadPreInscripcionesBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dv_calificaciones, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CiclosPeriodosBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TiposElectivaLibreBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumeroDeExamenesBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.lytInformacion.SuspendLayout()
        Me.TableLayoutPanel9.SuspendLayout()
        Me.TableLayoutPanel8.SuspendLayout()
        Me.TableLayoutPanel7.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.lytObservaciones.SuspendLayout()
        Me.lytCalificaciones.SuspendLayout()
        Me.TableLayoutPanel11.SuspendLayout()
        Me.TableLayoutPanel12.SuspendLayout()
        Me.lytSuperior.SuspendLayout()
        Me.lytInferior.SuspendLayout()
        Me.lytPrincipal.SuspendLayout()
        Me.SuspendLayout()
        '
        'cb_tipo_examen
        '
        Me.cb_tipo_examen.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_tipo_examen.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cb_tipo_examen.BackColor = System.Drawing.Color.White
        Me.cb_tipo_examen.DataSource = Me.TiposExamenBindingSource
        Me.cb_tipo_examen.DisplayMember = "clave_tipo_examen"
        Me.cb_tipo_examen.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cb_tipo_examen.ForeColor = System.Drawing.Color.Blue
        Me.cb_tipo_examen.FormattingEnabled = True
        Me.cb_tipo_examen.Location = New System.Drawing.Point(5, 19)
        Me.cb_tipo_examen.Margin = New System.Windows.Forms.Padding(5, 3, 3, 3)
        Me.cb_tipo_examen.Name = "cb_tipo_examen"
        Me.cb_tipo_examen.Size = New System.Drawing.Size(159, 24)
        Me.cb_tipo_examen.TabIndex = 1
        Me.cb_tipo_examen.ValueMember = "clave_tipo_examen"
        '
        'TiposExamenBindingSource
        '
        Me.TiposExamenBindingSource.DataMember = "TiposExamen"
        Me.TiposExamenBindingSource.DataSource = Me.DataSet1
        '
        'DataSet1
        '
        Me.DataSet1.DataSetName = "DataSet1"
        Me.DataSet1.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'cb_profesor
        '
        Me.cb_profesor.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_profesor.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cb_profesor.BackColor = System.Drawing.Color.White
        Me.cb_profesor.DataSource = Me.ProfesoresBindingSource
        Me.cb_profesor.DisplayMember = "profesor"
        Me.cb_profesor.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cb_profesor.ForeColor = System.Drawing.Color.Blue
        Me.cb_profesor.FormattingEnabled = True
        Me.cb_profesor.Location = New System.Drawing.Point(5, 19)
        Me.cb_profesor.Margin = New System.Windows.Forms.Padding(5, 3, 3, 3)
        Me.cb_profesor.Name = "cb_profesor"
        Me.cb_profesor.Size = New System.Drawing.Size(358, 24)
        Me.cb_profesor.TabIndex = 3
        Me.cb_profesor.ValueMember = "rpe_profesor"
        '
        'ProfesoresBindingSource
        '
        Me.ProfesoresBindingSource.DataMember = "Profesores"
        Me.ProfesoresBindingSource.DataSource = Me.DataSet1
        '
        'cb_ciclo_periodo
        '
        Me.cb_ciclo_periodo.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_ciclo_periodo.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cb_ciclo_periodo.BackColor = System.Drawing.Color.White
        Me.cb_ciclo_periodo.DataSource = Me.CiclosEscolaresBindingSource
        Me.cb_ciclo_periodo.DisplayMember = "clave"
        Me.cb_ciclo_periodo.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cb_ciclo_periodo.ForeColor = System.Drawing.Color.Blue
        Me.cb_ciclo_periodo.FormattingEnabled = True
        Me.cb_ciclo_periodo.Location = New System.Drawing.Point(5, 19)
        Me.cb_ciclo_periodo.Margin = New System.Windows.Forms.Padding(5, 3, 3, 3)
        Me.cb_ciclo_periodo.Name = "cb_ciclo_periodo"
        Me.cb_ciclo_periodo.Size = New System.Drawing.Size(205, 24)
        Me.cb_ciclo_periodo.TabIndex = 2
        Me.cb_ciclo_periodo.ValueMember = "periodo"
        '
        'CiclosEscolaresBindingSource
        '
        Me.CiclosEscolaresBindingSource.DataMember = "CiclosEscolares"
        Me.CiclosEscolaresBindingSource.DataSource = Me.DataSet1
        '
        'cb_tipo_ingreso
        '
        Me.cb_tipo_ingreso.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_tipo_ingreso.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cb_tipo_ingreso.BackColor = System.Drawing.Color.White
        Me.cb_tipo_ingreso.DataSource = Me.ModalidadPreInscripcionesBindingSource
        Me.cb_tipo_ingreso.DisplayMember = "tipo_modalidad"
        Me.cb_tipo_ingreso.ForeColor = System.Drawing.Color.Blue
        Me.cb_tipo_ingreso.FormattingEnabled = True
        Me.cb_tipo_ingreso.Location = New System.Drawing.Point(5, 19)
        Me.cb_tipo_ingreso.Margin = New System.Windows.Forms.Padding(5, 3, 3, 3)
        Me.cb_tipo_ingreso.Name = "cb_tipo_ingreso"
        Me.cb_tipo_ingreso.Size = New System.Drawing.Size(358, 23)
        Me.cb_tipo_ingreso.TabIndex = 5
        Me.cb_tipo_ingreso.ValueMember = "id_tipo_modalidad"
        '
        'ModalidadPreInscripcionesBindingSource
        '
        Me.ModalidadPreInscripcionesBindingSource.DataMember = "ModalidadPre_Inscripciones"
        Me.ModalidadPreInscripcionesBindingSource.DataSource = Me.DataSet1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Navy
        Me.Label1.Location = New System.Drawing.Point(3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 15)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Tipo de Examen"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Navy
        Me.Label2.Location = New System.Drawing.Point(3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(54, 15)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Profesor"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Navy
        Me.Label3.Location = New System.Drawing.Point(3, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 15)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Ciclo y Periodo"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.Navy
        Me.Label4.Location = New System.Drawing.Point(3, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(93, 15)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Tipo de Ingreso"
        '
        'b_insertar
        '
        Me.b_insertar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.b_insertar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.b_insertar.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.b_insertar.ForeColor = System.Drawing.Color.Blue
        Me.b_insertar.Location = New System.Drawing.Point(133, 3)
        Me.b_insertar.Name = "b_insertar"
        Me.b_insertar.Size = New System.Drawing.Size(103, 32)
        Me.b_insertar.TabIndex = 0
        Me.b_insertar.Text = "Insertar"
        Me.b_insertar.UseVisualStyleBackColor = False
        '
        'dv_calificaciones
        '
        Me.dv_calificaciones.AllowUserToAddRows = False
        Me.dv_calificaciones.AllowUserToDeleteRows = False
        Me.dv_calificaciones.AllowUserToResizeColumns = False
        Me.dv_calificaciones.AllowUserToResizeRows = False
        Me.dv_calificaciones.BackgroundColor = System.Drawing.Color.White
        Me.dv_calificaciones.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dv_calificaciones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dv_calificaciones.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dv_calificaciones.GridColor = System.Drawing.Color.DarkGray
        Me.dv_calificaciones.Location = New System.Drawing.Point(3, 21)
        Me.dv_calificaciones.MultiSelect = False
        Me.dv_calificaciones.Name = "dv_calificaciones"
        Me.dv_calificaciones.ReadOnly = True
        Me.dv_calificaciones.RowHeadersVisible = False
        Me.dv_calificaciones.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.dv_calificaciones.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.dv_calificaciones.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dv_calificaciones.ShowCellErrors = False
        Me.dv_calificaciones.ShowCellToolTips = False
        Me.dv_calificaciones.ShowEditingIcon = False
        Me.dv_calificaciones.Size = New System.Drawing.Size(1135, 196)
        Me.dv_calificaciones.TabIndex = 0
        Me.dv_calificaciones.TabStop = False
        '
        'lab_nombre_materia
        '
        Me.lab_nombre_materia.AutoSize = True
        Me.lab_nombre_materia.BackColor = System.Drawing.Color.White
        Me.lab_nombre_materia.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lab_nombre_materia.Font = New System.Drawing.Font("Arial Black", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_nombre_materia.ForeColor = System.Drawing.Color.Blue
        Me.lab_nombre_materia.Location = New System.Drawing.Point(110, 0)
        Me.lab_nombre_materia.Name = "lab_nombre_materia"
        Me.lab_nombre_materia.Size = New System.Drawing.Size(30, 26)
        Me.lab_nombre_materia.TabIndex = 0
        Me.lab_nombre_materia.Text = "---"
        Me.lab_nombre_materia.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lab_revalidadas2
        '
        Me.lab_revalidadas2.AutoSize = True
        Me.lab_revalidadas2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lab_revalidadas2.Font = New System.Drawing.Font("Arial Black", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_revalidadas2.ForeColor = System.Drawing.Color.Blue
        Me.lab_revalidadas2.Location = New System.Drawing.Point(167, 0)
        Me.lab_revalidadas2.MaximumSize = New System.Drawing.Size(525, 50)
        Me.lab_revalidadas2.Name = "lab_revalidadas2"
        Me.lab_revalidadas2.Size = New System.Drawing.Size(30, 26)
        Me.lab_revalidadas2.TabIndex = 0
        Me.lab_revalidadas2.Text = "---"
        Me.lab_revalidadas2.Visible = False
        '
        'lab_revalidadas1
        '
        Me.lab_revalidadas1.AutoSize = True
        Me.lab_revalidadas1.Font = New System.Drawing.Font("Arial Black", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_revalidadas1.Location = New System.Drawing.Point(3, 0)
        Me.lab_revalidadas1.Name = "lab_revalidadas1"
        Me.lab_revalidadas1.Size = New System.Drawing.Size(154, 24)
        Me.lab_revalidadas1.TabIndex = 0
        Me.lab_revalidadas1.Text = "Revalidada por:"
        Me.lab_revalidadas1.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial Black", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(3, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(87, 24)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Materia:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.Navy
        Me.Label6.Location = New System.Drawing.Point(3, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(41, 15)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Fecha"
        '
        'dtp_fecha
        '
        Me.dtp_fecha.CalendarForeColor = System.Drawing.Color.Black
        Me.dtp_fecha.CalendarMonthBackground = System.Drawing.Color.White
        Me.dtp_fecha.CalendarTitleForeColor = System.Drawing.Color.Black
        Me.dtp_fecha.CalendarTrailingForeColor = System.Drawing.Color.Gray
        Me.dtp_fecha.Location = New System.Drawing.Point(5, 19)
        Me.dtp_fecha.Margin = New System.Windows.Forms.Padding(5, 3, 3, 3)
        Me.dtp_fecha.MinDate = New Date(1985, 1, 1, 0, 0, 0, 0)
        Me.dtp_fecha.Name = "dtp_fecha"
        Me.dtp_fecha.ShowCheckBox = True
        Me.dtp_fecha.Size = New System.Drawing.Size(262, 21)
        Me.dtp_fecha.TabIndex = 6
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.Color.Navy
        Me.Label7.Location = New System.Drawing.Point(3, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(71, 15)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Calificación"
        '
        'tb_calificacion
        '
        Me.tb_calificacion.BackColor = System.Drawing.Color.White
        Me.tb_calificacion.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tb_calificacion.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_calificacion.ForeColor = System.Drawing.Color.Blue
        Me.tb_calificacion.Location = New System.Drawing.Point(5, 19)
        Me.tb_calificacion.Margin = New System.Windows.Forms.Padding(5, 3, 3, 3)
        Me.tb_calificacion.MaxLength = 4
        Me.tb_calificacion.Name = "tb_calificacion"
        Me.tb_calificacion.Size = New System.Drawing.Size(104, 23)
        Me.tb_calificacion.TabIndex = 4
        Me.tb_calificacion.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lab_periodo
        '
        Me.lab_periodo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lab_periodo.ForeColor = System.Drawing.Color.DimGray
        Me.lab_periodo.Location = New System.Drawing.Point(216, 16)
        Me.lab_periodo.Name = "lab_periodo"
        Me.lab_periodo.Size = New System.Drawing.Size(242, 31)
        Me.lab_periodo.TabIndex = 1
        Me.lab_periodo.Text = "Ciclo y Periodo"
        Me.lab_periodo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TiposExamenTableAdapter
        '
        Me.TiposExamenTableAdapter.ClearBeforeFill = True
        '
        'CiclosEscolaresTableAdapter
        '
        Me.CiclosEscolaresTableAdapter.ClearBeforeFill = True
        '
        'ModalidadPre_InscripcionesTableAdapter
        '
        Me.ModalidadPre_InscripcionesTableAdapter.ClearBeforeFill = True
        '
        'CiclosPeriodosBindingSource
        '
        Me.CiclosPeriodosBindingSource.DataMember = "CiclosEscolares1"
        Me.CiclosPeriodosBindingSource.DataSource = Me.DataSet1
        '
        'CiclosPeriodosTableAdapter
        '
        Me.CiclosPeriodosTableAdapter.ClearBeforeFill = True
        '
        'ProfesoresTableAdapter
        '
        Me.ProfesoresTableAdapter.ClearBeforeFill = True
        '
        'lab_mes
        '
        Me.lab_mes.AutoSize = True
        Me.lab_mes.ForeColor = System.Drawing.Color.Navy
        Me.lab_mes.Location = New System.Drawing.Point(3, 0)
        Me.lab_mes.Name = "lab_mes"
        Me.lab_mes.Size = New System.Drawing.Size(30, 15)
        Me.lab_mes.TabIndex = 1
        Me.lab_mes.Text = "Mes"
        Me.lab_mes.Visible = False
        '
        'cb_mes
        '
        Me.cb_mes.BackColor = System.Drawing.Color.White
        Me.cb_mes.ForeColor = System.Drawing.Color.Blue
        Me.cb_mes.FormattingEnabled = True
        Me.cb_mes.Items.AddRange(New Object() {"Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre"})
        Me.cb_mes.Location = New System.Drawing.Point(5, 19)
        Me.cb_mes.Margin = New System.Windows.Forms.Padding(5, 3, 3, 3)
        Me.cb_mes.Name = "cb_mes"
        Me.cb_mes.Size = New System.Drawing.Size(104, 23)
        Me.cb_mes.TabIndex = 7
        Me.cb_mes.Visible = False
        '
        'cbTipoModalidad
        '
        Me.cbTipoModalidad.BackColor = System.Drawing.Color.White
        Me.cbTipoModalidad.DataSource = Me.TiposElectivaLibreBindingSource
        Me.cbTipoModalidad.DisplayMember = "nombre"
        Me.cbTipoModalidad.ForeColor = System.Drawing.Color.Blue
        Me.cbTipoModalidad.FormattingEnabled = True
        Me.cbTipoModalidad.Location = New System.Drawing.Point(5, 19)
        Me.cbTipoModalidad.Margin = New System.Windows.Forms.Padding(5, 3, 3, 3)
        Me.cbTipoModalidad.Name = "cbTipoModalidad"
        Me.cbTipoModalidad.Size = New System.Drawing.Size(358, 23)
        Me.cbTipoModalidad.TabIndex = 8
        Me.cbTipoModalidad.ValueMember = "id_tipo_electiva"
        Me.cbTipoModalidad.Visible = False
        '
        'TiposElectivaLibreBindingSource
        '
        Me.TiposElectivaLibreBindingSource.DataMember = "TiposElectivaLibre"
        Me.TiposElectivaLibreBindingSource.DataSource = Me.DataSet1
        '
        'labTipoModalidad
        '
        Me.labTipoModalidad.AutoSize = True
        Me.labTipoModalidad.ForeColor = System.Drawing.Color.Navy
        Me.labTipoModalidad.Location = New System.Drawing.Point(3, 0)
        Me.labTipoModalidad.Name = "labTipoModalidad"
        Me.labTipoModalidad.Size = New System.Drawing.Size(91, 15)
        Me.labTipoModalidad.TabIndex = 1
        Me.labTipoModalidad.Text = "Tipo Modalidad"
        Me.labTipoModalidad.Visible = False
        '
        'TiposElectivaLibreTableAdapter
        '
        Me.TiposElectivaLibreTableAdapter.ClearBeforeFill = True
        '
        'bCancelar
        '
        Me.bCancelar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bCancelar.FlatAppearance.BorderColor = System.Drawing.Color.Red
        Me.bCancelar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bCancelar.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bCancelar.ForeColor = System.Drawing.Color.Red
        Me.bCancelar.Location = New System.Drawing.Point(3, 3)
        Me.bCancelar.Name = "bCancelar"
        Me.bCancelar.Size = New System.Drawing.Size(101, 32)
        Me.bCancelar.TabIndex = 0
        Me.bCancelar.Text = "Cancelar"
        Me.bCancelar.UseVisualStyleBackColor = False
        '
        'NumeroDeExamenesBindingSource
        '
        Me.NumeroDeExamenesBindingSource.DataMember = "NumeroDeExamenes"
        Me.NumeroDeExamenesBindingSource.DataSource = Me.DataSet1
        '
        'NumeroDeExamenesTableAdapter
        '
        Me.NumeroDeExamenesTableAdapter.ClearBeforeFill = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = System.Drawing.Color.Navy
        Me.Label8.Location = New System.Drawing.Point(3, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(150, 15)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "Observaciones (Opcional)"
        '
        'tbxObservaciones
        '
        Me.tbxObservaciones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbxObservaciones.Location = New System.Drawing.Point(3, 23)
        Me.tbxObservaciones.MaxLength = 5000
        Me.tbxObservaciones.Multiline = True
        Me.tbxObservaciones.Name = "tbxObservaciones"
        Me.tbxObservaciones.Size = New System.Drawing.Size(1135, 100)
        Me.tbxObservaciones.TabIndex = 10
        '
        'lytInformacion
        '
        Me.lytInformacion.ColumnCount = 3
        Me.lytInformacion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.65257!))
        Me.lytInformacion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.95409!))
        Me.lytInformacion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.lytInformacion.Controls.Add(Me.TableLayoutPanel9, 1, 2)
        Me.lytInformacion.Controls.Add(Me.TableLayoutPanel8, 0, 2)
        Me.lytInformacion.Controls.Add(Me.TableLayoutPanel7, 2, 1)
        Me.lytInformacion.Controls.Add(Me.TableLayoutPanel6, 1, 1)
        Me.lytInformacion.Controls.Add(Me.TableLayoutPanel5, 0, 1)
        Me.lytInformacion.Controls.Add(Me.TableLayoutPanel4, 2, 0)
        Me.lytInformacion.Controls.Add(Me.TableLayoutPanel3, 1, 0)
        Me.lytInformacion.Controls.Add(Me.TableLayoutPanel2, 0, 0)
        Me.lytInformacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lytInformacion.Location = New System.Drawing.Point(3, 62)
        Me.lytInformacion.Name = "lytInformacion"
        Me.lytInformacion.RowCount = 3
        Me.lytInformacion.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.lytInformacion.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.lytInformacion.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.lytInformacion.Size = New System.Drawing.Size(1141, 159)
        Me.lytInformacion.TabIndex = 11
        '
        'TableLayoutPanel9
        '
        Me.TableLayoutPanel9.ColumnCount = 1
        Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel9.Controls.Add(Me.labTipoModalidad, 0, 0)
        Me.TableLayoutPanel9.Controls.Add(Me.cbTipoModalidad, 0, 1)
        Me.TableLayoutPanel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel9.Location = New System.Drawing.Point(295, 109)
        Me.TableLayoutPanel9.Name = "TableLayoutPanel9"
        Me.TableLayoutPanel9.RowCount = 2
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 35.55556!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 64.44444!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel9.Size = New System.Drawing.Size(461, 47)
        Me.TableLayoutPanel9.TabIndex = 19
        '
        'TableLayoutPanel8
        '
        Me.TableLayoutPanel8.ColumnCount = 1
        Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel8.Controls.Add(Me.lab_mes, 0, 0)
        Me.TableLayoutPanel8.Controls.Add(Me.cb_mes, 0, 1)
        Me.TableLayoutPanel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel8.Location = New System.Drawing.Point(3, 109)
        Me.TableLayoutPanel8.Name = "TableLayoutPanel8"
        Me.TableLayoutPanel8.RowCount = 2
        Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 35.55556!))
        Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 64.44444!))
        Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel8.Size = New System.Drawing.Size(286, 47)
        Me.TableLayoutPanel8.TabIndex = 18
        '
        'TableLayoutPanel7
        '
        Me.TableLayoutPanel7.ColumnCount = 1
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel7.Controls.Add(Me.Label6, 0, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.dtp_fecha, 0, 1)
        Me.TableLayoutPanel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel7.Location = New System.Drawing.Point(762, 56)
        Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
        Me.TableLayoutPanel7.RowCount = 2
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 35.55556!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 64.44444!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel7.Size = New System.Drawing.Size(376, 47)
        Me.TableLayoutPanel7.TabIndex = 17
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.ColumnCount = 1
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel6.Controls.Add(Me.Label4, 0, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.cb_tipo_ingreso, 0, 1)
        Me.TableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(295, 56)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 2
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 35.55556!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 64.44444!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(461, 47)
        Me.TableLayoutPanel6.TabIndex = 16
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.ColumnCount = 1
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.Label7, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.tb_calificacion, 0, 1)
        Me.TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(3, 56)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 2
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 35.55556!))
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 64.44444!))
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(286, 47)
        Me.TableLayoutPanel5.TabIndex = 15
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 1
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.Label2, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.cb_profesor, 0, 1)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(762, 3)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 2
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 35.55556!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 64.44444!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(376, 47)
        Me.TableLayoutPanel4.TabIndex = 14
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 248.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.cb_ciclo_periodo, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.Label3, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.lab_periodo, 1, 1)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(295, 3)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 2
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 35.55556!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 64.44444!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(461, 47)
        Me.TableLayoutPanel3.TabIndex = 13
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.cb_tipo_examen, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 35.55556!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 64.44444!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(286, 47)
        Me.TableLayoutPanel2.TabIndex = 12
        '
        'lytObservaciones
        '
        Me.lytObservaciones.ColumnCount = 1
        Me.lytObservaciones.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.lytObservaciones.Controls.Add(Me.tbxObservaciones, 0, 1)
        Me.lytObservaciones.Controls.Add(Me.Label8, 0, 0)
        Me.lytObservaciones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lytObservaciones.Location = New System.Drawing.Point(3, 227)
        Me.lytObservaciones.Name = "lytObservaciones"
        Me.lytObservaciones.RowCount = 2
        Me.lytObservaciones.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.0!))
        Me.lytObservaciones.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 84.0!))
        Me.lytObservaciones.Size = New System.Drawing.Size(1141, 126)
        Me.lytObservaciones.TabIndex = 12
        '
        'lytCalificaciones
        '
        Me.lytCalificaciones.ColumnCount = 1
        Me.lytCalificaciones.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.lytCalificaciones.Controls.Add(Me.dv_calificaciones, 0, 1)
        Me.lytCalificaciones.Controls.Add(Me.lbCalificaciones, 0, 0)
        Me.lytCalificaciones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lytCalificaciones.Location = New System.Drawing.Point(3, 359)
        Me.lytCalificaciones.Name = "lytCalificaciones"
        Me.lytCalificaciones.RowCount = 2
        Me.lytCalificaciones.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 8.181818!))
        Me.lytCalificaciones.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 91.81818!))
        Me.lytCalificaciones.Size = New System.Drawing.Size(1141, 220)
        Me.lytCalificaciones.TabIndex = 13
        '
        'lbCalificaciones
        '
        Me.lbCalificaciones.AutoSize = True
        Me.lbCalificaciones.ForeColor = System.Drawing.Color.Navy
        Me.lbCalificaciones.Location = New System.Drawing.Point(3, 0)
        Me.lbCalificaciones.Name = "lbCalificaciones"
        Me.lbCalificaciones.Size = New System.Drawing.Size(85, 15)
        Me.lbCalificaciones.TabIndex = 2
        Me.lbCalificaciones.Text = "Calificaciones"
        '
        'TableLayoutPanel11
        '
        Me.TableLayoutPanel11.ColumnCount = 2
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 19.39252!))
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 80.60748!))
        Me.TableLayoutPanel11.Controls.Add(Me.lab_revalidadas1, 0, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.lab_revalidadas2, 1, 0)
        Me.TableLayoutPanel11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel11.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel11.Name = "TableLayoutPanel11"
        Me.TableLayoutPanel11.RowCount = 1
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanel11.Size = New System.Drawing.Size(849, 38)
        Me.TableLayoutPanel11.TabIndex = 14
        '
        'TableLayoutPanel12
        '
        Me.TableLayoutPanel12.ColumnCount = 3
        Me.TableLayoutPanel12.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 45.0!))
        Me.TableLayoutPanel12.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel12.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 45.0!))
        Me.TableLayoutPanel12.Controls.Add(Me.bCancelar, 0, 0)
        Me.TableLayoutPanel12.Controls.Add(Me.b_insertar, 2, 0)
        Me.TableLayoutPanel12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel12.Location = New System.Drawing.Point(899, 3)
        Me.TableLayoutPanel12.Name = "TableLayoutPanel12"
        Me.TableLayoutPanel12.RowCount = 1
        Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel12.Size = New System.Drawing.Size(239, 38)
        Me.TableLayoutPanel12.TabIndex = 15
        '
        'lytSuperior
        '
        Me.lytSuperior.ColumnCount = 2
        Me.lytSuperior.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 9.377739!))
        Me.lytSuperior.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 90.62226!))
        Me.lytSuperior.Controls.Add(Me.Label5, 0, 0)
        Me.lytSuperior.Controls.Add(Me.lab_nombre_materia, 1, 0)
        Me.lytSuperior.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lytSuperior.Location = New System.Drawing.Point(3, 3)
        Me.lytSuperior.Name = "lytSuperior"
        Me.lytSuperior.RowCount = 1
        Me.lytSuperior.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.lytSuperior.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 53.0!))
        Me.lytSuperior.Size = New System.Drawing.Size(1141, 53)
        Me.lytSuperior.TabIndex = 16
        '
        'lytInferior
        '
        Me.lytInferior.ColumnCount = 3
        Me.lytInferior.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 95.42334!))
        Me.lytInferior.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.576659!))
        Me.lytInferior.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 244.0!))
        Me.lytInferior.Controls.Add(Me.TableLayoutPanel11, 0, 0)
        Me.lytInferior.Controls.Add(Me.TableLayoutPanel12, 2, 0)
        Me.lytInferior.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lytInferior.Location = New System.Drawing.Point(3, 585)
        Me.lytInferior.Name = "lytInferior"
        Me.lytInferior.RowCount = 1
        Me.lytInferior.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.lytInferior.Size = New System.Drawing.Size(1141, 44)
        Me.lytInferior.TabIndex = 17
        '
        'lytPrincipal
        '
        Me.lytPrincipal.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lytPrincipal.ColumnCount = 1
        Me.lytPrincipal.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.lytPrincipal.Controls.Add(Me.lytSuperior, 0, 0)
        Me.lytPrincipal.Controls.Add(Me.lytInferior, 0, 4)
        Me.lytPrincipal.Controls.Add(Me.lytInformacion, 0, 1)
        Me.lytPrincipal.Controls.Add(Me.lytCalificaciones, 0, 3)
        Me.lytPrincipal.Controls.Add(Me.lytObservaciones, 0, 2)
        Me.lytPrincipal.Location = New System.Drawing.Point(13, 12)
        Me.lytPrincipal.Name = "lytPrincipal"
        Me.lytPrincipal.RowCount = 5
        Me.lytPrincipal.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 9.433962!))
        Me.lytPrincipal.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 26.20545!))
        Me.lytPrincipal.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.96436!))
        Me.lytPrincipal.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 35.84906!))
        Me.lytPrincipal.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.54717!))
        Me.lytPrincipal.Size = New System.Drawing.Size(1147, 632)
        Me.lytPrincipal.TabIndex = 18
        '
        'FInsertaKardexDirecto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1172, 657)
        Me.Controls.Add(Me.lytPrincipal)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(1192, 700)
        Me.MinimumSize = New System.Drawing.Size(1192, 700)
        Me.Name = "FInsertaKardexDirecto"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "  Insertar Materias en Kardex"
        Me.TopMost = True
        CType(Me.TiposExamenBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataSet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProfesoresBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CiclosEscolaresBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ModalidadPreInscripcionesBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dv_calificaciones, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CiclosPeriodosBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TiposElectivaLibreBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumeroDeExamenesBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.lytInformacion.ResumeLayout(False)
        Me.TableLayoutPanel9.ResumeLayout(False)
        Me.TableLayoutPanel9.PerformLayout()
        Me.TableLayoutPanel8.ResumeLayout(False)
        Me.TableLayoutPanel8.PerformLayout()
        Me.TableLayoutPanel7.ResumeLayout(False)
        Me.TableLayoutPanel7.PerformLayout()
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.TableLayoutPanel6.PerformLayout()
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel5.PerformLayout()
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.lytObservaciones.ResumeLayout(False)
        Me.lytObservaciones.PerformLayout()
        Me.lytCalificaciones.ResumeLayout(False)
        Me.lytCalificaciones.PerformLayout()
        Me.TableLayoutPanel11.ResumeLayout(False)
        Me.TableLayoutPanel11.PerformLayout()
        Me.TableLayoutPanel12.ResumeLayout(False)
        Me.lytSuperior.ResumeLayout(False)
        Me.lytSuperior.PerformLayout()
        Me.lytInferior.ResumeLayout(False)
        Me.lytPrincipal.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
