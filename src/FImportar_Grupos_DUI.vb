' Imports a group timetable from a user-chosen .dbf file into SQL Server and rebuilds the English
' groups for one school cycle and period, moving four status labels and progress bars through the
' steps. Inicia_Importacion drives the run: it copies the file into a staging table, runs database
' checks through MComun, turns each staged row into Grupos objects, then deletes and re-inserts
' the English groups. All work runs on the UI thread, so Application.DoEvents calls let the Cancel
' button set cancelo while the run is going. The code checks cancelo between steps and deletes the
' English groups again if it is set during the inserts.
Imports System.Data.OleDb
Imports System.IO

Public Class FImportar_Grupos_DUI

    Public Enum INSERCION
        BIEN = 1
        MAL = 2
        EXTRAMAL = 3
    End Enum

    ''' <summary>
    ''' b_cancelar_Click sets it, and Inicia_Importacion reads it between steps. The Cancel click
    ''' can only be handled while an Application.DoEvents call is running.
    ''' </summary>
    Public cancelo As Boolean = False     'para saber si el usuario canceló el proceso de importación
    Private usuario As String
    ''' <summary>
    ''' Filled by psCopiar_Archivo, which receives this field ByRef. Importar_DBF_SQL later reads it
    ''' as the data source and to get the table name.
    ''' </summary>
    Private strArchivo_Origen As String = ""
    ''' <summary>
    ''' Both are reset to empty on each start click. They are then passed to
    ''' Regresa_Ciclo_Periodo_TE, and the values after that call are shown in the delete prompt and
    ''' passed to every delete and insert of English groups.
    ''' </summary>
    Private clave_ciclo_escolar As String = ""
    Private periodo As String = ""

    ''' <summary>
    ''' List of Grupos objects. There is one entry per distinct subject, group, RPE, room and time
    ''' span, and its Dia collects the day numbers.
    ''' </summary>
    Private lgrupos As ArrayList

    '----------------------------------------
    Private Const RUTA1 As String = "C:\Program Files\Escuela Ejemplo\SIAE\"
    Private Const RUTA2 As String = "C:\Archivos de Programa\Escuela Ejemplo\SIAE\"
    ''' <summary>
    ''' Created anew by every Importar_DBF_SQL call, and closed there on success and on error.
    ''' </summary>
    Private oledbconexion As OleDbConnection
    '----------------------------------------

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only one file can be picked, and the picker shows only .dbf files.
        OpenFileDialog1.Multiselect = False
        OpenFileDialog1.Filter = "(*.dbf)|*.dbf"

    End Sub


    ''' <summary>
    ''' Every database call in this form goes through MComun, so the connection string is stored
    ''' there before any step runs.
    ''' </summary>
    Public Sub New(ByVal conexion As String)
        InitializeComponent()
        MComun.sqlconexion = conexion
        usuario = "YO"
    End Sub

    ''' <summary>
    ''' Stores modifico as usuario. The connection string goes to MComun, the same as in the other
    ''' constructor.
    ''' </summary>
    Public Sub New(ByVal conexion As String, ByVal modifico As String, ByVal clave_entidad As String)
        InitializeComponent()
        MComun.sqlconexion = conexion
        usuario = modifico
    End Sub


    ''' <summary>
    ''' Runs steps 2 to 4 after a file has been chosen. It returns True only from the end of the
    ''' successful insert path; every abort, refusal or error returns False. Nothing in the English
    ''' group tables changes until the user has confirmed the cycle and period and the row-by-row
    ''' validation has passed.
    ''' </summary>
    Public Function Inicia_Importacion() As Boolean
        ' Lets pending clicks, including Cancel, be handled before the long copy starts.
        Application.DoEvents()
        'copiamos a RAM la tabla y la copiamos a SQL
        If Iniciar_Copia_DBF_SQL() AndAlso MComun.Ejecuta_Importacion_Grupos_BD() Then
            '------------------
            Application.DoEvents()

            ' A short-circuit failure in the copy or in Ejecuta_Importacion_Grupos_BD goes to the
            ' error branch at the end. Otherwise progress bar 2 is filled and step 3 starts.
            ProgressBar2.Style = ProgressBarStyle.Blocks
            ProgressBar2.Increment(100)
            ProgressBar2.Refresh()
            Application.DoEvents()

            ProgressBar3.Enabled = True
            ProgressBar3.Style = ProgressBarStyle.Marquee
            ProgressBar3.Refresh()
            Call Mostrar_Ocultar_Texto_Estado(3)
            Application.DoEvents()

            'validamos que no hayan cancelado el proceso
            If cancelo Then
                Return False
            End If

            'se actualizará en la tabla de grupos_ingles el campo rpe_valido = 0 
            'si en la tabla de RPES_Faltantes nos indica que el RPE no es válido
            Call MComun.Actualiza_RPES_que_NO_Validos_TE()
            Application.DoEvents()

            Dim tmp_ciclos As String = ""
            'Regresa los ciclos que no se han registrado en la tabla de Ciclos_escolares
            tmp_ciclos = MComun.Verificar_Ciclos_Existentes_BD()
            ' A non-empty list of unregistered cycles blocks the run. Setting cancelo makes the
            ' caller's later b_cancelar_Click call skip its confirmation question.
            If Not tmp_ciclos = "" Then   'si hay ciclos a registrar 
                MessageBox.Show("No es posible continuar con el proceso." & vbCrLf & _
                "Es necesario registrar los siguientes ciclos escolares: " & vbCrLf & vbCrLf & _
                tmp_ciclos & vbCrLf & vbCrLf & _
                "en la tabla de Ciclos Escolares", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                cancelo = True

                Return False
            End If


            'obtenemos los RPES que no se encuentran en el catálogo
            Dim DT_RPE_Faltantes As DataTable = MComun.Consulta_RPES_que_NO_Existen_TE()
            Dim form_RPES_Faltantes As RPES = Nothing
            Application.DoEvents()
            If cancelo Then
                Return False
            End If

            If Not DT_RPE_Faltantes Is Nothing Then
                If DT_RPE_Faltantes.Rows.Count > 0 Then

                    form_RPES_Faltantes = New RPES()
                    ' Opens the list just right of this form, with its top edge level with this
                    ' form's top.
                    form_RPES_Faltantes.Location = New Point(Me.Location.X + Me.Width + 1, Me.Location.Y)
                    form_RPES_Faltantes.AllowTransparency = True

                    ' Making the list an owned form lets Cerrar_Dialogo find and close it when
                    ' state 7 resets the screen.
                    Me.AddOwnedForm(form_RPES_Faltantes)    'hacemos al form owned del actual
                    form_RPES_Faltantes.Carga_RPES(DT_RPE_Faltantes, "cve_maes")
                    Application.DoEvents()
                    form_RPES_Faltantes.Show()
                    Application.DoEvents()

                    'quitamos el Top Most del form actual
                    Me.TopMost = False

                    ' Answering No stops the run before any English group is deleted. The staging
                    ' table has already been refilled at this point.
                    If MessageBox.Show("Se encontraron RPES de Profesores, " & vbCrLf & _
                     "que NO están registrados en la Base de Datos." & vbCrLf & _
                     vbCrLf & "Estos serán sustituidos por un Profesor 'Temporal Desconocido'." & vbCrLf & vbCrLf & _
                     "¿ Desea comenzar con la Importación de Datos?", "PREGUNTA", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.No Then
                        Application.DoEvents()
                        ProgressBar3.Style = ProgressBarStyle.Blocks
                        ProgressBar3.Increment(0)
                        ProgressBar3.Refresh()
                        Application.DoEvents()
                        Call Mostrar_Ocultar_Texto_Estado(6)

                        Return False

                    End If

                    Application.DoEvents()
                    ' Runs only after the user agreed that unknown RPEs be replaced. If the update
                    ' fails, the run ends before step 4.
                    If Not MComun.Actualiza_RPES_que_NO_Encontrados_TE() Then
                        Application.DoEvents()
                        ProgressBar3.Style = ProgressBarStyle.Blocks
                        ProgressBar3.Increment(0)
                        ProgressBar3.Refresh()
                        Application.DoEvents()
                        Call Mostrar_Ocultar_Texto_Estado(6)

                        Return False
                    End If

                    '------------------------------------------------------
                    Application.DoEvents()
                    If cancelo Then
                        Return False
                    End If

                End If
            End If
            '-------------------------------------------------------------------
            'validamos los salones y horarios
            '-------------------------------------------------------------------
            Application.DoEvents()
            ' TopMost was switched off while the RPE list and questions were shown, and it is set
            ' back here before step 4.
            Me.TopMost = True
            ProgressBar3.Style = ProgressBarStyle.Blocks
            ProgressBar3.Increment(100)
            ProgressBar3.Refresh()
            Application.DoEvents()

            ProgressBar4.Enabled = True
            ProgressBar4.Style = ProgressBarStyle.Marquee
            ProgressBar4.Refresh()
            Call Mostrar_Ocultar_Texto_Estado(4)
            Application.DoEvents()

            '---------------------------------------------------------------
            'obtenemos el ciclo y periodo escolar
            If MComun.Regresa_Ciclo_Periodo_TE(clave_ciclo_escolar, periodo) Then
                Me.TopMost = False
                '------------------------------------------------------------------
                Dim clave_carrera_materia As String = ""
                If MessageBox.Show("A continuación serán eliminados los GRUPOS de INGLÉS " & vbCrLf & vbCrLf & "del ciclo: " & _
                clave_ciclo_escolar & " periodo: " & periodo & vbCrLf & vbCrLf & "¿ Desea Continuar ?", "PREGUNTA", _
                MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    '-----------------------------------------------------------------
                    Dim DT_GRUPOS_DUI As DataTable
                    If cancelo Then
                        Return False
                    End If
                    DT_GRUPOS_DUI = MComun.Consulta_GRUPOS_DUI_BD(clave_carrera_materia)    'obtenemos los Grupos del proceso de DUI
                    Dim grupos_validar As Grupos = Nothing, estuvo_en_tabla_horario_2 As Boolean = False
                    ' Built afresh on each run, so an earlier run's groups are not inserted again.
                    lgrupos = Nothing
                    If cancelo Then
                        Return False
                    End If

                    If Not DT_GRUPOS_DUI Is Nothing Then
                        If DT_GRUPOS_DUI.Rows.Count > 0 Then
                            Dim contador As Integer = 0
                            ' Each staged row may hold several room and time tokens.
                            ' Valida_Salon_vs_Horario merges them into lgrupos, so lgrupos grows
                            ' across rows.
                            While contador <= DT_GRUPOS_DUI.Rows.Count - 1
                                If cancelo Then
                                    Return False
                                End If
                                estuvo_en_tabla_horario_2 = False
                                lgrupos = Valida_Salon_vs_Horario(DT_GRUPOS_DUI.Rows(contador), lgrupos, estuvo_en_tabla_horario_2)
                                If cancelo Then
                                    Return False
                                End If
                                ' Set by the catch block in Valida_Salon_vs_Horario. One bad row
                                ' aborts the whole run, and this happens before the delete.
                                If estuvo_en_tabla_horario_2 Then
                                    Application.DoEvents()

                                    ProgressBar4.Style = ProgressBarStyle.Blocks
                                    ProgressBar4.Increment(0)
                                    ProgressBar4.Refresh()
                                    Call Mostrar_Ocultar_Texto_Estado(6)
                                    Application.DoEvents()

                                    Return False
                                End If
                                contador = contador + 1
                            End While

                        End If
                    Else
                        ' The query has shown its error; the run ends as failed, with nothing deleted.
                        ProgressBar4.Style = ProgressBarStyle.Blocks
                        Call Mostrar_Ocultar_Texto_Estado(6)
                        Return False
                    End If
                    '-----------------Validar Grupos que se impartan Sábado-----------------------
                    If Not lgrupos Is Nothing Then
                        If lgrupos.Count > 0 Then

                            Application.DoEvents()
                            If cancelo Then
                                Return False
                            End If
                            ' Applied to the full list before any insert, so every inserted group
                            ' already has its final day value.
                            lgrupos = Validacion_Sabados_lGrupos(lgrupos)
                            Application.DoEvents()
                            If cancelo Then
                                Return False
                            End If
                            '---Eliminamos los datos de la tabla de ingles (antes de la importación)
                            Call MComun.Eliminar_Ingles_ProfesoresMateriasHorario_BD(clave_ciclo_escolar, periodo)
                            Application.DoEvents()
                            If cancelo Then
                                Return False
                            End If

                            Dim tmp_estructura_profesor As String = ""
                            Dim tmp_dia_juntos As Int16 = 0
                            Dim tmp_dia_val_salon As Int16 = 0
                            Dim tmp_dia As Int16 = 0
                            Dim tmp_contador As Int16 = 0
                            Dim tmp_materia As String = ""
                            Dim no_procesa As Int16 = 0
                            Dim lgrupos_validar As New ArrayList

                            Application.DoEvents()
                            ' Total shown next to the running count in lab_van.
                            lab_son.Text = lgrupos.Count
                            lab_son.Refresh()

                            Dim firma_profesor As Boolean = False
                            ' Asked once, and the answer applies to every group inserted.
                            If MessageBox.Show("¿ Los Profesores Firman ? ", "PREGUNTA", MessageBoxButtons.YesNo, _
                               MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                firma_profesor = True
                            End If

                            For contador2 As Long = 0 To lgrupos.Count - 1
                                ' One-based progress; for example, the third of ten groups shows 3
                                ' against 10.
                                lab_van.Text = contador2 + 1
                                lab_van.Refresh()

                                Application.DoEvents()
                                If cancelo = True Then
                                    ' As after a failed insert, the groups already inserted are
                                    ' deleted again, so no partial set remains.
                                    Call MComun.Eliminar_Ingles_ProfesoresMateriasHorario_BD(clave_ciclo_escolar, periodo)
                                    Return False
                                End If
                                ' Any result other than BIEN counts as a failure. The groups
                                ' already inserted for this cycle and period are then deleted, and
                                ' the run ends.
                                If Not MComun.Insertar_GruposMateriasHorario_BD(CType(lgrupos.Item(contador2), Grupos), clave_ciclo_escolar, periodo, estuvo_en_tabla_horario_2, clave_carrera_materia, firma_profesor) = Enumeradores.INSERCION.BIEN Then
                                    MessageBox.Show(estuvo_en_tabla_horario_2, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)

                                    Call MComun.Eliminar_Ingles_ProfesoresMateriasHorario_BD(clave_ciclo_escolar, periodo)
                                    Application.DoEvents()
                                    ProgressBar4.Style = ProgressBarStyle.Blocks
                                    ProgressBar4.Increment(0)
                                    ProgressBar4.Refresh()
                                    Call Mostrar_Ocultar_Texto_Estado(6)
                                    Application.DoEvents()
                                    Return False
                                End If
                                Application.DoEvents()
                                If cancelo Then
                                    Call MComun.Eliminar_Ingles_ProfesoresMateriasHorario_BD(clave_ciclo_escolar, periodo)
                                    Return False
                                End If
                            Next

                        End If
                    End If


                    '-------------------------------------------------------------------
                    '--------------------PARA EL INGLES!!-------------------------------
                    '-------------------------------------------------------------------

                    Application.DoEvents()
                    ' Reached after the last insert, or when no groups were built. Step 4 is
                    ' marked done and the start button is enabled again.
                    ProgressBar4.Style = ProgressBarStyle.Blocks
                    ProgressBar4.Increment(100)
                    ProgressBar4.Refresh()
                    Call Mostrar_Ocultar_Texto_Estado(5)
                    Application.DoEvents()


                    '----------------------------------------------------------------------
                    'dejamos activo nuevamente el botón para iniciar
                    b_iniciar_proceso.Enabled = True
                    b_iniciar_proceso.Refresh()
                    b_cancelar.Visible = False
                    b_cancelar.Refresh()

                    Return True
                Else
                    ' The user refused the delete. The screen is reset and the code falls through
                    ' to the cancelo reset and a False return.
                    Application.DoEvents()
                    Me.TopMost = True
                    ProgressBar4.Style = ProgressBarStyle.Blocks
                    ProgressBar4.Increment(0)
                    ProgressBar4.Refresh()
                    Call Mostrar_Ocultar_Texto_Estado(6)
                    Application.DoEvents()
                End If
            Else
                '----------------------------------------------------------------------
                Application.DoEvents()
                ' Regresa_Ciclo_Periodo_TE returned False.
                MessageBox.Show("Ocurrió un error al buscar el ciclo y periodo", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Application.DoEvents()
                ProgressBar4.Style = ProgressBarStyle.Blocks
                ProgressBar4.Increment(0)
                ProgressBar4.Refresh()
                Call Mostrar_Ocultar_Texto_Estado(6)
                Application.DoEvents()
            End If
        Else
            Application.DoEvents()
            ' The DBF copy or Ejecuta_Importacion_Grupos_BD failed. Step 2 is reset.
            MessageBox.Show("Ocurrió un error al realizar la importacion de los datos", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.DoEvents()
            ProgressBar2.Style = ProgressBarStyle.Blocks
            ProgressBar2.Increment(0)
            ProgressBar2.Refresh()
            Call Mostrar_Ocultar_Texto_Estado(6)
            Application.DoEvents()
        End If

        ' Only the branches that fall through reach this reset. Early returns leave cancelo as it
        ' was for the caller.
        cancelo = False   'regresamos la variable al estado de que NO CANCELÓ

        Return False
    End Function


    ''' <summary>
    ''' Looks for clave_unica in the first table. On a match, it scans the second table for the
    ''' first row with the same clave_unica and activo true, and returns that row's career and plan
    ''' ByRef. When no such row exists, carrera and plan keep the values they came in with.
    ''' </summary>
    Private Sub Validar_Alumno_2_Registros_AlumnosCarreras(ByVal DT_Alumnos_2_Registros As DataTable, ByVal clave_unica As String, _
          ByRef carrera As String, ByRef plan As Int16, ByVal DT_Alumnos_Carreras As DataTable)

        If Not DT_Alumnos_2_Registros Is Nothing Then
            If DT_Alumnos_2_Registros.Rows.Count > 0 Then
                Dim contador As Int16 = 0
                While contador <= DT_Alumnos_2_Registros.Rows.Count - 1

                    Application.DoEvents()
                    If DT_Alumnos_2_Registros.Rows(contador).Item("clave_unica") = clave_unica Then

                        Dim contador2 As Long = 0
                        While contador2 <= DT_Alumnos_Carreras.Rows.Count - 1

                            Application.DoEvents()
                            ' The IIf turns activo into 1 or 0. Only rows with activo True match.
                            If (DT_Alumnos_Carreras.Rows(contador2).Item("clave_unica") = clave_unica) AndAlso _
                            (IIf(DT_Alumnos_Carreras.Rows(contador2).Item("activo") = True, 1, 0) = 1) Then
                                carrera = DT_Alumnos_Carreras.Rows(contador2).Item("clave_carrera")
                                plan = DT_Alumnos_Carreras.Rows(contador2).Item("clave_plan_estudios")
                                Application.DoEvents()
                                Exit Sub
                            End If
                            contador2 = contador2 + 1
                        End While
                    End If
                    contador = CShort(contador + 1)
                End While
            End If
        End If
    End Sub


    ''' <summary>
    ''' Keeps a list of students already seen. It returns True if clave_unica is already in the
    ''' list; otherwise it adds it and returns False. For example, a second call with the same key
    ''' returns True, and the list does not grow.
    ''' </summary>
    Private Function Alumno_Verificado(ByRef lalumnos As ArrayList, ByVal clave_unica As String) As Boolean
        If lalumnos.Count = 0 Then
            lalumnos.Add(clave_unica)
            Return False
        End If

        For contador As Integer = 0 To lalumnos.Count - 1
            'si  lo encuentra, pasa al siguiente
            If lalumnos.Item(contador) = clave_unica Then
                Return True
            End If
        Next
        lalumnos.Add(clave_unica)
        Return False   'NO lo ha verificado
    End Function


    ''' <summary>
    ''' State 1 to 4 marks the earlier step label as done in green and the current one as processing
    ''' in blue. State 5 marks step 4 as done. State 6 hides all four labels and resets them. State
    ''' 7 clears the progress bars and counters.
    ''' </summary>
    Private Sub Mostrar_Ocultar_Texto_Estado(ByVal numero As Int16)
        If numero = 1 Then
            lab_p1.Visible = True
            lab_p1.ForeColor = Color.Blue
            lab_p1.Text = "procesando..."
            lab_p1.Refresh()
        ElseIf numero = 2 Then
            lab_p1.Visible = True
            lab_p1.ForeColor = Color.Green
            lab_p1.Text = "Hecho"
            lab_p1.Refresh()
            lab_p2.Visible = True
            lab_p2.ForeColor = Color.Blue
            lab_p2.Text = "procesando..."
            lab_p2.Refresh()
        ElseIf numero = 3 Then
            lab_p2.Visible = True
            lab_p2.ForeColor = Color.Green
            lab_p2.Text = "Hecho"
            lab_p2.Refresh()
            lab_p3.Visible = True
            lab_p3.ForeColor = Color.Blue
            lab_p3.Text = "procesando..."
            lab_p3.Refresh()
        ElseIf numero = 4 Then
            lab_p3.Visible = True
            lab_p3.ForeColor = Color.Green
            lab_p3.Text = "Hecho"
            lab_p3.Refresh()
            lab_p4.Visible = True
            lab_p4.ForeColor = Color.Blue
            lab_p4.Text = "procesando..."
            lab_p4.Refresh()
        ElseIf numero = 5 Then
            lab_p4.Visible = True
            lab_p4.ForeColor = Color.Green
            lab_p4.Text = "Hecho"
            lab_p4.Refresh()
        ElseIf numero = 6 Then
            ' Resets every label to its starting text and color as well as hiding it, so the next
            ' run begins from a clean screen.
            lab_p1.Visible = False
            lab_p1.ForeColor = Color.Blue
            lab_p1.Text = "procesando..."
            lab_p1.Refresh()
            lab_p2.Visible = False
            lab_p2.ForeColor = Color.Blue
            lab_p2.Text = "procesando..."
            lab_p2.Refresh()
            lab_p3.Visible = False
            lab_p3.ForeColor = Color.Blue
            lab_p3.Text = "procesando..."
            lab_p3.Refresh()
            lab_p4.Visible = False
            lab_p4.ForeColor = Color.Blue
            lab_p4.Text = "procesando..."
            lab_p4.Refresh()
        ElseIf numero = 7 Then
            ' Resets all four bars and both counters, closes the RPE list form and enables the
            ' start button again.
            Application.DoEvents()
            ' en caso de cancelar el proceso

            ProgressBar1.Style = ProgressBarStyle.Blocks
            ProgressBar1.Value = 0
            ProgressBar1.Increment(0)
            ProgressBar1.Refresh()
            ProgressBar2.Style = ProgressBarStyle.Blocks
            ProgressBar2.Value = 0
            ProgressBar2.Increment(0)
            ProgressBar2.Refresh()
            ProgressBar3.Style = ProgressBarStyle.Blocks
            ProgressBar3.Value = 0
            ProgressBar3.Increment(0)
            ProgressBar3.Refresh()
            ProgressBar4.Style = ProgressBarStyle.Blocks
            ProgressBar4.Value = 0
            ProgressBar4.Increment(0)
            ProgressBar4.Refresh()

            lab_van.Text = "0"
            lab_van.Refresh()
            lab_son.Text = "0"
            lab_son.Refresh()

            ' Closes the form owned by this one and named RPES, if present; see Cerrar_Dialogo.
            Call Cerrar_Dialogo("RPES", "___")

            'dejamos activo nuevamente el botón para iniciar
            b_iniciar_proceso.Enabled = True
            b_iniciar_proceso.Refresh()
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Step 1 only lets the user pick the file and stores its path in the ByRef argument. The file
    ''' is read later by Importar_DBF_SQL.
    ''' </summary>
    Private Function psCopiar_Archivo(ByRef strArchivo_Origen As String) As Boolean
        ProgressBar1.Enabled = True
        ProgressBar1.Style = ProgressBarStyle.Marquee
        ProgressBar1.Refresh()
        Call Mostrar_Ocultar_Texto_Estado(1)
        Application.DoEvents()
        ' Cleared first, so a cancelled dialog or an exception leaves an empty path.
        strArchivo_Origen = ""

        Try
            OpenFileDialog1.Title = "BUSCAR ubicación del archivo '.dbf' para la IMPORTACIÓN."
            OpenFileDialog1.FileName = ""
            'mostramos el dialog
            OpenFileDialog1.ShowDialog()
            Application.DoEvents()
            'verificamos si se seleccionó un archivo
            If OpenFileDialog1.FileName <> "" Then
                strArchivo_Origen = OpenFileDialog1.FileName
                Application.DoEvents()
                Application.DoEvents()
                ProgressBar1.Style = ProgressBarStyle.Blocks
                ProgressBar1.Increment(100)
                ProgressBar1.Refresh()
                Application.DoEvents()
                Return True
            Else
                MessageBox.Show("NO Seleccionó el Archivo, es necesario que lo Seleccione", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Application.DoEvents()
        ProgressBar1.Style = ProgressBarStyle.Blocks
        ProgressBar1.Increment(0)
        ProgressBar1.Refresh()
        Call Mostrar_Ocultar_Texto_Estado(6)
        Application.DoEvents()
        Return False
    End Function

    ''' <summary>
    ''' Starts a full run. Cycle and period are cleared so values from an earlier run cannot be
    ''' reused.
    ''' </summary>
    Private Sub b_iniciar_proceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles b_iniciar_proceso.Click
        Application.DoEvents()
        clave_ciclo_escolar = ""
        periodo = ""

        If psCopiar_Archivo(strArchivo_Origen) Then
            b_cancelar.Visible = True
            b_cancelar.Refresh()
            Application.DoEvents()
            b_iniciar_proceso.Enabled = False
            b_iniciar_proceso.Refresh()

            ProgressBar2.Enabled = True
            ProgressBar2.Style = ProgressBarStyle.Marquee
            ProgressBar2.Refresh()
            Call Mostrar_Ocultar_Texto_Estado(2)
            Application.DoEvents()

            ' After a failed run, the screen is reset and b_cancelar_Click is called. It asks its
            ' question only if cancelo is still False, and cancelo is then cleared for the next
            ' run.
            If Not Inicia_Importacion() Then
                Call Mostrar_Ocultar_Texto_Estado(7)
                Call b_cancelar_Click(sender, Nothing)
                cancelo = False
            End If
        Else
            ' No file was picked. Both reset states run, and the import is not started.
            Call Mostrar_Ocultar_Texto_Estado(6)
            Call Mostrar_Ocultar_Texto_Estado(7)
            cancelo = False
        End If
    End Sub

    ''' <summary>
    ''' Splits the space-separated room and time tokens of one row and pairs them by position. The
    ''' first pair gets day 1, the next day 2, and so on. Any exception shows a message and sets
    ''' errore; lgrupos is still returned.
    ''' </summary>
    Private Function Valida_Salon_vs_Horario(ByVal row As DataRow, ByVal lgrupos As ArrayList, _
    ByRef errore As Boolean) As ArrayList
        Try
            Dim salon As String = CType(row.Item("cve_salon"), String)
            Dim horario As String = CType(row.Item("horario"), String)
            Dim tmp_id As Long = CLng(row.Item("id"))
            Dim bandera As Boolean = True, tmp_salon As String = "", tmp_horario As String = ""
            Dim tamaño_salon As Int16 = 0, tamaño_horario As Int16 = 0, tmp_dia As Int16 = 1 'Lunes

            '-----------------------------------------------------------------------------
            Dim cadena_que_validara As String = ""

            salon = salon.Trim()
            horario = horario.Trim()
            ' Example: salon "A1 A1" and horario "07:0009:00 07:0009:00". The first pass takes
            ' "A1" and "07:0009:00" as day 1, leaving "A1" and "07:0009:00". The second pass finds
            ' no spaces, so the sizes become 2 and 10. Day 2 is added, and the sizes now equal the
            ' lengths, which ends the loop.
            While bandera = True

                If salon.IndexOf(" ") = -1 Then
                    tmp_salon = salon.Substring(0)
                    tamaño_salon = tamaño_salon + tmp_salon.Length
                Else
                    tmp_salon = salon.Substring(0, salon.IndexOf(" "))
                    ' Remove keeps the space in front of the next token, and the Trim that follows
                    ' drops it.
                    salon = salon.Remove(0, salon.IndexOf(" "))
                    salon = salon.Trim()
                End If

                If tamaño_salon > salon.Length Then
                    bandera = False
                Else

                    If horario.IndexOf(" ") = -1 Then
                        tmp_horario = horario.Substring(0)
                        tamaño_horario = tamaño_horario + tmp_horario.Length
                    Else
                        tmp_horario = horario.Substring(0, horario.IndexOf(" "))
                        horario = horario.Remove(0, horario.IndexOf(" "))
                        horario = horario.Trim()
                    End If

                    If tamaño_horario > horario.Length Then
                        bandera = False
                    Else
                        'insertamos tmp_salon y tmp_horario en el Grupo para ir agrupandolos en 6 días con los datos correspondientes
                        lgrupos = Insertar_lGrupos(lgrupos, tmp_salon, tmp_horario, tmp_id, row, tmp_dia)
                        tmp_dia = CShort(tmp_dia + 1)
                        'validamos que se haya representado todo el horario y el salón, si no seguimos repitiendo el ciclo
                        If tamaño_salon = salon.Length OrElse tamaño_horario = horario.Length Then
                            bandera = False
                        End If

                    End If

                End If

            End While
        Catch ex As Exception
            MessageBox.Show("error valida Salon vs horario.  " & ex.ToString)
            errore = True
        End Try
        Return lgrupos
    End Function


    ''' <summary>
    ''' Adds a Grupos for one room and time token, or merges it into an equal entry by appending the
    ''' day. The list is created on the first call, and the same list is returned for the caller to
    ''' keep.
    ''' </summary>
    Private Function Insertar_lGrupos(ByVal lgrupos As ArrayList, ByVal tmp_salon As String, _
    ByVal tmp_horario As String, ByVal id As Long, ByVal row As DataRow, ByVal dia As Int16) As ArrayList
        Dim StoreIn As Boolean = False 'para saber si se encontro repetida una materia con las mismas caracteristicas

        If lgrupos Is Nothing OrElse lgrupos.Count = 0 Then
            lgrupos = New ArrayList
            ' Teacher and subject keys go through CLng before CStr, so a stored "0123" becomes
            ' "123".
            lgrupos.Add(New Grupos(id, tmp_salon, Regresa_Horai(tmp_horario), Regresa_Horaf(tmp_horario), _
            CType(row.Item("cve_gpo"), String), CStr(CLng(row.Item("cve_maes"))), CType(row.Item("capacidad"), Int16), _
            CStr(CLng(row.Item("cve_mat"))), CType(dia, String)))
        Else
            Dim contador As Integer = 0
            While contador <= lgrupos.Count - 1
                ' Six fields must all match: subject, group, RPE, room, start time and end time.
                If CType(lgrupos.Item(contador), Grupos).Materia = CType(row.Item("cve_mat"), Long) AndAlso _
                CType(lgrupos.Item(contador), Grupos).Grupo = CType(row.Item("cve_gpo"), String) AndAlso _
                CType(lgrupos.Item(contador), Grupos).Rpe = CType(row.Item("cve_maes"), Long) AndAlso _
                CType(lgrupos.Item(contador), Grupos).Salon = tmp_salon AndAlso _
                CType(lgrupos.Item(contador), Grupos).HoraI = Regresa_Horai(tmp_horario) AndAlso _
                CType(lgrupos.Item(contador), Grupos).HoraF = Regresa_Horaf(tmp_horario) Then
                    Dim tmp_grupos As Grupos = CType(lgrupos.Item(contador), Grupos)
                    lgrupos.RemoveAt(contador)
                    ' Example: an entry with Dia "1" and a match on day 3 becomes "13". Removing
                    ' and inserting at the same index keeps the list order.
                    tmp_grupos.Dia = tmp_grupos.Dia & CType(dia, String)
                    lgrupos.Insert(contador, tmp_grupos)
                    Return lgrupos
                End If
                contador = contador + 1
            End While

            ' preguntar si no recorrió todo el for, es decir, si ya encontró una igualdad para no almacenarla
            If Not StoreIn Then
                ' No existing entry matched, so the token becomes a new group.
                lgrupos.Add(New Grupos(id, tmp_salon, Regresa_Horai(tmp_horario), Regresa_Horaf(tmp_horario), _
                CType(row.Item("cve_gpo"), String), CStr(CLng(row.Item("cve_maes"))), CType(row.Item("capacidad"), Int16), _
                CStr(CLng(row.Item("cve_mat"))), CType(dia, String)))
            End If
        End If
        Return lgrupos
    End Function

    ''' <summary>
    ''' The first five characters are the start time; for example, "07:0009:00" gives "07:00". A
    ''' shorter token makes Substring throw, and the function then returns "0".
    ''' </summary>
    Private Function Regresa_Horai(ByVal tmp_horario As String) As String
        Try
            Return tmp_horario.Substring(0, 5)
        Catch
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Characters 5 to 9 are the end time; for example, "07:0009:00" gives "09:00". Tokens shorter
    ''' than ten characters return "0".
    ''' </summary>
    Private Function Regresa_Horaf(ByVal tmp_horario As String) As String
        Try
            Return tmp_horario.Substring(5, 5)
        Catch
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Changes the colon of each time to a point and compares the numbers. A span longer than 4 is
    ''' treated as a Saturday group, and its Dia is replaced by 6, which drops any day list built by
    ''' Insertar_lGrupos.
    ''' </summary>
    Private Function Validacion_Sabados_lGrupos(ByVal lgrupos As ArrayList) As ArrayList
        Dim hora_i As Decimal = 0, hora_f As Decimal = 0
        Dim no_procesa As Int16 = 0

        Dim tmp_grupos As Grupos
        Dim contador As Integer = 0
        While contador <= lgrupos.Count - 1
            no_procesa = 0
            tmp_grupos = CType(lgrupos.Item(contador), Grupos)

            ' Example: "08:00" to "14:00" becomes 8.00 and 14.00. The difference is 6, which is
            ' greater than 4, so the group becomes day 6. "07:00" to "09:00" gives 2 and keeps its
            ' days.
            hora_i = CDec(tmp_grupos.HoraI.Replace(":", "."))
            hora_f = CDec(tmp_grupos.HoraF.Replace(":", "."))
            'si la duración es mayor a 4 horas se considerará como SÁBADO (día 6)
            If (hora_f - hora_i) > 4 Then
                lgrupos.RemoveAt(contador)
                tmp_grupos.Dia = 6

                lgrupos.Insert(contador, tmp_grupos)
            End If
            contador = contador + 1
        End While

        Return lgrupos
    End Function


    ''' <summary>
    ''' Reached from the button while DoEvents runs during an import, or called directly after a
    ''' failed run. OrElse skips the question when cancelo is already set.
    ''' </summary>
    Private Sub b_cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles b_cancelar.Click
        If cancelo OrElse MessageBox.Show("¿Está seguro que desea CANCELAR el proceso?", "PREGUNTA", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

            Application.DoEvents()
            cancelo = True
            Call Mostrar_Ocultar_Texto_Estado(6)
            Call Mostrar_Ocultar_Texto_Estado(7)
            Application.DoEvents()
        End If
    End Sub


    ''' <summary>
    ''' Compares the first owned form's Name with nombre_form and closes it on a match, clearing
    ''' TopMost first. Returns True only when this form owns no forms.
    ''' </summary>
    Private Function Cerrar_Dialogo(ByVal nombre_form As String, ByVal texto As String) As Boolean
        If Not Me.OwnedForms Is Nothing Then
            If Me.OwnedForms.Length > 0 Then
                Dim contador As Int16 = 0
                While contador <= Me.OwnedForms.Length - 1
                    If Me.OwnedForms(contador).Name = nombre_form Then

                        Me.OwnedForms(contador).TopMost = False
                        Me.OwnedForms(contador).Close()
                        Return False

                    End If
                    Return False
                End While

            End If
        End If
        Return True
    End Function


    '----------------------------------------------------------------
    'funciones sobre el manejo de los archivos dbf
    '----------------------------------------------------------------
    Private Function Regresa_Ruta_Valida() As String
        ' Returns the first of the two install folders that exists, or an empty string if neither
        ' does.
        If My.Computer.FileSystem.DirectoryExists(RUTA1) Then
            Return RUTA1
        ElseIf My.Computer.FileSystem.DirectoryExists(RUTA2) Then
            Return RUTA2
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Step 2. Empties the staging table, reads the whole DBF into memory, and checks its columns
    ''' against the SQL table GRUPOS_DUI. Only then does it copy the rows and compare the copied
    ''' count. Any failure returns False, and nothing is copied once the column check fails.
    ''' </summary>
    Private Function Iniciar_Copia_DBF_SQL() As Boolean
        If MComun.Elimina_Datos_Grupos_DUI_BD() Then
            Dim DT_RAM_GDUI As DataTable = Importar_DBF_SQL()
            Dim Registros_SQL As Long = 0
            '----------------
            Dim lcampos_faltantes As ArrayList = Compara_Campos_SQL_vs_DBF("GRUPOS_DUI", DT_RAM_GDUI)
            If lcampos_faltantes Is Nothing Then
                Return False
            End If
            If lcampos_faltantes.Count > 0 Then
                Call MComun.MuestraCamposFaltantes(lcampos_faltantes)
                Return False
            End If

            '----------------
            If MComun.Copiar_DT_SQL_GRUPOS(DT_RAM_GDUI, Registros_SQL) Then
                If MComun.Verificar_Archivos_Copiados_TE(Registros_SQL) Then
                    Return True
                End If
            Else
                Return False
            End If
        End If
        Return False
    End Function


    ''' <summary>
    ''' Reads the chosen .dbf through the Visual FoxPro OLE DB provider using code page 1252.
    ''' Returns the rows, or Nothing when reading fails or the table is empty.
    ''' </summary>
    Private Function Importar_DBF_SQL() As DataTable
        Dim Tabla_RAM_DBF As New DataTable
        Dim odbcOleDbdata As OleDbDataAdapter
        Dim strconexion_dbf As String = "Provider=VFPOLEDB.1;Data Source="
        Dim strconfiguracion As String = ";CODEPAGE=1252"
        ' The path is wrapped in double quotes, so a path with spaces stays one Data Source value.
        Dim strVistaCompleta As String = strconexion_dbf & """" & strArchivo_Origen & """" & strconfiguracion
        oledbconexion = New OleDbConnection(strVistaCompleta)
        ' The table name is the file name up to its first dot; for example, D:\x\gpos.dbf gives
        ' gpos.
        Dim str_aux As String = strArchivo_Origen.Substring(strArchivo_Origen.LastIndexOf("\") + 1)
        '-------------------------------------------------------------------------------------------
        odbcOleDbdata = New OleDbDataAdapter(str_aux.Substring(0, str_aux.IndexOf(".")), oledbconexion)
        Try
            ' TableDirect makes the adapter read the named table whole, with no SQL text.
            odbcOleDbdata.SelectCommand.CommandType = CommandType.TableDirect
            oledbconexion.Open()
            Application.DoEvents()
            odbcOleDbdata.Fill(Tabla_RAM_DBF)
            Application.DoEvents()
            oledbconexion.Close()
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.DoEvents()
            ' The connection may still be open if Fill threw, so it is closed here.
            If oledbconexion.State = ConnectionState.Open Then
                oledbconexion.Close()
            End If
        End Try

        If Not Tabla_RAM_DBF Is Nothing Then
            If Tabla_RAM_DBF.Rows.Count > 0 Then
                Return Tabla_RAM_DBF
            End If
        End If
        Return Nothing
    End Function
    '----------------------------------------------------------------
    '----------------------------------------------------------------

    Private Sub b_ver_estructura_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles b_ver_estructura.Click
        ' Fixed text for the user. It is not read from the SQL table that
        ' Compara_Campos_SQL_vs_DBF checks against.
        Dim estructura As String = "gpo_ant  -  cve_gpo   -   cic_esc  -  per_imp   -  cve_salon   -  horario  -  " & _
        "cve_mat  -  capacidad -  cve_ent  -  cve_maes  -  inscritos  -  proceso  -   modif  -  sal_ant."
        MessageBox.Show("Los campos que debe tener la tabla a importar son: " & vbCrLf & vbCrLf & estructura, "INFO..", _
        MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub b_iniciar_proceso_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles b_iniciar_proceso.MouseLeave
        ' Inverts the start button's colors while the pointer is over it and restores them when
        ' the pointer leaves. The cancel handlers below do the same in red.
        CType(sender, Button).ForeColor = Color.Blue
        CType(sender, Button).BackColor = Color.White
    End Sub

    Private Sub b_iniciar_proceso_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles b_iniciar_proceso.MouseMove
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

    ''' <summary>
    ''' Reads field descriptors straight from the DBF header and returns the name, type, length and
    ''' decimals of each field. It returns an empty table when the 32-byte header cannot be read and
    ''' Nothing on any exception.
    ''' </summary>
    Private Function ObtenerColumnas_Archivo_DBF(ByVal archivo As String) As DataTable
        Dim Registro() As Byte = New Byte(31) {}    'estructura del arreglo que contiene las características del campo
        Dim Caracter() As Byte = New Byte(0) {}
        Dim tablita As New DataTable
        Dim mstream As FileStream = File.OpenRead(archivo)
        Dim Columnas As Integer
        Dim RecordLength As Integer
        Dim bytes_Leidos As Integer

        tablita.Columns.Add("FIELDNAME", GetType(String))
        tablita.Columns.Add("TYPE", GetType(String))
        tablita.Columns.Add("LENGTH", GetType(Int32))
        tablita.Columns.Add("DECIMALS", GetType(Int32))

        ' The first 32 bytes are the file header. Later reads reuse the same buffer for each
        ' 32-byte field descriptor.
        bytes_Leidos = mstream.Read(Registro, 0, 32)

        If bytes_Leidos <> 32 Then   'si no se leyó el encabezado completo
            mstream.Close()
            Return tablita
        End If
        ' take the RecordLength
        RecordLength = (Registro(8) + Registro(9)) * 256
        ' Bytes 8 and 9 of the header give RecordLength. Dividing by the 32-byte descriptor size
        ' gives the loop bound, and the loop runs Columnas plus one times.
        Columnas = (RecordLength / 32) - 1
        Try
            Dim contador1 As Int16 = 0
            While contador1 <= Columnas


                Dim contador As Int16 = 0
                Dim tmpstr As String = ""
                Application.DoEvents()
                tmpstr = ""

                ' Collects up to eleven printable ASCII bytes from the block read last. An empty
                ' result means that block holds no name, and no row is added.
                While (System.Convert.ToInt32((Registro(contador))) >= 32 AndAlso System.Convert.ToInt32(Registro(contador)) <= 127) AndAlso contador <= 10
                    Application.DoEvents()
                    tmpstr = tmpstr & System.Convert.ToChar(Registro(contador))
                    contador = CShort(contador + 1)
                    Application.DoEvents()
                End While
                If Not tmpstr.Equals("") Then

                    tablita.Rows.Add()
                    bytes_Leidos = mstream.Read(Registro, 0, 32)
                    ' The name comes from the first 10 bytes with padding NULs trimmed. The type
                    ' is the single character at offset 11, the length is byte 16 and the decimals
                    ' are byte 17.
                    Dim Campo As String = System.Text.Encoding.ASCII.GetString(Registro, 0, 10)
                    tablita.Rows(contador1).Item(0) = Campo.Trim(Chr(0))
                    tablita.Rows(contador1).Item(1) = System.Text.Encoding.ASCII.GetString(Registro, 11, 1)
                    Caracter(0) = Registro(16)
                    tablita.Rows(contador1).Item(2) = CInt(Caracter(0))
                    Caracter(0) = Registro(17)
                    tablita.Rows(contador1).Item(3) = CInt(Caracter(0))
                    'validamos que el campo que esté insertando no esté en blanco, lo eliminamos si es
                    'el caso
                    If CStr(tablita.Rows(contador1).Item(0)).Equals("") Then
                        ' A descriptor whose name is all NULs becomes an empty string, so its row
                        ' is dropped.
                        tablita.Rows.Remove(tablita.Rows(contador1))
                    End If
                End If

                Application.DoEvents()
                contador1 = CShort(contador1 + 1)   'siguiente campo
            End While
            ' Drops the last row added, the one read from the block where the loop ended.
            tablita.Rows.RemoveAt(tablita.Rows.Count - 1)

            Return tablita
        Catch
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' For each DBF column, looks for an SQL column of the same name, ignoring case and the SQL
    ''' side's padding. A matching name with a type that RegularizaTipo rejects is added with code
    ''' 2; a name not found is added with code 1. SQL columns absent from the DBF are not reported.
    ''' </summary>
    Private Function Compara_Campos_SQL_vs_DBF(ByVal tabla As String, ByVal DT As DataTable) As ArrayList
        Dim tabla_sql As DataTable = MComun.ObtenerColumnas_Tabla_SQL(tabla)
        Dim lcampos_DBF As ArrayList = MComun.ConstruirlCamposDBF(DT)

        Dim contador As Int16 = 0
        Dim encontro As Boolean = False
        Dim lcampos_faltantes As New ArrayList
        If Not tabla_sql Is Nothing AndAlso tabla_sql.Rows.Count > 0 AndAlso _
        Not lcampos_DBF Is Nothing AndAlso lcampos_DBF.Count > 0 Then

            Dim tmp_campo As Campos = Nothing
            Dim contador1 As Int16 = 0
            While contador1 <= lcampos_DBF.Count - 1
                tmp_campo = CType(lcampos_DBF.Item(contador1), Campos)
                contador = 0

                While contador <= tabla_sql.Rows.Count - 1
                    If CStr(tabla_sql.Rows(contador).Item("columna")).Trim.ToUpper = tmp_campo.Nombre.ToUpper Then
                        encontro = True

                        ' For example, DBF HORARIO against SQL horario counts as found, and
                        ' RegularizaTipo then decides whether the types agree.
                        If MComun.RegularizaTipo(tmp_campo.Tipo, CStr(tabla_sql.Rows(contador).Item("tipo"))) Then
                        Else    'si los tipos son diferentes
                            lcampos_faltantes.Add(New Campos(tmp_campo.Nombre, tmp_campo.Tipo, tmp_campo.Longitud, 2))
                        End If

                        Exit While
                    End If
                    contador = CShort(contador + 1)
                End While

                If encontro Then
                    encontro = False
                Else
                    ' No SQL column has this name. encontro is reset after each DBF column, so one
                    ' match cannot carry over to the next column.
                    lcampos_faltantes.Add(New Campos(tmp_campo.Nombre, tmp_campo.Tipo, tmp_campo.Longitud, 1))
                End If

                contador1 = CShort(contador1 + 1)
            End While

        Else
            ' If either side is empty, this message is shown and Nothing is returned, which stops
            ' Iniciar_Copia_DBF_SQL before anything is copied.
            MessageBox.Show("No fué posible verificar las columnas requisito", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End If

        Return lcampos_faltantes
    End Function

End Class
