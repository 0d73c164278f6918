<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FImportar_Grupos_DUI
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
        Me.components = New System.ComponentModel.Container
        Me.b_iniciar_proceso = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar
        Me.ProgressBar3 = New System.Windows.Forms.ProgressBar
        Me.ProgressBar4 = New System.Windows.Forms.ProgressBar
        Me.lab_van = New System.Windows.Forms.Label
        Me.lab_son = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.b_ver_estructura = New System.Windows.Forms.Button
        Me.lab_p3 = New System.Windows.Forms.Label
        Me.lab_p4 = New System.Windows.Forms.Label
        Me.lab_p2 = New System.Windows.Forms.Label
        Me.lab_p1 = New System.Windows.Forms.Label
        Me.b_cancelar = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'b_iniciar_proceso
        '
        Me.b_iniciar_proceso.BackColor = System.Drawing.Color.White
        Me.b_iniciar_proceso.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.b_iniciar_proceso.ForeColor = System.Drawing.Color.Blue
        Me.b_iniciar_proceso.Location = New System.Drawing.Point(391, 306)
        Me.b_iniciar_proceso.Name = "b_iniciar_proceso"
        Me.b_iniciar_proceso.Size = New System.Drawing.Size(73, 27)
        Me.b_iniciar_proceso.TabIndex = 0
        Me.b_iniciar_proceso.Text = "Iniciar"
        Me.b_iniciar_proceso.UseVisualStyleBackColor = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(93, 41)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(113, 15)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Copiar archivo DBF"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(60, 97)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(145, 15)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "Verificar RPES existentes"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(4, 152)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(201, 15)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "Actualizando RPES no encontrados"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(68, 207)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(137, 15)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "Realizando importación"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(208, 38)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(161, 20)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 4
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Location = New System.Drawing.Point(208, 95)
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(161, 20)
        Me.ProgressBar2.TabIndex = 4
        '
        'ProgressBar3
        '
        Me.ProgressBar3.Location = New System.Drawing.Point(208, 150)
        Me.ProgressBar3.Name = "ProgressBar3"
        Me.ProgressBar3.Size = New System.Drawing.Size(161, 20)
        Me.ProgressBar3.TabIndex = 4
        '
        'ProgressBar4
        '
        Me.ProgressBar4.Location = New System.Drawing.Point(208, 205)
        Me.ProgressBar4.Name = "ProgressBar4"
        Me.ProgressBar4.Size = New System.Drawing.Size(161, 20)
        Me.ProgressBar4.TabIndex = 4
        '
        'lab_van
        '
        Me.lab_van.AutoSize = True
        Me.lab_van.Location = New System.Drawing.Point(239, 230)
        Me.lab_van.Name = "lab_van"
        Me.lab_van.Size = New System.Drawing.Size(14, 15)
        Me.lab_van.TabIndex = 6
        Me.lab_van.Text = "0"
        Me.lab_van.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lab_son
        '
        Me.lab_son.AutoSize = True
        Me.lab_son.Location = New System.Drawing.Point(297, 230)
        Me.lab_son.Name = "lab_son"
        Me.lab_son.Size = New System.Drawing.Size(14, 15)
        Me.lab_son.TabIndex = 6
        Me.lab_son.Text = "0"
        Me.lab_son.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(277, 230)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(21, 15)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "de"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.b_ver_estructura)
        Me.GroupBox1.Controls.Add(Me.lab_p3)
        Me.GroupBox1.Controls.Add(Me.lab_p4)
        Me.GroupBox1.Controls.Add(Me.lab_p2)
        Me.GroupBox1.Controls.Add(Me.lab_p1)
        Me.GroupBox1.Controls.Add(Me.lab_son)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.lab_van)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.ProgressBar1)
        Me.GroupBox1.Controls.Add(Me.ProgressBar2)
        Me.GroupBox1.Controls.Add(Me.ProgressBar3)
        Me.GroupBox1.Controls.Add(Me.ProgressBar4)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 18)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(470, 254)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        '
        'b_ver_estructura
        '
        Me.b_ver_estructura.BackColor = System.Drawing.Color.White
        Me.b_ver_estructura.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.b_ver_estructura.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.b_ver_estructura.ForeColor = System.Drawing.Color.Green
        Me.b_ver_estructura.Location = New System.Drawing.Point(60, 36)
        Me.b_ver_estructura.Name = "b_ver_estructura"
        Me.b_ver_estructura.Size = New System.Drawing.Size(29, 23)
        Me.b_ver_estructura.TabIndex = 8
        Me.b_ver_estructura.Text = "?"
        Me.ToolTip1.SetToolTip(Me.b_ver_estructura, "Campos de la Tabla a Importar")
        Me.b_ver_estructura.UseVisualStyleBackColor = False
        '
        'lab_p3
        '
        Me.lab_p3.AutoSize = True
        Me.lab_p3.ForeColor = System.Drawing.Color.Blue
        Me.lab_p3.Location = New System.Drawing.Point(375, 152)
        Me.lab_p3.Name = "lab_p3"
        Me.lab_p3.Size = New System.Drawing.Size(82, 15)
        Me.lab_p3.TabIndex = 6
        Me.lab_p3.Text = "procesando..."
        Me.lab_p3.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lab_p3.Visible = False
        '
        'lab_p4
        '
        Me.lab_p4.AutoSize = True
        Me.lab_p4.ForeColor = System.Drawing.Color.Blue
        Me.lab_p4.Location = New System.Drawing.Point(375, 207)
        Me.lab_p4.Name = "lab_p4"
        Me.lab_p4.Size = New System.Drawing.Size(82, 15)
        Me.lab_p4.TabIndex = 6
        Me.lab_p4.Text = "procesando..."
        Me.lab_p4.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lab_p4.Visible = False
        '
        'lab_p2
        '
        Me.lab_p2.AutoSize = True
        Me.lab_p2.ForeColor = System.Drawing.Color.Blue
        Me.lab_p2.Location = New System.Drawing.Point(375, 97)
        Me.lab_p2.Name = "lab_p2"
        Me.lab_p2.Size = New System.Drawing.Size(82, 15)
        Me.lab_p2.TabIndex = 6
        Me.lab_p2.Text = "procesando..."
        Me.lab_p2.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lab_p2.Visible = False
        '
        'lab_p1
        '
        Me.lab_p1.AutoSize = True
        Me.lab_p1.ForeColor = System.Drawing.Color.Blue
        Me.lab_p1.Location = New System.Drawing.Point(375, 41)
        Me.lab_p1.Name = "lab_p1"
        Me.lab_p1.Size = New System.Drawing.Size(82, 15)
        Me.lab_p1.TabIndex = 6
        Me.lab_p1.Text = "procesando..."
        Me.lab_p1.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lab_p1.Visible = False
        '
        'b_cancelar
        '
        Me.b_cancelar.BackColor = System.Drawing.Color.White
        Me.b_cancelar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.b_cancelar.ForeColor = System.Drawing.Color.Red
        Me.b_cancelar.Location = New System.Drawing.Point(292, 306)
        Me.b_cancelar.Name = "b_cancelar"
        Me.b_cancelar.Size = New System.Drawing.Size(73, 27)
        Me.b_cancelar.TabIndex = 0
        Me.b_cancelar.Text = "Cancelar"
        Me.b_cancelar.UseVisualStyleBackColor = False
        '
        'ToolTip1
        '
        Me.ToolTip1.AutomaticDelay = 200
        Me.ToolTip1.AutoPopDelay = 1500
        Me.ToolTip1.InitialDelay = 200
        Me.ToolTip1.ReshowDelay = 40
        '
        'FImportar_Grupos_DUI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(494, 342)
        Me.Controls.Add(Me.b_cancelar)
        Me.Controls.Add(Me.b_iniciar_proceso)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(510, 381)
        Me.MinimumSize = New System.Drawing.Size(510, 381)
        Me.Name = "FImportar_Grupos_DUI"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Importar GRUPOS del DUI"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents b_iniciar_proceso As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar3 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar4 As System.Windows.Forms.ProgressBar
    Friend WithEvents lab_van As System.Windows.Forms.Label
    Friend WithEvents lab_son As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lab_p1 As System.Windows.Forms.Label
    Friend WithEvents lab_p3 As System.Windows.Forms.Label
    Friend WithEvents lab_p4 As System.Windows.Forms.Label
    Friend WithEvents lab_p2 As System.Windows.Forms.Label
    Friend WithEvents b_cancelar As System.Windows.Forms.Button
    Friend WithEvents b_ver_estructura As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
