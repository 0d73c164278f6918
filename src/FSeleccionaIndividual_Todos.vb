' Lets the user pick how wide an import should be (every student, one student by key, one cycle
' and period, or one career) and then opens Importar_DUI_Service as a modal dialog with matching
' arguments. On Load it builds two lookup lists once: four cycle/period entries derived from the
' current and previous school cycles returned by CiclosEscolaresFacade, and the careers returned
' by the Listado_Carreras stored procedure. The radio button handlers set objTipo, resize the form
' and refill cbOpciones from those lists, but they only act after the Shown event sets
' iniciar_controles. The continue button validates the chosen mode, turns the selected combo text
' into career, cycle and period arguments, and hides this form while the import dialog runs.
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports Calcular_Ciclo_Periodo

Public Class FSeleccionaIndividual_Todos
    ''' <summary>
    ''' Selected import scope. It is reset to SIN_ELEGIR on Load, changed only by the radio
    ''' handlers, branched on by B_continuar_Click and passed unchanged to Importar_DUI_Service.
    ''' </summary>
    Private objTipo As TIPO
    Private modifico As String
    Private clave_entidad As String
    ''' <summary>
    ''' Texts shown in lbDescripcion by cbOpciones_SelectedIndexChanged for combo index 0 (current)
    ''' and index 1 (previous).
    ''' </summary>
    Private detalleMesesActual As String = ""
    Private detalleMesesAnterior As String = ""

    ''' <summary>
    ''' Stays False until the Shown event, so checked-state changes raised while the form is built
    ''' and loaded do not switch modes or resize the form.
    ''' </summary>
    Private iniciar_controles As Boolean = False
    Private pruebaDUI As Boolean
    ''' <summary>
    ''' Both lists are filled once in the Load handler. carreras is Nothing when the stored
    ''' procedure fails or returns no rows; semestres is Nothing when the cycle lookup fails.
    ''' </summary>
    Private carreras As DataTable
    Private semestres As DataTable

    Private conexion As String
    ''' <summary>
    ''' Created in the constructor with the same connection string. Only ObtenerCicloEscolarActual
    ''' uses it.
    ''' </summary>
    Private WithEvents _ciclosEscolaresFacade As CiclosEscolaresFacade
    ''' <summary>
    ''' Not started here; it is only handed to the import dialog.
    ''' </summary>
    Private hiloEspera As New BackgroundWorker
    ''' <summary>
    ''' Full name of the student found by ExisteAlumno, used to build the import dialog's title in
    ''' individual mode.
    ''' </summary>
    Private nombre As String = ""

#Region "Constructor"
    ''' <summary>
    ''' Keeps the connection string, user and entity key for the import dialog and the lookups, and
    ''' hides the options panel until a mode is chosen.
    ''' </summary>
    Public Sub New(ByVal cadena_conexion As String, ByVal usuario As String, ByVal cve_entidad As String, ByVal pruebaDUI As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        conexion = cadena_conexion
        modifico = usuario
        clave_entidad = cve_entidad
        SplitContainer2.Visible = False
        tbClaveUnica.Text = ""
        Me.pruebaDUI = pruebaDUI
        SplitContainer2.Refresh()

        _ciclosEscolaresFacade = New CiclosEscolaresFacade(cadena_conexion)
    End Sub
#End Region

#Region "Eventos click, mause, etc"
    ''' <summary>
    ''' Each mode maps to the RealizarImportacion arguments (carrera, ciclo, periodo, titulo). Empty
    ''' strings mean the filter is not used in that mode.
    ''' </summary>
    Private Sub B_continuar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles b_continuar.Click

        If objTipo <> TIPO.SIN_ELEGIR Then
            If objTipo = TIPO.TODOS Then
                RealizarImportacion("", "", "", "Todos los Alumnos")
            ElseIf objTipo = TIPO.INDIVIDUAL Then

                ' Succeeds only when the key is all digits and a matching student row exists. As a
                ' side effect, it fills nombre for the title.
                If ValidaClaveUnica(tbClaveUnica.Text) = True Then
                    RealizarImportacion("", "", "", "Alumno: " + nombre)
                Else
                    MessageBox.Show("Clave única no válida...", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            ElseIf objTipo = TIPO.POR_SEMESTRE Then
                If cbOpciones.SelectedIndex <> -1 Then
                    ' Entries are built as cycle, two spaces, period. For "2020-2021  S1",
                    ' Substring(0, 9) gives "2020-2021" and Substring(11, 2) gives "S1". This
                    ' depends on a 9-character cycle and a 2-character period.
                    RealizarImportacion("", cbOpciones.SelectedItem.ToString.Substring(0, 9), cbOpciones.SelectedItem.ToString.Substring(11, 2), "Ciclo Escolar: " + cbOpciones.SelectedItem.ToString)
                Else
                    MessageBox.Show("Es necesario seleccionar un ciclo escolar", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            ElseIf objTipo = TIPO.POR_CARRERA Then
                If cbOpciones.SelectedIndex <> -1 Then
                    Dim splitQtes() As String
                    ' Entries are "clave - nombre". Element 0 becomes the career key, and the text
                    ' up to the next hyphen becomes the title part.
                    splitQtes = cbOpciones.SelectedItem.ToString().Split("-"c)

                    RealizarImportacion(splitQtes(0).Trim(), "", "", "Carrera: " + splitQtes(1).Trim())
                Else
                    MessageBox.Show("Es necesario seleccionar una carrera", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If
        Else
            MessageBox.Show("Debe Seleccionar alguna opción", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Abre la otra ventana de importación y llena el usuario presentándolo en pantalla
    ''' </summary>
    ''' <param name="carrera">Carrera a importar (seleccionada por el usuario)</param>
    ''' <param name="ciclo">Ciclo escolar seleccionado por el usuario</param>
    ''' <param name="periodo">Periodo escolar seleccionado por el usuario</param>
    ''' <param name="titulo">Mensaje a mostrar al usuario en la pantalla 2</param>
    Private Sub RealizarImportacion(ByVal carrera As String, ByVal ciclo As String, ByVal periodo As String, ByVal titulo As String)
        ' Passes the typed key in every mode, not only in individual mode.
        Dim programa As New Importar_DUI_Service(conexion, modifico, clave_entidad, tbClaveUnica.Text, carrera, ciclo, periodo, objTipo, pruebaDUI, titulo, hiloEspera)

        ' The form is hidden and repainted, and pending messages are processed, so the hidden
        ' state is drawn before ShowDialog blocks. Once the dialog closes, it is disposed.
        Me.Visible = False
        Me.Update()
        programa.TopMost = True
        Application.DoEvents()
        programa.ShowDialog(Me)
        programa.Dispose()
    End Sub

    ''' <summary>
    ''' Reads tbClaveUnica.Text directly. It returns True only when EsNumero passes and ExisteAlumno
    ''' finds a row.
    ''' </summary>
    Private Function ValidaClaveUnica(ByVal clave_unica As String)
        Dim resultado As Boolean = False
        If EsNumero(tbClaveUnica.Text) Then
            resultado = ExisteAlumno(tbClaveUnica.Text)
            If resultado = True Then
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Valida que un CAMPO contenga un número entero
    ''' </summary>
    ''' <remarks>True clave numérica, false cn</remarks>
    Private Function EsNumero(ByVal clave As String) As Boolean
        ' An empty key shows a message and returns False. Char.IsNumber accepts any Unicode
        ' numeric character, not only ASCII 0 to 9.
        If Not clave = "" Then
            If clave.Length > 0 Then
                For i As Int16 = 0 To clave.Length - 1
                    If Not Char.IsNumber(clave(i)) Then
                        Return False
                    End If
                Next
                Return True
            End If
        Else
            MessageBox.Show("Es necesario escribir la clave única", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        Return False
    End Function


    ''' <summary>
    ''' Runs a parameterized SELECT on Alumnos. Column 1 is the name parts joined with spaces. Any
    ''' exception shows an error and yields False.
    ''' </summary>
    Private Function ExisteAlumno(ByVal claveUnica As String) As Boolean
        Dim conn As SqlConnection = New SqlConnection(conexion)
        Dim Query As String = "" & _
            "SELECT " & vbCrLf & _
            "                                    clave_unica" & vbCrLf & _
            "                                    , nombre + ' ' + apellido_paterno + ' ' + apellido_materno " & vbCrLf & _
            "                                  FROM Alumnos " & vbCrLf & _
            "                                  WHERE clave_unica = @clave_unica"
        Dim dataadap As SqlDataAdapter
        dataadap = New SqlDataAdapter(Query, conn)
        dataadap.SelectCommand.CommandType = CommandType.Text
        dataadap.SelectCommand.Parameters.AddWithValue("@clave_unica", claveUnica)
        Dim dt As DataTable
        Try
            conn.Open()
            dt = New DataTable
            dataadap.Fill(dt)

            dataadap.Dispose()
            conn.Close()

            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                ' Only the first row is read, so the name stored is the first match's.
                nombre = dt.Rows(0)(1)
                Return True
            End If
        Catch ex As Exception
            MessageBox.Show("Ocurrió un error. Al validar al alumno", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        If conn.State = ConnectionState.Open Then conn.Close()
        dataadap.Dispose()
        conn.Close()
        dt = Nothing

        Return False
    End Function

    Private Sub b_cancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles b_cancelar.Click
        Me.Close()
    End Sub

    Private Sub rb_todos_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rb_todos.CheckedChanged
        ' Unlike the other radio handlers, this one forces the sender back to unchecked when it
        ' fires before Shown or when it is being unchecked. Its compact 499x222 layout matches the
        ' one set on Load.
        If iniciar_controles = True AndAlso CType(sender, RadioButton).Checked = True Then
            rb_individual.Checked = False
            rb_individual.Refresh()
            rb_XSemestre.Checked = False
            rb_XSemestre.Refresh()

            objTipo = TIPO.TODOS
            SplitContainer2.Visible = False

            Me.Size = New System.Drawing.Point(499, 222)
            TableLayoutPanel1.Location = New System.Drawing.Point(408, 150)
            cbOpciones.Visible = False
            lbCiclo.Visible = False
            lbDescripcion.Visible = False
            Me.Refresh()
            labAviso.Visible = True
            labAviso.Text = "Esta opción puede llevar un considerable tiempo..."
        Else
            CType(sender, RadioButton).Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Shows the panel holding the key textbox, collapses the combo panel, clears any previous key
    ''' and moves focus there.
    ''' </summary>
    Private Sub rb_individual_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rb_individual.CheckedChanged
        If iniciar_controles = True Then

            If CType(sender, RadioButton).Checked = True Then

                rb_todos.Checked = False
                rb_todos.Refresh()
                rb_XSemestre.Checked = False
                rb_XSemestre.Refresh()

                objTipo = TIPO.INDIVIDUAL
                SplitContainer2.Panel1Collapsed = False
                SplitContainer2.Panel2Collapsed = True
                SplitContainer2.Visible = True

                SplitContainer2.Refresh()
                tbClaveUnica.Text = ""
                tbClaveUnica.Select()
                tbClaveUnica.Focus()

                Me.Size = New System.Drawing.Point(499, 286)
                TableLayoutPanel1.Location = New System.Drawing.Point(408, 208)
                labAviso.Visible = False
                labAviso.Text = ""
                Me.Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Switches to the combo panel and refills it with the cycle entries.
    ''' </summary>
    Private Sub rb_XSemestre_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rb_XSemestre.CheckedChanged
        If iniciar_controles = True Then
            If CType(sender, RadioButton).Checked = True Then
                rb_todos.Checked = False
                rb_todos.Refresh()
                rb_individual.Checked = False
                rb_individual.Refresh()

                objTipo = TIPO.POR_SEMESTRE
                SplitContainer2.Panel1Collapsed = True
                SplitContainer2.Panel2Collapsed = False

                CambiaContenido_cbOpciones()

                Me.Size = New System.Drawing.Point(499, 286)
                TableLayoutPanel1.Location = New System.Drawing.Point(408, 208)
                cbOpciones.Visible = True
                cbOpciones.Text = "[Selecciona]"
                lbCiclo.Visible = False
                lbDescripcion.Visible = False
                labAviso.Visible = False
                labAviso.Text = ""
                Me.Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same layout as semester mode, but the combo is refilled with careers.
    ''' </summary>
    Private Sub Rb_XCarrera_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rb_XCarrera.CheckedChanged
        If iniciar_controles = True Then
            If CType(sender, RadioButton).Checked = True Then
                rb_todos.Checked = False
                rb_todos.Refresh()
                rb_individual.Checked = False
                rb_individual.Refresh()

                objTipo = TIPO.POR_CARRERA
                SplitContainer2.Panel1Collapsed = True
                SplitContainer2.Panel2Collapsed = False

                CambiaContenido_cbOpciones()

                Me.Size = New System.Drawing.Point(499, 286)
                TableLayoutPanel1.Location = New System.Drawing.Point(408, 208)
                cbOpciones.Visible = True
                cbOpciones.Text = "[Selecciona]"
                lbCiclo.Visible = False
                lbDescripcion.Visible = False
                labAviso.Visible = False
                labAviso.Text = ""
                Me.Refresh()
            End If
        End If
    End Sub
#End Region

#Region "CbOpciones"
    ''' <summary>
    ''' Values passed to Importar_DUI_Service. SIN_ELEGIR marks that no mode was chosen, and
    ''' B_continuar_Click refuses to continue on it.
    ''' </summary>
    Public Enum TIPO
        SIN_ELEGIR = -1
        TODOS = 1
        INDIVIDUAL = 2
        POR_SEMESTRE = 3
        POR_CARRERA = 4
    End Enum

    ''' <summary>
    ''' Clears and refills cbOpciones for whichever radio is checked. Insert(0) reverses table
    ''' order, so the table's last row ends up at index 0.
    ''' </summary>
    Private Sub CambiaContenido_cbOpciones()
        Dim sz As Size
        cbOpciones.Items.Clear()
        cbOpciones.Text = "[seleccionar]"

        If rb_XSemestre.Checked Then

            For Each dr As DataRow In semestres.Rows
                cbOpciones.Items.Insert(0, dr.Item("Semestre").ToString)
            Next
            ' The short width fits the cycle/period entries; the wider 470 fits career names.
            sz = New Size(158, 21)
        ElseIf rb_XCarrera.Checked Then

            sz = New Size(470, 21)

            ' carreras is Nothing when the list could not be read or is empty: nothing is listed.
            If Not carreras Is Nothing Then
                For Each dr As DataRow In carreras.Rows
                    cbOpciones.Items.Insert(0, dr.Item("clave_carrera").ToString() + " - " + dr.Item("Nombrecarrera").ToString)
                Next
            End If
        End If

        cbOpciones.Size = sz
        ' Centers the box horizontally in SplitContainer2. For example, a 480-pixel panel and the
        ' 158-pixel box give X = 240 - 79 = 161.
        cbOpciones.Location = New System.Drawing.Point(SplitContainer2.Width / 2 - cbOpciones.Width / 2, cbOpciones.Location.Y)
        cbOpciones.Select()
        cbOpciones.Focus()

        SplitContainer2.Visible = True
        SplitContainer2.Refresh()

    End Sub

    ''' <summary>
    ''' Returns the first result table of Listado_Carreras when it has rows, otherwise Nothing. Its
    ''' clave_carrera and Nombrecarrera columns feed the career combo.
    ''' </summary>
    Private Function ObtenerListadoCarreras()
        Dim res As DataSet = New DataSet
        Dim conn As SqlConnection = New SqlConnection(conexion)
        Dim dataadap As SqlDataAdapter
        dataadap = New SqlDataAdapter("Listado_Carreras", conn)
        dataadap.SelectCommand.CommandType = CommandType.StoredProcedure
        Try
            conn.Open()

            dataadap.Fill(res)
            If Not res Is Nothing Then
                dataadap.Dispose()
                conn.Close()
                If Not res.Tables(0) Is Nothing AndAlso res.Tables(0).Rows.Count > 0 Then
                    Return res.Tables(0)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Ocurrió un error al buscar las carreras", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        dataadap.Dispose()
        If conn.State = ConnectionState.Open Then conn.Close()
        Return Nothing
    End Function


    ''' <summary>
    ''' Fills both ByRef cycles from the facade. On any exception it returns False and leaves the
    ''' caller's objects as they were.
    ''' </summary>
    Private Function ObtenerCicloEscolarActual(ByRef cicloEscolarActual As CicloEscolar, ByRef cicloEscolarAnterior As CicloEscolar) As Boolean
        Dim resultado As Boolean
        Try
            Dim resul As CiclosEscolaresResult = _ciclosEscolaresFacade.GetCicloEscolarActualYAnterior(6, Date.Today, True)
            cicloEscolarActual = resul.CicloEscolarActual()
            cicloEscolarAnterior = resul.CicloEscolarAnterior
            resultado = True
        Catch ex As Exception
            resultado = False
        End Try

        Return resultado
    End Function


    ''' <summary>
    ''' Builds a one-column table of four "ciclo  periodo" entries; the two spaces are what the
    ''' Substring offsets in B_continuar_Click rely on. If the cycle lookup fails, it shows an
    ''' error, closes the form and returns Nothing.
    ''' </summary>
    Private Function ObtenerListadoSemestres()
        Dim cActual As New CicloEscolar
        Dim cAnterior As New CicloEscolar

        Dim verano As String = ""
        Dim invierno As String = ""

        Dim rs As DataTable = New DataTable()
        rs.Columns.Add("Semestre", GetType(System.String))

        If ObtenerCicloEscolarActual(cActual, cAnterior) Then
            BuscaVeranosInviernos(verano, invierno, cActual, cAnterior)


            ' Rows are added oldest-first, so after the reversal in the combo the current cycle is
            ' at index 0. In S1 the combo reads: current, previous VE, previous period, previous
            ' IV.
            If cActual.Periodo = "S1" Then
                rs.Rows.Add(New Object() {invierno})
                rs.Rows.Add(New Object() {cAnterior.Ciclo + "  " + cAnterior.Periodo})
                rs.Rows.Add(New Object() {verano})
                rs.Rows.Add(New Object() {cActual.Ciclo + "  " + cActual.Periodo})
            Else
                ' Outside S1, the combo reads: current, current IV, previous period, and VE of the
                ' cycle before the previous one.
                rs.Rows.Add(New Object() {verano})
                rs.Rows.Add(New Object() {cAnterior.Ciclo + "  " + cAnterior.Periodo})
                rs.Rows.Add(New Object() {invierno})
                rs.Rows.Add(New Object() {cActual.Ciclo + "  " + cActual.Periodo})
            End If

            Return rs
        Else
            MessageBox.Show("Ocurrió un error al buscar el ciclo escolar", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Calcula el verano e invierno del ciclo escolar que se encuentra en curso
    ''' </summary>
    ''' <param name="verano">Regreso el ciclo al que pertecene el verano</param>
    ''' <param name="invierno">Regreso el ciclo al que invierno pertenece</param>
    Sub BuscaVeranosInviernos(ByRef verano As String, ByRef invierno As String, ByVal cicloEscolarActual As CicloEscolar, ByVal cicloEscolarAnterior As CicloEscolar)
        'Inicializa variables
        Dim vi_Primero As String = ""

        'Compara con el periodo y el ciclo actual
        If cicloEscolarActual.Periodo = "S1" Then
            ' When the current period is S1, both the summer and the winter entries belong to the
            ' previous cycle.
            verano = cicloEscolarAnterior.Ciclo & "  VE"
            invierno = cicloEscolarAnterior.Ciclo & "  IV"
        Else
            ' Builds the cycle before the previous one from its first year. For a previous cycle
            ' "2020-2021", Substring(0, 4) = "2020", and 2020 - 1 gives "2019-2020", so verano is
            ' "2019-2020  VE".
            vi_Primero = ((CInt(cicloEscolarAnterior.Ciclo.Substring(0, 4)) - 1).ToString & "-" & cicloEscolarAnterior.Ciclo.Substring(0, 4))
            verano = vi_Primero & "  VE"
            invierno = cicloEscolarActual.Ciclo & "  IV"
        End If
    End Sub

    Private Sub FSeleccionaInscripcion_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    End Sub

    ''' <summary>
    ''' Loads both lists before Shown enables the radio handlers, so every mode finds its data
    ''' ready. It also sets the compact layout used until a mode needing the lower panel is chosen.
    ''' </summary>
    Private Sub FSeleccionaInscripcion_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        objTipo = TIPO.SIN_ELEGIR
        SplitContainer2.Panel1Collapsed = False
        SplitContainer2.Panel2Collapsed = True
        tbClaveUnica.Text = ""
        SplitContainer2.Visible = False
        SplitContainer2.Refresh()
        semestres = ObtenerListadoSemestres()
        carreras = ObtenerListadoCarreras()

        Me.Size = New System.Drawing.Point(499, 222)
        b_continuar.Location = New System.Drawing.Point(387, 145)
        b_cancelar.Location = New System.Drawing.Point(290, 145)
        cbOpciones.Visible = False
        lbCiclo.Visible = False
        lbDescripcion.Visible = False
        Me.Refresh()

    End Sub
#End Region

#Region "Eventos de cambio de color de los botones"
    ''' <summary>
    ''' Hover colors: the button inverts its blue/white (or red/white for cancel) colors while the
    ''' mouse is over it and restores them on leave.
    ''' </summary>
    Private Sub b_continuar_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles b_continuar.MouseLeave
        CType(sender, Button).ForeColor = Color.Blue
        CType(sender, Button).BackColor = Color.White
    End Sub

    Private Sub b_continuar_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles b_continuar.MouseMove
        CType(sender, Button).ForeColor = Color.White
        CType(sender, Button).BackColor = Color.Blue
    End Sub

    Private Sub b_cancelar_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles b_cancelar.MouseLeave
        CType(sender, Button).ForeColor = Color.Red
        CType(sender, Button).BackColor = Color.White
    End Sub

    Private Sub b_cancelar_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles b_cancelar.MouseMove
        CType(sender, Button).ForeColor = Color.White
        CType(sender, Button).BackColor = Color.Red
    End Sub


    Private Sub b_regresar_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        CType(sender, Button).ForeColor = Color.Green
        CType(sender, Button).BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Acts only in semester mode. Index 0 (the current cycle after reversal) also shows lbCiclo,
    ''' index 1 shows the previous-cycle text, and any other index clears the description.
    ''' </summary>
    Private Sub cbOpciones_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbOpciones.SelectedIndexChanged
        If CType(sender, ComboBox).SelectedIndex <> -1 AndAlso rb_XSemestre.Checked Then
            If CType(sender, ComboBox).SelectedIndex = 1 Then
                lbCiclo.Visible = False
                lbDescripcion.Text = detalleMesesAnterior
            ElseIf CType(sender, ComboBox).SelectedIndex = 0 Then
                lbCiclo.Visible = True
                lbDescripcion.Text = detalleMesesActual
            Else
                lbCiclo.Visible = False
                lbDescripcion.Text = ""
            End If
        End If
    End Sub

    Private Sub b_regresar_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        CType(sender, Button).ForeColor = Color.White
        CType(sender, Button).BackColor = Color.Green
    End Sub
#End Region

#Region "RadioButtons"
    ''' <summary>
    ''' Radio changes start being handled only from here, after Load and the first layout have run.
    ''' </summary>
    Private Sub FSeleccionaIndividual_Todos_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        iniciar_controles = True
    End Sub

#End Region

End Class
