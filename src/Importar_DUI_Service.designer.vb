<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Importar_DUI_Service
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.b_iniciar_procesod = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lab_vand = New System.Windows.Forms.Label()
        Me.lab_sond = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.lab_actualizadosd = New System.Windows.Forms.Label()
        Me.gbAlumnos = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.lbTotalNum = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lbFinal = New System.Windows.Forms.Label()
        Me.progress2 = New System.Windows.Forms.Label()
        Me.progress1 = New System.Windows.Forms.Label()
        Me.lab_p1d = New System.Windows.Forms.Label()
        Me.lab_p2d = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.b_cancelard = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lab_titulo = New System.Windows.Forms.Label()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.colClaveUnica = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCiclo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMateria = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEstado = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colVer = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colError = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lbEstado = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lbHoraInicial = New System.Windows.Forms.Label()
        Me.lbHInicial = New System.Windows.Forms.Label()
        Me.lbTiempoTrasncurrido = New System.Windows.Forms.Label()
        Me.lbTiempoT = New System.Windows.Forms.Label()
        Me.gbTiempo = New System.Windows.Forms.GroupBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.gbAlumnos.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.gbTiempo.SuspendLayout()
        Me.SuspendLayout()
        '
        'b_iniciar_procesod
        '
        Me.b_iniciar_procesod.BackColor = System.Drawing.Color.White
        Me.b_iniciar_procesod.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.b_iniciar_procesod.ForeColor = System.Drawing.Color.Blue
        Me.b_iniciar_procesod.Location = New System.Drawing.Point(3, 3)
        Me.b_iniciar_procesod.Name = "b_iniciar_procesod"
        Me.b_iniciar_procesod.Size = New System.Drawing.Size(67, 25)
        Me.b_iniciar_procesod.TabIndex = 0
        Me.b_iniciar_procesod.Text = "Procesar"
        Me.b_iniciar_procesod.UseVisualStyleBackColor = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(37, 70)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(206, 15)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "Realizando Validación e Importación"
        '
        'lab_vand
        '
        Me.lab_vand.AutoSize = True
        Me.lab_vand.ForeColor = System.Drawing.Color.Blue
        Me.lab_vand.Location = New System.Drawing.Point(3, 0)
        Me.lab_vand.Name = "lab_vand"
        Me.lab_vand.Size = New System.Drawing.Size(14, 15)
        Me.lab_vand.TabIndex = 0
        Me.lab_vand.Text = "0"
        Me.lab_vand.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lab_sond
        '
        Me.lab_sond.AutoSize = True
        Me.lab_sond.Location = New System.Drawing.Point(50, 0)
        Me.lab_sond.Name = "lab_sond"
        Me.lab_sond.Size = New System.Drawing.Size(14, 15)
        Me.lab_sond.TabIndex = 6
        Me.lab_sond.Text = "0"
        Me.lab_sond.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(23, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(21, 15)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "de"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.gbAlumnos)
        Me.GroupBox1.Controls.Add(Me.progress2)
        Me.GroupBox1.Controls.Add(Me.progress1)
        Me.GroupBox1.Controls.Add(Me.lab_p1d)
        Me.GroupBox1.Controls.Add(Me.lab_p2d)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(468, 170)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.TableLayoutPanel2)
        Me.GroupBox2.Controls.Add(Me.lab_actualizadosd)
        Me.GroupBox2.Location = New System.Drawing.Point(165, 104)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(297, 62)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Registros"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 19)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(159, 15)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Actualizados y/o insertados:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(109, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 15)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Validados:"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.Controls.Add(Me.lab_vand, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label1, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.lab_sond, 2, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(179, 41)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(115, 18)
        Me.TableLayoutPanel2.TabIndex = 8
        '
        'lab_actualizadosd
        '
        Me.lab_actualizadosd.ForeColor = System.Drawing.Color.Blue
        Me.lab_actualizadosd.Location = New System.Drawing.Point(182, 19)
        Me.lab_actualizadosd.Name = "lab_actualizadosd"
        Me.lab_actualizadosd.Size = New System.Drawing.Size(46, 14)
        Me.lab_actualizadosd.TabIndex = 0
        Me.lab_actualizadosd.Text = "0"
        Me.lab_actualizadosd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'gbAlumnos
        '
        Me.gbAlumnos.Controls.Add(Me.TableLayoutPanel3)
        Me.gbAlumnos.Location = New System.Drawing.Point(8, 105)
        Me.gbAlumnos.Name = "gbAlumnos"
        Me.gbAlumnos.Size = New System.Drawing.Size(151, 60)
        Me.gbAlumnos.TabIndex = 9
        Me.gbAlumnos.TabStop = False
        Me.gbAlumnos.Text = "Total"
        Me.gbAlumnos.Visible = False
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 3
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.lbTotalNum, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Label3, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.lbFinal, 2, 0)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(6, 26)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(139, 18)
        Me.TableLayoutPanel3.TabIndex = 1
        '
        'lbTotalNum
        '
        Me.lbTotalNum.ForeColor = System.Drawing.Color.Blue
        Me.lbTotalNum.Location = New System.Drawing.Point(3, 0)
        Me.lbTotalNum.Name = "lbTotalNum"
        Me.lbTotalNum.Size = New System.Drawing.Size(52, 14)
        Me.lbTotalNum.TabIndex = 0
        Me.lbTotalNum.Text = "0"
        Me.lbTotalNum.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(61, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(21, 14)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "de"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbFinal
        '
        Me.lbFinal.ForeColor = System.Drawing.Color.Black
        Me.lbFinal.Location = New System.Drawing.Point(88, 0)
        Me.lbFinal.Name = "lbFinal"
        Me.lbFinal.Size = New System.Drawing.Size(48, 14)
        Me.lbFinal.TabIndex = 0
        Me.lbFinal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'progress2
        '
        Me.progress2.BackColor = System.Drawing.Color.Transparent
        Me.progress2.ForeColor = System.Drawing.Color.Blue
        Me.progress2.Image = My.Resources.Resources.cargando_loading_028
        Me.progress2.Location = New System.Drawing.Point(258, 61)
        Me.progress2.Name = "progress2"
        Me.progress2.Size = New System.Drawing.Size(60, 33)
        Me.progress2.TabIndex = 6
        Me.progress2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.progress2.Visible = False
        '
        'progress1
        '
        Me.progress1.BackColor = System.Drawing.Color.Transparent
        Me.progress1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.progress1.ForeColor = System.Drawing.Color.Blue
        Me.progress1.Image = My.Resources.Resources.cargando_loading_028
        Me.progress1.Location = New System.Drawing.Point(258, 11)
        Me.progress1.Name = "progress1"
        Me.progress1.Size = New System.Drawing.Size(60, 33)
        Me.progress1.TabIndex = 6
        Me.progress1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.progress1.Visible = False
        '
        'lab_p1d
        '
        Me.lab_p1d.AutoSize = True
        Me.lab_p1d.ForeColor = System.Drawing.Color.Blue
        Me.lab_p1d.Location = New System.Drawing.Point(331, 20)
        Me.lab_p1d.Name = "lab_p1d"
        Me.lab_p1d.Size = New System.Drawing.Size(83, 15)
        Me.lab_p1d.TabIndex = 6
        Me.lab_p1d.Text = "Procesando..."
        Me.lab_p1d.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lab_p1d.Visible = False
        '
        'lab_p2d
        '
        Me.lab_p2d.AutoSize = True
        Me.lab_p2d.ForeColor = System.Drawing.Color.Blue
        Me.lab_p2d.Location = New System.Drawing.Point(331, 70)
        Me.lab_p2d.Name = "lab_p2d"
        Me.lab_p2d.Size = New System.Drawing.Size(83, 15)
        Me.lab_p2d.TabIndex = 6
        Me.lab_p2d.Text = "Procesando..."
        Me.lab_p2d.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lab_p2d.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(37, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(195, 15)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Obteniendo datos del Servicio DUI"
        '
        'b_cancelard
        '
        Me.b_cancelard.BackColor = System.Drawing.Color.White
        Me.b_cancelard.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.b_cancelard.ForeColor = System.Drawing.Color.Red
        Me.b_cancelard.Location = New System.Drawing.Point(103, 3)
        Me.b_cancelard.Name = "b_cancelard"
        Me.b_cancelard.Size = New System.Drawing.Size(70, 25)
        Me.b_cancelard.TabIndex = 0
        Me.b_cancelard.Text = "Cancelar"
        Me.b_cancelard.UseVisualStyleBackColor = False
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Location = New System.Drawing.Point(10, 46)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Panel1MinSize = 5
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.Color.White
        Me.SplitContainer1.Panel2MinSize = 5
        Me.SplitContainer1.Size = New System.Drawing.Size(486, 174)
        Me.SplitContainer1.SplitterDistance = 475
        Me.SplitContainer1.TabIndex = 0
        Me.SplitContainer1.TabStop = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 42.44186!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.7907!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 43.9759!))
        Me.TableLayoutPanel1.Controls.Add(Me.b_iniciar_procesod, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.b_cancelard, 2, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(313, 446)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(181, 31)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'lab_titulo
        '
        Me.lab_titulo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lab_titulo.Font = New System.Drawing.Font("Arial", 10.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_titulo.ForeColor = System.Drawing.Color.Black
        Me.lab_titulo.Location = New System.Drawing.Point(10, 8)
        Me.lab_titulo.Name = "lab_titulo"
        Me.lab_titulo.Size = New System.Drawing.Size(476, 39)
        Me.lab_titulo.TabIndex = 1
        Me.lab_titulo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.BackgroundColor = System.Drawing.Color.White
        Me.DataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colClaveUnica, Me.colCiclo, Me.colMateria, Me.colEstado, Me.colVer, Me.colError})
        Me.DataGridView1.Location = New System.Drawing.Point(8, 21)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.Size = New System.Drawing.Size(468, 158)
        Me.DataGridView1.TabIndex = 2
        '
        'colClaveUnica
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colClaveUnica.DefaultCellStyle = DataGridViewCellStyle6
        Me.colClaveUnica.HeaderText = "Clave Unica"
        Me.colClaveUnica.Name = "colClaveUnica"
        Me.colClaveUnica.ReadOnly = True
        Me.colClaveUnica.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colClaveUnica.Width = 90
        '
        'colCiclo
        '
        Me.colCiclo.HeaderText = "Ciclo Escolar"
        Me.colCiclo.Name = "colCiclo"
        Me.colCiclo.ReadOnly = True
        Me.colCiclo.Width = 95
        '
        'colMateria
        '
        Me.colMateria.HeaderText = "Clave de materia"
        Me.colMateria.Name = "colMateria"
        Me.colMateria.ReadOnly = True
        Me.colMateria.Width = 75
        '
        'colEstado
        '
        Me.colEstado.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colEstado.HeaderText = "Estado"
        Me.colEstado.Name = "colEstado"
        Me.colEstado.ReadOnly = True
        '
        'colVer
        '
        Me.colVer.HeaderText = "Ver"
        Me.colVer.Name = "colVer"
        Me.colVer.ReadOnly = True
        Me.colVer.Width = 40
        '
        'colError
        '
        Me.colError.HeaderText = "Error"
        Me.colError.Name = "colError"
        Me.colError.ReadOnly = True
        Me.colError.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.DataGridView1)
        Me.GroupBox3.Location = New System.Drawing.Point(10, 226)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(482, 185)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Reporte..."
        '
        'lbEstado
        '
        Me.lbEstado.AutoSize = True
        Me.lbEstado.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbEstado.Location = New System.Drawing.Point(342, 419)
        Me.lbEstado.Name = "lbEstado"
        Me.lbEstado.Size = New System.Drawing.Size(125, 15)
        Me.lbEstado.TabIndex = 4
        Me.lbEstado.Text = "Proceso terminado..."
        Me.lbEstado.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 1200
        '
        'lbHoraInicial
        '
        Me.lbHoraInicial.Location = New System.Drawing.Point(115, 8)
        Me.lbHoraInicial.Name = "lbHoraInicial"
        Me.lbHoraInicial.Size = New System.Drawing.Size(74, 16)
        Me.lbHoraInicial.TabIndex = 5
        Me.lbHoraInicial.Text = "00:00:00"
        Me.lbHoraInicial.Visible = False
        '
        'lbHInicial
        '
        Me.lbHInicial.AutoSize = True
        Me.lbHInicial.Location = New System.Drawing.Point(69, 8)
        Me.lbHInicial.Name = "lbHInicial"
        Me.lbHInicial.Size = New System.Drawing.Size(42, 15)
        Me.lbHInicial.TabIndex = 5
        Me.lbHInicial.Text = "Inicial:"
        Me.lbHInicial.Visible = False
        '
        'lbTiempoTrasncurrido
        '
        Me.lbTiempoTrasncurrido.Location = New System.Drawing.Point(115, 26)
        Me.lbTiempoTrasncurrido.Name = "lbTiempoTrasncurrido"
        Me.lbTiempoTrasncurrido.Size = New System.Drawing.Size(74, 16)
        Me.lbTiempoTrasncurrido.TabIndex = 5
        Me.lbTiempoTrasncurrido.Text = "00:00:00"
        '
        'lbTiempoT
        '
        Me.lbTiempoT.AutoSize = True
        Me.lbTiempoT.Location = New System.Drawing.Point(31, 26)
        Me.lbTiempoT.Name = "lbTiempoT"
        Me.lbTiempoT.Size = New System.Drawing.Size(80, 15)
        Me.lbTiempoT.TabIndex = 5
        Me.lbTiempoT.Text = "Transcurrido:"
        '
        'gbTiempo
        '
        Me.gbTiempo.Controls.Add(Me.lbHoraInicial)
        Me.gbTiempo.Controls.Add(Me.lbTiempoT)
        Me.gbTiempo.Controls.Add(Me.lbTiempoTrasncurrido)
        Me.gbTiempo.Controls.Add(Me.lbHInicial)
        Me.gbTiempo.Location = New System.Drawing.Point(13, 415)
        Me.gbTiempo.Name = "gbTiempo"
        Me.gbTiempo.Size = New System.Drawing.Size(199, 62)
        Me.gbTiempo.TabIndex = 6
        Me.gbTiempo.TabStop = False
        Me.gbTiempo.Text = "Tiempo"
        Me.gbTiempo.Visible = False
        '
        'Importar_DUI_Service
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(504, 486)
        Me.Controls.Add(Me.gbTiempo)
        Me.Controls.Add(Me.lbEstado)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.lab_titulo)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(520, 525)
        Me.MinimumSize = New System.Drawing.Size(520, 525)
        Me.Name = "Importar_DUI_Service"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Importar Calificaciones del DUI"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.gbAlumnos.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.gbTiempo.ResumeLayout(False)
        Me.gbTiempo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents b_iniciar_procesod As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lab_vand As System.Windows.Forms.Label
    Friend WithEvents lab_sond As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lab_p2d As System.Windows.Forms.Label
    Friend WithEvents b_cancelard As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lab_p1d As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lab_actualizadosd As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lab_titulo As System.Windows.Forms.Label
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents progress1 As System.Windows.Forms.Label
    Friend WithEvents progress2 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lbEstado As System.Windows.Forms.Label
    Friend WithEvents lbTotalNum As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lbHoraInicial As System.Windows.Forms.Label
    Friend WithEvents lbHInicial As System.Windows.Forms.Label
    Friend WithEvents lbTiempoTrasncurrido As System.Windows.Forms.Label
    Friend WithEvents lbTiempoT As System.Windows.Forms.Label
    Friend WithEvents gbTiempo As System.Windows.Forms.GroupBox
    Friend WithEvents gbAlumnos As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lbFinal As System.Windows.Forms.Label
    Friend WithEvents colClaveUnica As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCiclo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMateria As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colEstado As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colVer As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colError As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
