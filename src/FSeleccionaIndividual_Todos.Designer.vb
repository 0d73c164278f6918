<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FSeleccionaIndividual_Todos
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
        Me.b_continuar = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rb_XCarrera = New System.Windows.Forms.RadioButton()
        Me.labAviso = New System.Windows.Forms.Label()
        Me.rb_XSemestre = New System.Windows.Forms.RadioButton()
        Me.rb_todos = New System.Windows.Forms.RadioButton()
        Me.rb_individual = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbClaveUnica = New System.Windows.Forms.TextBox()
        Me.b_cancelar = New System.Windows.Forms.Button()
        Me.cbOpciones = New System.Windows.Forms.ComboBox()
        Me.lbCiclo = New System.Windows.Forms.Label()
        Me.lbDescripcion = New System.Windows.Forms.Label()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'b_continuar
        '
        Me.b_continuar.BackColor = System.Drawing.Color.White
        Me.b_continuar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.b_continuar.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.b_continuar.ForeColor = System.Drawing.Color.Blue
        Me.b_continuar.Location = New System.Drawing.Point(3, 3)
        Me.b_continuar.Name = "b_continuar"
        Me.b_continuar.Size = New System.Drawing.Size(72, 26)
        Me.b_continuar.TabIndex = 0
        Me.b_continuar.Text = "Continuar"
        Me.b_continuar.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rb_XCarrera)
        Me.GroupBox1.Controls.Add(Me.labAviso)
        Me.GroupBox1.Controls.Add(Me.rb_XSemestre)
        Me.GroupBox1.Controls.Add(Me.rb_todos)
        Me.GroupBox1.Controls.Add(Me.rb_individual)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(26, 25)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(568, 102)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Importar a Kardex desde DUI"
        '
        'rb_XCarrera
        '
        Me.rb_XCarrera.AutoSize = True
        Me.rb_XCarrera.ForeColor = System.Drawing.Color.Black
        Me.rb_XCarrera.Location = New System.Drawing.Point(430, 49)
        Me.rb_XCarrera.Name = "rb_XCarrera"
        Me.rb_XCarrera.Size = New System.Drawing.Size(100, 21)
        Me.rb_XCarrera.TabIndex = 3
        Me.rb_XCarrera.TabStop = True
        Me.rb_XCarrera.Text = "Por Carrera"
        Me.rb_XCarrera.UseVisualStyleBackColor = True
        '
        'labAviso
        '
        Me.labAviso.AutoSize = True
        Me.labAviso.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labAviso.ForeColor = System.Drawing.Color.DimGray
        Me.labAviso.Location = New System.Drawing.Point(30, 79)
        Me.labAviso.Name = "labAviso"
        Me.labAviso.Size = New System.Drawing.Size(0, 15)
        Me.labAviso.TabIndex = 2
        '
        'rb_XSemestre
        '
        Me.rb_XSemestre.AutoSize = True
        Me.rb_XSemestre.ForeColor = System.Drawing.Color.Black
        Me.rb_XSemestre.Location = New System.Drawing.Point(281, 49)
        Me.rb_XSemestre.Name = "rb_XSemestre"
        Me.rb_XSemestre.Size = New System.Drawing.Size(112, 21)
        Me.rb_XSemestre.TabIndex = 1
        Me.rb_XSemestre.TabStop = True
        Me.rb_XSemestre.Text = "Por Semestre"
        Me.rb_XSemestre.UseVisualStyleBackColor = True
        '
        'rb_todos
        '
        Me.rb_todos.AutoSize = True
        Me.rb_todos.ForeColor = System.Drawing.Color.Black
        Me.rb_todos.Location = New System.Drawing.Point(42, 49)
        Me.rb_todos.Name = "rb_todos"
        Me.rb_todos.Size = New System.Drawing.Size(66, 21)
        Me.rb_todos.TabIndex = 0
        Me.rb_todos.TabStop = True
        Me.rb_todos.Text = "Todos"
        Me.rb_todos.UseVisualStyleBackColor = True
        '
        'rb_individual
        '
        Me.rb_individual.AutoSize = True
        Me.rb_individual.ForeColor = System.Drawing.Color.Black
        Me.rb_individual.Location = New System.Drawing.Point(145, 49)
        Me.rb_individual.Name = "rb_individual"
        Me.rb_individual.Size = New System.Drawing.Size(99, 21)
        Me.rb_individual.TabIndex = 0
        Me.rb_individual.TabStop = True
        Me.rb_individual.Text = "Por Alumno"
        Me.rb_individual.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(146, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 15)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Clave Única"
        '
        'tbClaveUnica
        '
        Me.tbClaveUnica.Location = New System.Drawing.Point(224, 22)
        Me.tbClaveUnica.MaxLength = 6
        Me.tbClaveUnica.Name = "tbClaveUnica"
        Me.tbClaveUnica.Size = New System.Drawing.Size(100, 20)
        Me.tbClaveUnica.TabIndex = 1
        '
        'b_cancelar
        '
        Me.b_cancelar.BackColor = System.Drawing.Color.White
        Me.b_cancelar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.b_cancelar.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.b_cancelar.ForeColor = System.Drawing.Color.Red
        Me.b_cancelar.Location = New System.Drawing.Point(104, 3)
        Me.b_cancelar.Name = "b_cancelar"
        Me.b_cancelar.Size = New System.Drawing.Size(72, 26)
        Me.b_cancelar.TabIndex = 0
        Me.b_cancelar.Text = "Cancelar"
        Me.b_cancelar.UseVisualStyleBackColor = False
        '
        'cbOpciones
        '
        Me.cbOpciones.BackColor = System.Drawing.Color.White
        Me.cbOpciones.ForeColor = System.Drawing.Color.Blue
        Me.cbOpciones.FormattingEnabled = True
        Me.cbOpciones.Location = New System.Drawing.Point(129, 17)
        Me.cbOpciones.Name = "cbOpciones"
        Me.cbOpciones.Size = New System.Drawing.Size(158, 21)
        Me.cbOpciones.TabIndex = 2
        Me.cbOpciones.Visible = False
        '
        'lbCiclo
        '
        Me.lbCiclo.AutoSize = True
        Me.lbCiclo.Location = New System.Drawing.Point(330, 20)
        Me.lbCiclo.Name = "lbCiclo"
        Me.lbCiclo.Size = New System.Drawing.Size(48, 13)
        Me.lbCiclo.TabIndex = 3
        Me.lbCiclo.Text = "( actual )"
        Me.lbCiclo.Visible = False
        '
        'lbDescripcion
        '
        Me.lbDescripcion.Location = New System.Drawing.Point(129, 44)
        Me.lbDescripcion.Name = "lbDescripcion"
        Me.lbDescripcion.Size = New System.Drawing.Size(158, 17)
        Me.lbDescripcion.TabIndex = 0
        Me.lbDescripcion.Text = "--------"
        Me.lbDescripcion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbDescripcion.Visible = False
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Location = New System.Drawing.Point(75, 135)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.tbClaveUnica)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer2.Panel1Collapsed = True
        Me.SplitContainer2.Panel1MinSize = 1
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.cbOpciones)
        Me.SplitContainer2.Panel2.Controls.Add(Me.lbDescripcion)
        Me.SplitContainer2.Panel2.Controls.Add(Me.lbCiclo)
        Me.SplitContainer2.Panel2MinSize = 1
        Me.SplitContainer2.Size = New System.Drawing.Size(470, 62)
        Me.SplitContainer2.SplitterDistance = 46
        Me.SplitContainer2.TabIndex = 4
        Me.SplitContainer2.Visible = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 45.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 45.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.b_continuar, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.b_cancelar, 2, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(408, 208)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(186, 32)
        Me.TableLayoutPanel1.TabIndex = 5
        '
        'FSeleccionaIndividual_Todos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(621, 247)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.SplitContainer2)
        Me.Controls.Add(Me.GroupBox1)
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(637, 286)
        Me.MinimumSize = New System.Drawing.Size(637, 286)
        Me.Name = "FSeleccionaIndividual_Todos"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Seleccionar la opción deseada..."
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        Me.SplitContainer2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents b_continuar As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rb_individual As System.Windows.Forms.RadioButton
    Friend WithEvents rb_todos As System.Windows.Forms.RadioButton
    Friend WithEvents b_cancelar As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbClaveUnica As System.Windows.Forms.TextBox
    Friend WithEvents rb_XSemestre As System.Windows.Forms.RadioButton
    Friend WithEvents cbOpciones As System.Windows.Forms.ComboBox
    Friend WithEvents lbCiclo As System.Windows.Forms.Label
    Friend WithEvents lbDescripcion As System.Windows.Forms.Label
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents labAviso As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents rb_XCarrera As System.Windows.Forms.RadioButton
End Class
