Imports System.Data.SqlClient
Imports Calcular_Ciclo_Periodo
Imports ComunesCalif
Imports InformacionDUI
Imports Calcular_No_Oportunidad
Imports System.ComponentModel
Imports System.Text.RegularExpressions

''' <summary>
''' Form that imports DUI grades into the RPES kardex on the caller's BackgroundWorker. Stage 1
''' pulls the service data into kardex_dui. Stage 2 checks each student's programme/plan history,
''' deletes RPES rows the DUI does not back, and inserts or updates the rest. Every step is logged
''' in DataGridView1.
''' </summary>
Public Class Importar_DUI_Service

    ''' <summary>
    ''' Set by the cancel button and by failures that must stop a batch; the import loops check it
    ''' between steps. Nothing in this class sets it back to False.
    ''' </summary>
    Private cancelo As Boolean = False

    ''' <summary>
    ''' claveUnica, ciclo, periodo, facultad, carreraSeleccion and pruebaDUI come from the
    ''' constructor. errorHilo marks a failed background run for bw_RunWorkerCompleted.
    ''' </summary>
    Private claveUnica, carreraSeleccion, facultad, ciclo, periodo As String, pruebaDUI, errorHilo As Boolean
    Private usuario As String
    Dim hiloEspera As BackgroundWorker
    Dim parcialesxmateria As Int16
    ''' <summary>
    ''' Counts timer ticks, each shown as one second. With Timer1's 1200 ms interval, 100 ticks take
    ''' 120 s and display as 00:01:40.
    ''' </summary>
    Dim reloj As Long = 0
    Dim comunes As New Comunes
    Dim tipo As Enumeradores.TIPO
    ''' <summary>
    ''' Coleccion de tablas de la BD
    ''' </summary>
    ''' <remarks></remarks>
    Dim DS_ALUMNOS As DataSet

    ''' <summary>
    ''' Inicialización del formulario, se pide el string de conexión a la base de datos
    ''' </summary>
    ''' <param name="conexion"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal conexion As String)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        sqlconexion = conexion
        ' This constructor leaves hiloEspera, tipo and claveUnica unset, so it only suits uses
        ' that never start the worker; the Procesar button needs hiloEspera.
        usuario = "YO"
        pruebaDUI = False
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
    End Sub
    ''' <summary>
    ''' Sobrecarga del método de inicialización del formulario
    ''' </summary>
    ''' <param name="conexion"></param>
    ''' <param name="modifico"></param>
    ''' <param name="entidad"></param>
    ''' <param name="claveUnica"></param>
    ''' <param name="carrera"></param>
    ''' <param name="ciclo"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal conexion As String, ByVal modifico As String, ByVal entidad As String, _
                   ByVal claveUnica As String, ByVal carrera As String, ByVal ciclo As String, ByVal periodo As String, _
                   ByVal objTipo As Int16, ByVal pruebaDUI As Boolean, ByVal titulo As String, ByVal hiloEspera As BackgroundWorker)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        sqlconexion = conexion
        usuario = modifico
        Me.claveUnica = claveUnica
        Me.carreraSeleccion = carrera
        Me.facultad = entidad
        Me.ciclo = ciclo
        Me.periodo = periodo
        Me.tipo = objTipo
        Me.pruebaDUI = pruebaDUI
        Me.hiloEspera = hiloEspera
        lab_titulo.Text = "  " & titulo

        ' ReportProgress, called from bw_DoWork, throws InvalidOperationException unless
        ' WorkerReportsProgress is True.
        Me.hiloEspera.WorkerReportsProgress = True
        Me.hiloEspera.WorkerSupportsCancellation = True

        ' The handlers go on the worker passed in by the caller. DoWork runs on a thread-pool
        ' thread, and RunWorkerCompleted on the thread that called RunWorkerAsync.
        AddHandler Me.hiloEspera.DoWork, AddressOf bw_DoWork
        AddHandler Me.hiloEspera.RunWorkerCompleted, AddressOf bw_RunWorkerCompleted

    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Read once per form and reused for every student and subject.
        parcialesxmateria = ConsultaParcialesxMateria_TE()
        ' Mono gives a control to the thread that creates its handle, and hidden controls have none
        ' yet: creating them all here makes the worker's InvokeRequired checks send changes to
        ' this thread.
        CrearHandles(Me)
    End Sub

    Private Sub CrearHandles(ByVal control As Control)
        Dim handle As IntPtr = control.Handle
        For Each hijo As Control In control.Controls
            CrearHandles(hijo)
        Next
    End Sub

#Region "REALIZAR IMPORTACIÓN"

    ''' <summary>
    ''' Método que realiza el proceso de verificación e inserción de la información obtenida del DUI hacia la 
    ''' base de datos del RPES
    ''' </summary>
    ''' <param name="claveUnica"></param>
    ''' <param name="ciclo"></param>
    ''' <param name="tipoImportacion"></param>
    ''' <param name="periodo"></param>
    ''' <param name="objTipoAlterno"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Inicia_Importacion(ByVal claveUnica As String, ByVal ciclo As String, ByVal tipoImportacion As Enumeradores.TIPO, ByVal periodo As String, ByVal objTipoAlterno As Enumeradores.TIPO) As Boolean
        ' Returns False on cancel, on a service or check failure, or after an exception, since the
        ' Function then ends without a Return. Returns True when the student is skipped or
        ' processed. ProcesarTodosOCarreras only marks progress incomplete on False and carries
        ' on.
        Try
            'variable que contiene la respuesta del servicio web
            Dim omitir_error As Boolean = False

            Dim resultado As Boolean = False

            'SE REALIZA UNA LLAMADA AL SERVICIO DEL DUI Y DE ACUERDO A SU RESNUESTA, SE DARÁ PASO A LA IMPORTACIÓN
            '_________________ CALIFICACIONES DEL DUI ____________________
            If Iniciar_Proceso_Servicio_DUI(claveUnica, carreraSeleccion, facultad, ciclo, pruebaDUI, objTipoAlterno, omitir_error) = True Then

                Application.DoEvents()

                If cancelo = True Then   'CANCELA LA OPERACION 
                    Return False
                End If

                ' Students with no DUI data in a batch are skipped as a success.
                If omitir_error = True Then
                    Return True
                End If

                If omitir_error = False Then

                    If Ejecuta_Importacion_Kardex_BD() = True Then
                        Actualiza_RPES_que_NO_Validos_BD()
                        Application.DoEvents()

                        ' A non-empty list stops the whole run through cancelo, not just this
                        ' student, because the cycles table has to be completed first.
                        Dim cadenita As String = Verificar_Ciclos_Existentes_BD()
                        Application.DoEvents()

                        ''DESPUES DE IMPORTAR LAS CALIFICACIONES VERIFICAMOS SI LOS CICLOS ESCOLARES EXISTEN, DE NO SER ASI, SE RECHAZAN LOS REGISTROS QUE LOS TENGAN EN CALIFICACIONES
                        'de NO existir ese ciclo escolar en la tabla de ciclos_escolares, no realiza ninguna actualizacion a estos registros
                        If cadenita <> "" Then
                            MessageBox.Show(Me, "No es posible continuar con el proceso." & vbNewLine & "Es necesario registrar los siguientes ciclos escolares: " & vbNewLine & vbNewLine & cadenita & vbNewLine & " en la tabla de Ciclos Escolares", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            ValidarProgressBar()
                            Application.DoEvents()
                            cancelo = True
                            Return False
                        End If

                        'Se hace la validación de aquellos registros que fueron procesados, a los cuales se les cambio el estado a '1' en la tabla kardex_dui
                        Dim dt_cve_unicas_NO_encontradas As DataTable
                        dt_cve_unicas_NO_encontradas = Consulta_RPES_que_NO_Existen_BD(claveUnica)
                        Application.DoEvents()

                        If cancelo = True Then
                            Return False
                        End If

                        If dt_cve_unicas_NO_encontradas IsNot Nothing AndAlso dt_cve_unicas_NO_encontradas.Rows.Count > 0 Then

                            ' Failing to update the unmatched keys ends this student as failed
                            ' without stopping a batch.
                            If Actualiza_RPES_que_NO_Encontrados_BD() = False Then
                                Application.DoEvents()
                                ValidarProgressBar()
                                Application.DoEvents()
                                Return False
                            ElseIf cancelo = True Then
                                Return False
                            End If

                        End If

                        If cancelo = True Then   'CANCELA LA OPERACION 
                            Return False
                        End If

                        '_CONSULTAMOS LOS DATOS DEL ALUMNO EN RPES Y EN EL DUI (TABLA KARDEX DUI)

                        'Comprobamos que el alumno exista en las tablas basicas del sistema actual
                        Dim cadena As String = ""
                        ' A non-empty cadena is logged and counted as a success, so a batch goes
                        ' on with the next student.
                        DS_ALUMNOS = Eliminar_Ingles_Kardex_Por_BD(claveUnica, ciclo, periodo, tipoImportacion, cadena)
                        Application.DoEvents()
                        If cadena <> "" Then
                            'hubo algo 
                            InsertarDatoDAtagridView(DataGridView1, claveUnica, cadena)
                            Application.DoEvents()
                            resultado = True
                            Return resultado
                        End If

                        If cancelo = True Then   'CANCELA LA OPERACION 
                            Return False
                        End If

                        ' Switches the indicators from stage 1 (service) to stage 2 (validation).
                        Inicializa_Controles()

                        If Not DS_ALUMNOS Is Nothing Then
                            'se hace la conversion de la informacion obtenida del dui
                            'A SENTENCIAS DE INSERT PARA INSERTAR LOS DATOS DE ACUERDO AL TIPO DE IMPORTACION

                            'por si hay que insertar las caliicaciones a alguna matricula que no se encuentra en la BD
                            If tipoImportacion = Enumeradores.TIPO.INDIVIDUAL Then
                                ' ProcesarTodosOCarreras passes INDIVIDUAL, so batch runs also go
                                ' through ImportarUno. ImportaxSemestre is used only when the
                                ' form's own tipo is some other mode.
                                resultado = ImportarUno(claveUnica)
                            Else
                                resultado = ImportaxSemestre()
                            End If

                        Else
                            If objTipoAlterno = Enumeradores.TIPO.TODOS Then
                                resultado = True
                            End If
                        End If
                    Else
                        ' A False from Ejecuta_Importacion_Kardex_BD is still reported as success.
                        resultado = True
                    End If

                    Return resultado

                End If

            Else
                ValidarProgressBar()
                Application.DoEvents()
                InsertarDatoDAtagridView(DataGridView1, claveUnica, "Error:Ocurrió un error al realizar la importacion de los datos")
                Application.DoEvents()
                ' Unlike most failures, a service failure sets cancelo and stops a batch at the
                ' next student.
                cancelo = True
                Return False
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

#Region "INDIVIDUAL"
    ''' <summary>
    ''' Procesar Individual
    ''' </summary>
    ''' <param name="cve_unica"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ImportarUno(ByVal cve_unica As String) As Boolean
        Dim resultado As Boolean = False

        ' Adding 0 rewrites the current value. Totals are not reset between students and keep
        ' accumulating over a batch.
        ActualizarLabel(lab_sond, 0)
        ActualizarLabel(lab_actualizadosd, 0)

        Application.DoEvents()
        'cancela la operacion
        If cancelo = True Then
            Return False
        End If

        Dim registros_kardex() As DataRow

        'tabla kardex del DUI
        registros_kardex = DS_ALUMNOS.Tables(1).Select()

        resultado = ProcesarKardex(cve_unica, Enumeradores.TIPO.INDIVIDUAL)

        Return resultado

    End Function
#End Region

#Region "por semestre"
    ''' <summary>
    ''' Realiza el proceso de verificacion y actualizacion e insercion de datos por semestre
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ImportaxSemestre() As Boolean
        ' Rows for which Alumno_Verificado returns True are logged as already verified instead of
        ' being processed again.
        Dim cve_unica_alu As New ArrayList
        Dim carrera As String = ""
        ' cve_ciclo stays empty. It fills the error column of "already verified" rows, so their
        ' Ver button reports no error.
        Dim cve_ciclo As String = ""

        ActualizarLabel(lab_sond, 0)
        ActualizarLabel(lab_actualizadosd, 0)
        Application.DoEvents()

        For Each row As DataRow In DS_ALUMNOS.Tables(0).Rows  'ALUMNOS EN KARDEX_DUI
            If cancelo = True Then
                Return False
            End If
            If Alumno_Verificado(cve_unica_alu, row("clave_unica")) = False Then
                'SE REALIZA EL PROCESO DESDE EL PRINCIPIO

                '_VERIFICA CARRER_PLAN_ACT DEL ALUMNO EN DUI
                If cancelo = True Then
                    Return False
                End If
                ' The result is ignored: a failed student is logged by ProcesarKardex and the loop
                ' moves on.
                ProcesarKardex(row("clave_unica"), Enumeradores.TIPO.POR_SEMESTRE)
                If cancelo = True Then
                    Return False
                End If
            Else
                'EL ALUMNO YA HA SIDO VERIFICADO ANTERIORMENTE, SE SALTA Y LA INFORMACION DE SU CARRERA ACTUAL YA ESTA EN KARDEX_DUI
                Dim Kardex As New RegistroKardex(row("clave_unica"), row("clave_materia"), row("clave_ciclo_escolar"), row("periodo"))
                DataGridView1 = InsertarDatoDAtagridView(DataGridView1, Kardex, cve_ciclo, "Alumno ya verificado...")
                Application.DoEvents()
            End If
        Next
        ' True whenever the loop ends without a cancel, even if some students failed.
        Return True

    End Function
#End Region

    ''' <summary>
    ''' Realiza el proceso de obtencion e insercion de informacion del kardex dui a la BD
    ''' </summary>
    ''' <param name="claveUnica"></param>
    ''' <returns>En True, returna un valor booleano. En False, returna un tipo object</returns>
    ''' <remarks></remarks>
    Private Function ProcesarKardex(ByVal claveUnica As String, ByVal tipo As Enumeradores.TIPO)
        ' Returns an Object holding True or False. Steps run in order: programme history, then DUI
        ' rows filtered and re-keyed against it, then RPES rows cleaned against that list, then
        ' each DUI row written. lab_vand counts every DUI record reached, whether written or not.
        ' Returns False when PrepararRegistrosDUI rejects the student, on cancel, or on an
        ' exception.
        Try
            'Crea un Alumno con su respectiva informacion academica
            Dim Alumno As New Alumno(claveUnica)
            ' Must come first: the DUI filtering walks alumno.CarrerasPlan.
            GenerarCambiosCarreraPlan(Alumno)

            ' registrosDUI is filled and re-keyed by PrepararRegistrosDUI and then serves as the
            ' reference for deleting RPES rows, so these two steps must keep this order.
            Dim registrosDUI As New List(Of RegistroDUI)
            Dim registrosKardex As New List(Of RegistroKardex)

            'Actualizar los registros DUI que pertecen a la carrera y plan de estudios actuales del Alumno
            'En caso de que no existan registros se para el proceso
            If PrepararRegistrosDUI(Alumno, registrosDUI) = False Then
                Return False
            End If

            'Elimina las materias duplicadas u erroneas de la base de datos del Kardex del alumno.
            'Antes de proceder, carga los registros en la base de datos del Kardex en "registrosKardex".
            'Elimina materias que tengan menor grado con respecto a las obtenidas del DUI
            EliminaMateriasRepetidasOErroneas(Alumno, registrosDUI, registrosKardex)


            'Recorre cada materia proveniante del DUI para hacer el proceso de verificación si hay que insertarla o actualizarla
            'Por cada materia insertada o actualizada, se incrementa el indicador "Validados"
            For Each materiaDUI As RegistroDUI In registrosDUI

                'Indicador de "Validados" y avance de procesamiento
                ActualizarLabel(lab_vand, 1)

                'Proceso principal de inserción o actualización
                ProcesarInsercionMateria(Alumno, tipo, materiaDUI, registrosKardex)

                Application.DoEvents()
                If cancelo = True Then
                    Return False
                End If
            Next
            Return True

        Catch ex As Exception
            InsertarDatoDAtagridView(DataGridView1, claveUnica, "Error en el proceso...")
            Return False
        End Try

    End Function

#Region "Procesar Carrera y Plan y Kardex"

    ''' <summary>
    ''' Genera los registros de cambios de carrera y plan de estudios del alumno
    ''' para insertarlos en la base de datos de carrera_plan_act del alumno
    ''' </summary>
    ''' <param name="alumno"></param>
    ''' <remarks></remarks>
    Private Sub GenerarCambiosCarreraPlan(alumno As Alumno)
        'Recuperamos los ciclos en los que actuliza la carrera y/o plan de estudios
        'Se aprovecha para crear los registros necesarios de CarreraPlan a insertar en BD del RPES
        Dim DT_cambios_carrera As DataTable = RetornaCicloCambioCarreraPlan(alumno.ClaveUnica)
        Dim filasCarreraPlan() As DataRow = DT_cambios_carrera.Select("", "ciclo ASC")
        ' Entries are added by cycle, oldest first. PrepararRegistrosDUI takes entry i+1 as the
        ' change that follows entry i, and the last entry as the current one.
        For Each row As DataRow In filasCarreraPlan
            ' CShort on a null generacion or activo throws. The exception reaches ProcesarKardex's
            ' catch and the student is logged as failed.
            Dim carrPlan As New CarreraPlan(row("clave_carrera"), row("clave_plan_estudios"), CShort(row("generacion")), row("grado"), _
                                            row("ciclo"), row("periodo"), row("tipo_ingreso"), CShort(row("activo")))
            alumno.AddCarreraPlan(carrPlan)
        Next
    End Sub

    ''' <summary>
    ''' Actualiza los registros DUI que pertecen a la carrera y plan de estudios actuales del Alumno.
    ''' Es decir, eliminamos los registros de la relacion carrera - plan de estudios que no corresponden ('falsos acreditados').
    ''' </summary>
    ''' <param name="alumno">Alumno con sus registros de carrera y plan de estudios correspondiente</param>
    ''' <param name="registrosDUI">Lista de materias obtenidas del DUI</param>
    ''' <returns>False en caso de no obtenerse los registros del DUI, o Trun en caso de que funcione correctamente</returns>
    ''' <remarks></remarks>
    Private Function PrepararRegistrosDUI(alumno As Alumno, registrosDUI As List(Of RegistroDUI)) As Boolean
        Dim error_ As String = ""
        Dim avance_ As Boolean = True

        'Recupera las materias del DUI que corresponden al alumno
        Dim registros_DUI_alumno As List(Of DataRow) = DS_ALUMNOS.Tables(1).AsEnumerable().Where(Function(r) r.Field(Of String)("cve_unica").Replace(" ", "") = alumno.ClaveUnica).ToList()

        'Recorre la lista de las materias para realizar el proceso
        For Each materiaDUI As DataRow In registros_DUI_alumno

            'Recorre la relacion carrera - plan de estudio por las que paso el alumno (CarrerasPlan)
            For aCarrPlan = 0 To alumno.CarrerasPlan.Count - 1

                'obtenemos los datos del kardex_dui
                Dim Asistencia As Int16 = If(IsDBNull(materiaDUI("asistencia")), 1, materiaDUI("asistencia"))
                ' Like asistencia above, which becomes 1 when null, a null fecha_acta becomes
                ' today's date.
                Dim fecha_acta As Date = If(IsDBNull(materiaDUI("fecha_acta")), Date.Today, materiaDUI("fecha_acta"))
                ' A fresh RegistroDUI is built for every programme/plan entry, so one DUI row is
                ' added once for each entry it fits. A subject accepted by an earlier entry and by
                ' a current "L" entry is added twice, each copy keyed to a different plan.
                Dim mat_dui_actualizar As New RegistroDUI( _
                                                materiaDUI("Cve_unica"), materiaDUI("cve_mat"), materiaDUI("clave_ciclo_escolar"), _
                                                materiaDUI("per_imp"), materiaDUI("clave_tipo_examen"), materiaDUI("edo_mat"), _
                                                materiaDUI("cve_gpo"), materiaDUI("id_modalidad_sd"), materiaDUI("oportunid"), _
                                                materiaDUI("calif_fin"), Asistencia, materiaDUI("rpe_sinod"), _
                                                materiaDUI("num_acta"), fecha_acta)

                Dim carrPlan As CarreraPlan = alumno.CarrerasPlan(aCarrPlan)
                Dim carrPlanPróximo As CarreraPlan = Nothing

                'Comprueba si la carrera plan pasada no es la ultima, en cuyo caso, ya estamos en la actual
                If (aCarrPlan + 1) < alumno.CarrerasPlan.Count Then
                    carrPlanPróximo = alumno.CarrerasPlan(aCarrPlan + 1)
                End If

                'Calculamos si el dato del DUI corresponde a la carrera - plan pasada
                If VerificarMateriasCarreraPlan(mat_dui_actualizar, carrPlan, carrPlanPróximo, error_) = True Then
                    registrosDUI.Add(mat_dui_actualizar)
                End If
                ' A single error in any pass rejects the whole student: nothing is counted and no
                ' exam types are recalculated.
                If String.IsNullOrEmpty(error_) = False Then
                    InsertarDatoDAtagridView(DataGridView1, alumno.ClaveUnica, error_)
                    avance_ = False
                End If
            Next
        Next

        If avance_ = False Then
            Return False
        Else
            ' Adds this student's accepted records to the "de" total instead of replacing it, so
            ' in a batch the figure accumulates.
            ActualizarLabel(lab_sond, registrosDUI.Count)

            'Asignamos la nueva clave de plan correcta para poder ser insertada
            ActualizacionClaveXPlan(alumno, registrosDUI)

            'Actualizamos los tipos de examen respectivo, valiendonos de los nuevos registros en la tabla kardex_dui
            avance_ = ActualizarTiposExamenKardexDUI(alumno, registrosDUI)

            Return avance_
        End If
    End Function

    ''' <summary>
    ''' Actualiza los tipos de examen del kardex_dui de acuerdo al ultimo cambio de carrera y plan de estudio
    ''' realizado por del alumno en su historial academico.
    ''' </summary>
    ''' <param name="alumno"></param>
    ''' <param name="registrosDUI"></param>
    ''' <returns>False en caso de haber existido un problema en la actualización. True en caso de haber sido correcta</returns>
    ''' <remarks></remarks>
    Private Function ActualizarTiposExamenKardexDUI(alumno As Alumno, ByRef registrosDUI As List(Of RegistroDUI)) As Boolean
        ' Every record is recalculated even after a failure; any failure makes the result False.
        Dim avance_ As Boolean = True
        For Each materiaDUI As RegistroDUI In registrosDUI
            Dim error_ As String = String.Empty
            ActualizarTipoExamenKardexDUI(alumno, materiaDUI, error_)
            If String.IsNullOrEmpty(error_) = False Then
                InsertarDatoDAtagridView(DataGridView1, alumno.ClaveUnica, error_)
                avance_ = False
            End If
        Next
        Return avance_
    End Function

    ''' <summary>
    ''' Actualiza el tipo de examen y la oportunidad obtenidos del servicio del DUI
    ''' </summary>
    ''' <param name="alumno"></param>
    ''' <param name="registroDUI"></param>
    ''' <param name="errror"></param>
    ''' <remarks></remarks>
    Private Sub ActualizarTipoExamenKardexDUI(alumno As Alumno, ByRef registroDUI As RegistroDUI, ByRef errror As String)
        Try
            Dim caso_examen_acreditacion As Boolean = False
            ' CarreraActiva is used even when the record was matched to an earlier programme/plan;
            ' ActualizaKardex later works with the matched entry instead.
            Dim ultimoCarreraPlan As CarreraPlan = alumno.CarreraActiva()

            ' Below, TipoExamen goes through a ByRef parameter, so VB writes the recalculated exam
            ' type back into registroDUI. The attempt is passed as the literal 0 and its result is
            ' discarded.
            errror = ""

            'Checamos caso 'examen de acreditacion'
            caso_examen_acreditacion = Valida_Caso_Examen_Acreditacion(registroDUI.TipoExamen, registroDUI.Oportunidad)

            'Actualizamos el tipo examen y la oportunidad del kardex de acuerdo al ultimo cambio de plan de estudio activo
            Calcular_Numero_Oportunidad_V2(alumno.ClaveUnica, registroDUI.ClaveMateria, registroDUI.Ciclo, registroDUI.Periodo, registroDUI.TipoExamen, _
                                            ultimoCarreraPlan.Carrera, ultimoCarreraPlan.Plan, 0, _
                                            parcialesxmateria, ultimoCarreraPlan.Generacion, errror, caso_examen_acreditacion)
        Catch ex As Exception
            ' The message is logged by the caller and makes PrepararRegistrosDUI return False for
            ' the student.
            errror = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Actualiza la información de las materias en caso de haber cambiado el plan de estudios del alumno
    ''' </summary>
    ''' <param name="alumno"></param>
    ''' <param name="tipo"></param>
    ''' <param name="materiaDUI"></param>
    ''' <param name="registrosKardex"></param>
    ''' <remarks></remarks>
    Private Sub ProcesarInsercionMateria(alumno As Alumno, tipo As Enumeradores.TIPO, materiaDUI As RegistroDUI, registrosKardex As List(Of RegistroKardex))
        Dim error_ As String = ""

        'Recupera la carrera plan actual que le corresponde a la materia en cuestión
        Dim carreraPlan As CarreraPlan = alumno.CarrerasPlan.FirstOrDefault(Function(x) x.Carrera = materiaDUI.Carrera _
                                                           AndAlso x.Plan = materiaDUI.Plan AndAlso x.Generacion = materiaDUI.Generacion)

        ' carreraPlan is Nothing when no entry shares the record's programme, plan and generation.
        ' The first access in ActualizaKardex then throws, and the subject is logged as "Error en
        ' el proceso...".
        ActualizaKardex(alumno.ClaveUnica, carreraPlan, materiaDUI, registrosKardex)
        Application.DoEvents()
        If String.IsNullOrEmpty(error_) = False Then
            DataGridView1 = InsertarDatoDAtagridView(DataGridView1, alumno.ClaveUnica, "Error calculo de plan...")
        End If

    End Sub

    ''' <summary>
    ''' Suma un valor al número mostrado en una etiqueta de avance
    ''' </summary>
    ''' <param name="etiqueta">Etiqueta a actualizar</param>
    ''' <param name="suma">Valor a sumar</param>
    ''' <remarks></remarks>
    Private Sub ActualizarLabel(ByVal etiqueta As Label, ByVal suma As Int16)
        ' Counters are Integer values parsed from the label text; non-numeric text throws
        ' InvalidCastException.
        Dim valorActual As Integer
        If Not String.IsNullOrEmpty(etiqueta.Text) Then
            valorActual = CInt(etiqueta.Text)
        Else
            valorActual = 0
        End If

        ' Invoke waits for the UI thread, so the new text is in place before the worker goes on.
        If etiqueta.InvokeRequired Then
            etiqueta.Invoke(New VoidAction(Sub() etiqueta.Text = CStr(valorActual + suma)))
        Else
            etiqueta.Text = CStr(valorActual + suma)
        End If
    End Sub

    ''' <summary>
    ''' Verifica si una materia pertenece la carrera y plan de estudios pasados
    ''' </summary>
    ''' <param name="materiaDUI"></param>
    ''' <param name="carreraPlan"></param>
    ''' <param name="carreraPlanProximo"></param>
    ''' <param name="errror"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' Si la materia es valida, la modifica para que quede actualizada con la clave, carrera, plan de estudios y generacion que le corresponde
    ''' </remarks>
    Private Function VerificarMateriasCarreraPlan(materiaDUI As RegistroDUI, carreraPlan As CarreraPlan, carreraPlanProximo As CarreraPlan, ByRef errror As String) As Boolean
        Try
            Dim pertenece_carrera_plan As Boolean = False
            Dim aPeriodo_materiaDUI, aPeriodo_carreraPlan As Int16

            ' Pasamos a formato numerico los periodos para poder compararlos
            Dim periodos() As String = {"S1", "IV", "S2", "VE"}
            aPeriodo_materiaDUI = Array.IndexOf(periodos, materiaDUI.Periodo)
            aPeriodo_carreraPlan = Array.IndexOf(periodos, carreraPlan.Periodo)

            'Comprobamos si la materia actual es valida o no, y que plan de estudios corresponde
            '1) Si el ultimo carrera/plan es vigente, la materia debe pertenecer a la relacion y rango de ciclos escolares/periodo
            '2) Si no es vigente, la materia solo debe pertenecer si el ciclo del carrera/plan activa a la presente y su periodo ya fue cursado
            If Not carreraPlanProximo Is Nothing Then 'Registro no vigente
                'Comprobamos si el ciclo escolar del registro es el mismo que el del ciclo del carrera_plan
                If CInt(Split(materiaDUI.Ciclo, "-")(0)) = CInt(Split(carreraPlan.Ciclo, "-")(0)) Then
                    'Si el periodo de la materia se encuentra antes del periodo de inicio del plan, se omite
                    If aPeriodo_materiaDUI >= aPeriodo_carreraPlan Then
                        pertenece_carrera_plan = True
                    End If

                ElseIf CInt(Split(materiaDUI.Ciclo, "-")(0)) >= CInt(Split(carreraPlan.Ciclo, "-")(0)) AndAlso _
                        Not (CInt(Split(materiaDUI.Ciclo, "-")(1)) > CInt(Split(carreraPlanProximo.Ciclo, "-")(0))) Then
                    'si el ciclo de la materia es mayor o igual que el de inicio del plan
                    'pero no mayor que el de vigencia del plan, el registro se toma en cuenta
                    pertenece_carrera_plan = True

                ElseIf carreraPlan.Ciclo = carreraPlanProximo.Ciclo AndAlso _
                        CInt(Split(materiaDUI.Ciclo, "-")(0)) > CInt(Split(carreraPlan.Ciclo, "-")(0)) Then
                    'la materia pertenece al rango mismo rango de ciclos, pero solo si le corresponde uno de sus periodos
                    pertenece_carrera_plan = True
                End If

            Else 'Registro vigente
                'Si se trata de una carrera con grado terminal, entonces la materia pertenece a dicha carrera plan
                Dim grados_terminales() As String = {"L", "T"}
                ' For the last entry the cycle is not checked at all. Grade "L" or "T" accepts
                ' every record; any other grade accepts none.
                If grados_terminales.Contains(carreraPlan.Grado) Then
                    pertenece_carrera_plan = True
                End If

            End If

            'Actualizamos los datos de la materia si pertenece a la actual carrera plan 
            If pertenece_carrera_plan = True Then
                ' Only accepted records take this entry's programme, plan, generation and active
                ' flag. ProcesarInsercionMateria later finds the entry again by programme, plan
                ' and generation.
                materiaDUI.ActualizaCarreraPlan( _
                    carreraPlan.Carrera, carreraPlan.Plan, carreraPlan.Generacion, carreraPlan.Activo)
            End If

            Return pertenece_carrera_plan
        Catch ex As Exception
            ' Any conversion failure lands here. The message makes PrepararRegistrosDUI reject the
            ' whole student.
            errror = ex.Message
            Return False
        End Try
    End Function

#End Region 'Procesar Carrera y Plan

    ''' <summary>
    ''' Actualiza o inserta en la tabla kardex la materia obtenida del DUI en caso de cumplir con las reglas de inserción o actualización
    ''' </summary>
    ''' <param name="claveUnica">Clave única a la que pertenece la materia</param>
    ''' <param name="carreraPlan">Carrera&Plan del alumno al que pertenece la materia</param>
    ''' <param name="materiaKardexDUI">Materia obtenida del DUI</param>
    ''' <param name="registrosKardex">Lista de materias cargadas del RPES</param>
    ''' <remarks></remarks>
    Private Sub ActualizaKardex(claveUnica As String, carreraPlan As CarreraPlan, materiaKardexDUI As RegistroDUI, registrosKardex As List(Of RegistroKardex))
        ' Steps run in order: exam type and attempt, then the grade-derived state, then comparison
        ' with the RPES rows, then the write. Only INSERTAR and ACTUALIZAR write.
        Try

            Dim asistencias As Int16 = 0
            ' Set through ByRef by the attempt calculation; it stays 0 when the calculation fails.
            Dim oportunidad_insertar As Int16 = 0
            Dim clave_tipo_examen_insertar As Int16 = 0
            ' clave_materia is bound to RegresaDatosFaltantes' calificacion parameter. After that
            ' call it holds the DUI final grade, which is what the error text and
            ' Inserta_Kardex_BD receive in that position.
            Dim clave_materia As String = ""
            ' A placeholder only; RegresaDatosFaltantes always overwrites it.
            Dim estado_materia As Char = "X"
            ' error_ from the attempt calculation is checked only after RegresaDatosFaltantes,
            ' which does not set it. A failed calculation therefore still skips the write below.
            Dim error_ As String = ""
            Dim caso_examen_acreditacion As Boolean = False

            'Checamos caso 'examen de acreditacion'
            caso_examen_acreditacion = Valida_Caso_Examen_Acreditacion(materiaKardexDUI.TipoExamen, materiaKardexDUI.Oportunidad)

            'Actualizamos el tipo examen y la oportunidad del kardex de acuerdo al ultimo cambio de plan de estudio activo
            Calculando_Tipo_Examen_Numero_Oportunidad_KARDEX_DUI(claveUnica, carreraPlan, oportunidad_insertar, error_, caso_examen_acreditacion, materiaKardexDUI)

            'Actualizamos los datos del DUI que podrían estar faltando
            RegresaDatosFaltantes(claveUnica, carreraPlan, asistencias, estado_materia, clave_materia, error_, materiaKardexDUI)
            If Not error_ = "" Then
                InsertarDatoDAtagridView(DataGridView1, claveUnica, error_ + " : " + clave_materia)
                Exit Sub
            End If

            'INSERTAR LA MATERIA EN EL KARDEX O ACTUALIZARLA 
            Dim tipoActualizacion As Enumeradores.TIPO_ACTUALIZACION = CompararRegistros(registrosKardex, materiaKardexDUI)

            If tipoActualizacion = Enumeradores.TIPO_ACTUALIZACION.INSERTAR OrElse _
                    tipoActualizacion = Enumeradores.TIPO_ACTUALIZACION.ACTUALIZAR Then
                If Inserta_Kardex_BD(materiaKardexDUI, usuario, oportunidad_insertar, error_, asistencias _
                                     , clave_materia, estado_materia, claveUnica, carreraPlan, caso_examen_acreditacion) = Enumeradores.INSERCION.BIEN Then
                    'mandar imprimir mensaje materia actualizada en kardex
                    ActualizarLabel(lab_actualizadosd, 1)
                    ' lab_actualizadosd counts only successful writes, not every compared record.
                    InsertarDatoDAtagridView(DataGridView1, materiaKardexDUI, error_, "Se actualizó...")
                Else
                    InsertarDatoDAtagridView(DataGridView1, materiaKardexDUI, error_, "Error al insertarlo 1...")
                End If
            Else
                DataGridView1 = InsertarDatoDAtagridView(DataGridView1, materiaKardexDUI, error_, "sin modificación...")
            End If

        Catch ex As Exception
            DataGridView1 = InsertarDatoDAtagridView(DataGridView1, claveUnica, "Error en el proceso...")
        End Try
    End Sub

#Region " IDENTIFICACION Y ELIMINACION DE MATERIAS DUPLICADAS U ERRONEAS DEL KARDEX "
    ''' <summary>
    ''' Verifica e inserta los registros kardex del alumno que coinciden con los datos obtenidos del DUI.
    ''' Si no se encuentran en el DUI, son eliminados.
    ''' Si se encuentran repetidas, se eliminan las de 'menor grado' acorde con respecto a la duplicada en el DUI
    ''' </summary>
    ''' <param name="alumno">Alumno con los datos del historial carrera - plan</param>
    ''' <param name="registrosDUI">Materias pertenecientes al alumno obtenidas desde el DUI</param>
    ''' <param name="registrosKardex">Materias pertenecientes al alumno obtenidas desde el RPES</param>
    ''' <remarks></remarks>
    Private Sub EliminaMateriasRepetidasOErroneas(alumno As Alumno, registrosDUI As List(Of RegistroDUI), ByRef registrosKardex As List(Of RegistroKardex))
        ' One errror covers the whole step. When it is set, every removed record is logged as
        ' "Error al eliminar...".
        Dim errror As String = ""
        Dim materiasEliminadas As New List(Of RegistroKardex)

        'ELIMINAS MATERIAS
        'NOTA: Elimina solo registros duplicados totales con respecto al DUI
        EliminaMateriasAnuladas(alumno, registrosDUI, registrosKardex, materiasEliminadas, errror)

        'Pasamos los materias eliminadas al DataGrid, en caso de no contener al menos una materia
        If materiasEliminadas Is Nothing OrElse materiasEliminadas.Count = 0 Then
            'Si la llamada a la función regresa NOTHING, no hubo resultados
            'mostramos error en datagrid
            If String.IsNullOrEmpty(errror) = False Then
                DataGridView1 = InsertarDatoDAtagridView(DataGridView1, alumno.ClaveUnica, errror)
            End If
        Else
            'Mostramos las materias del DataTable de merias eliminadas          
            For intMateria = 0 To materiasEliminadas.Count - 1

                Dim row As RegistroKardex = materiasEliminadas(intMateria)
                'registraos las materias que fueron eliminadas en el data grid view

                If errror <> "" Then
                    DataGridView1 = InsertarDatoDAtagridView(DataGridView1, row, errror, "Error al eliminar...")
                Else
                    DataGridView1 = InsertarDatoDAtagridView(DataGridView1, row, errror, "Eliminado...")
                End If

                Application.DoEvents()
            Next
        End If

    End Sub

    ''' <summary>
    ''' ELIMINA DE LA TABLA DEL RPES LAS MATERIAS QUE NO EXISTEN 
    ''' EN LA TABLA DE KARDEX DEL DUI.
    ''' </summary>
    ''' <param name="Alumno"></param>
    ''' <param name="registrosDUI"></param>
    ''' <param name="registrosKardex"></param>
    ''' <param name="RegistrosEliminados"></param>
    ''' <param name="errror"></param>
    ''' <remarks></remarks>
    Private Sub EliminaMateriasAnuladas(Alumno As Alumno, registrosDUI As List(Of RegistroDUI), ByRef registrosKardex As List(Of RegistroKardex), ByRef RegistrosEliminados As List(Of RegistroKardex), ByRef errror As String)
        Try

            Dim tipoCorrecto As Boolean = True

            'obtenemos la informacion de las materias del RPES
            registrosKardex = PrepararRegistrosKardex(Alumno, RegistrosEliminados, errror)
            If String.IsNullOrEmpty(errror) = False Then
                ' Returning here leaves registrosKardex as PrepararRegistrosKardex returned it,
                ' which is Nothing after a failure.
                Return
            End If

            ' After each pass, tipoCorrecto holds AgregarATablaEliminadas' answer for the last
            ' unmatched record: False when that record was newly listed. Each newly listed record
            ' is then removed from registrosKardex, so a later pass finds no new unmatched record
            ' and the loop stops. An exception inside RegistroEliminado leaves tipoCorrecto True.
            Do
                'Verificamos que no haya materias duplicadas u erroneas en el kardex
                RegistroEliminado(Alumno, registrosKardex, registrosDUI, RegistrosEliminados, tipoCorrecto, errror)
                Application.DoEvents()

            Loop While tipoCorrecto = False

        Catch ex As Exception
            errror = "Error al válidar..."
        End Try

    End Sub

    ''' <summary>
    ''' Prepara una enumeracion de RegistroKardex para su analisis
    ''' </summary>
    ''' <param name="RegistrosEliminados"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PrepararRegistrosKardex(alumno As Alumno, RegistrosEliminados As List(Of RegistroKardex), ByRef errror As String) As List(Of RegistroKardex)
        Try

            ' EliminaMateriasDuplicadas works on the whole of table 5, so rows it deletes are gone
            ' for every later student read from the same DS_ALUMNOS.
            Dim DT_Kardex As DataTable = DS_ALUMNOS.Tables(5)
            EliminaMateriasDuplicadas(DT_Kardex, RegistrosEliminados, errror)

            ' Read after the duplicates were deleted and accepted, so only surviving rows are
            ' listed.
            Dim RegistrosKardex As List(Of DataRow) = DS_ALUMNOS.Tables(5).Select("clave_unica = '" & alumno.ClaveUnica & "'").ToList()
            Dim listado As New List(Of RegistroKardex)

            If Not String.IsNullOrEmpty(errror) Then
                ' Turns the duplicate-step error into an exception so the catch returns Nothing;
                ' errror keeps the message for the caller.
                Throw New Exception(errror)
            End If

            For Each materia As DataRow In RegistrosKardex
                listado.Add( _
                    New RegistroKardex( _
                        materia("clave_unica"), materia("clave_materia"), materia("clave_ciclo_escolar"), _
                        materia("periodo"), materia("clave_tipo_examen"), materia("estado_materia"), _
                         materia("clave_grupo"), materia("id_modalidad_sd"), materia("activo"), _
                         materia("cve_carrera"), materia("cve_plan_estudios"), materia("generacion"), materia("calificacion"), materia("id_tipo_modalidad")))
            Next
            Return listado
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
   
    ''' <summary>
    ''' Elimina las materias duplicadas (en clave y tipo materia, con misma carrera y plan)
    ''' </summary>
    ''' <param name="DTKardex">Tabla de kardex con los datos de las calificaciones de las materias del RPES</param>
    ''' <param name="RegistrosEliminados">Lista que recibe los registros Kardex de las materias que fueron eliminadas</param>
    ''' <param name="errror">Mensaje de error en caso de haber alguna alteracion</param>
    ''' <remarks></remarks>
    Public Sub EliminaMateriasDuplicadas(ByRef DTKardex As DataTable, ByRef RegistrosEliminados As List(Of RegistroKardex), ByRef errror As String)
        ' Two rows count as duplicates when clave_unica, clave_materia, clave_ciclo_escolar,
        ' periodo, clave_tipo_examen, cve_carrera and cve_plan_estudios are equal. Grade, group
        ' and attempt are ignored. The scan covers every row in the table, not only the current
        ' student's.
        Try

            'Esta lista almacena todas las claves materia repetidas, para no volver a consultar por las mismas
            Dim clavesRepetidas As New List(Of String())

            'Recorre su tabla para verificar que no contenga algun registro duplicado
            '(mismos datos con excepcion de numero de oportunidad y calificacion)
            For Each registroKardexDT As DataRow In DTKardex.Rows
                Dim registroKardex As New RegistroKardex( _
                                        registroKardexDT("clave_unica"), registroKardexDT("clave_materia"), registroKardexDT("clave_ciclo_escolar"), _
                                        registroKardexDT("periodo"), registroKardexDT("clave_tipo_examen"), registroKardexDT("estado_materia"), _
                                        registroKardexDT("clave_grupo"), registroKardexDT("id_modalidad_sd"), registroKardexDT("activo"), _
                                        registroKardexDT("cve_carrera"), registroKardexDT("cve_plan_estudios"), registroKardexDT("generacion"), _
                                        registroKardexDT("calificacion"), registroKardexDT("id_tipo_modalidad"))

                'Verifica si la materia es duplicada dentro del RPES
                If VerificaMateriaDuplicada(registroKardex, clavesRepetidas) = False Then

                    ' Select skips rows already marked Deleted. Take three rows that share the
                    ' seven key fields. The first finds 3 matches, its key is remembered and
                    ' EliminarMateriaKardex is called for it. The second and third are then caught
                    ' by VerificaMateriaDuplicada and only dropped from the table. All three leave
                    ' the table, and EliminarMateriaKardex runs once.
                    Dim existencia() As DataRow = DTKardex.Select(String.Format("clave_unica = '{0}' AND ", registroKardex.ClaveUnica) + _
                                                                  String.Format("clave_materia = '{0}' AND ", registroKardex.ClaveMateria) + _
                                                                  String.Format("clave_ciclo_escolar = '{0}' AND ", registroKardex.Ciclo) + _
                                                                  String.Format("periodo = '{0}' AND ", registroKardex.Periodo) + _
                                                                  String.Format("clave_tipo_examen = '{0}' AND ", registroKardex.TipoExamen) + _
                                                                  String.Format("cve_carrera = '{0}' AND ", registroKardex.Carrera) + _
                                                                  String.Format("cve_plan_estudios = '{0}'", registroKardex.Plan))
                    ' More than one row means the key is duplicated; a key with a single row is
                    ' left alone.
                    If existencia.Length > 1 Then

                        'Agregar a la lista de materias repetidas, para no volver a recuperar su informacion
                        clavesRepetidas.Add( _
                            New String() {registroKardex.ClaveUnica, registroKardex.ClaveMateria, registroKardex.Ciclo, _
                                          registroKardex.Periodo, registroKardex.TipoExamen, registroKardex.Carrera, registroKardex.Plan})

                        'Es duplicada, y, por lo tanto, la eliminamos
                        'eliminamos del RPES
                        EliminarMateriaKardex(registroKardex.ClaveUnica, registroKardex, errror)
                        'agregamos el registro a la tabla de eliminados
                        RegistrosEliminados.Add(registroKardex)
                        'eliminamos el registro del DataSet y el DT 
                        registroKardexDT.Delete()
                    End If
                Else
                    'Ya se cargo antes, y es duplicada, y, por lo tanto, la eliminamos
                    RegistrosEliminados.Add(registroKardex)
                    'eliminamos el registro del DataSet y el DT 
                    registroKardexDT.Delete()

                End If

            Next
            ' Removes the rows marked Deleted above. An exception before this point leaves them
            ' marked.
            DTKardex.AcceptChanges()

        Catch ex As Exception
            errror = "Error: No se pudo validar si existen registros duplicados"
        End Try
    End Sub

    ''' <summary>
    ''' Verifica si una materia se encuentra repetida en la base de datos del Kardex
    ''' </summary>
    ''' <param name="rKardex"></param>
    ''' <param name="clavesRepetidas">Lista de clave unica, clave materia y ciclo-periodo de las materias que se encuentran repetidas</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function VerificaMateriaDuplicada(rKardex As RegistroKardex, clavesRepetidas As List(Of String())) As Object
        ' The field order must match the array added to clavesRepetidas, since SequenceEqual
        ' compares position by position.
        Dim actual() As String = _
            New String() {rKardex.ClaveUnica, rKardex.ClaveMateria, rKardex.Ciclo, rKardex.Periodo, rKardex.TipoExamen, rKardex.Carrera, rKardex.Plan}

        'Verifica si la materia se encuentra repetida
        Dim repetido As Boolean = clavesRepetidas.Any(Function(c) c.SequenceEqual(actual))
        If repetido = False Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Funcion recursiva que verifica si alguna materia del RPES, no se encuentra dentro del kardex del DUI
    ''' </summary>
    ''' <param name="alumno">Alumno con sus datos almacenados del RPES</param>
    ''' <param name="registrosKardex">Colección DataRow de materias del RPES</param>
    ''' <param name="registrosDUI">Colección DataRow de materias de .NET del DUI</param>
    ''' <param name="RegistrosEliminados">Colección que almacena las materias eliminadas</param>
    ''' <param name="tipoCorrecto">boleano que indica que ya no hubo cambios en la recuperación de materias anuladas</param>
    ''' <remarks></remarks>
    Public Sub RegistroEliminado(alumno As Alumno, registrosKardex As List(Of RegistroKardex), registrosDUI As List(Of RegistroDUI), ByRef RegistrosEliminados As List(Of RegistroKardex), _
                                 ByRef tipoCorrecto As Boolean, ByRef errror As String)

        Try
            Dim esta As Boolean
            ' tipoCorrecto starts True and is only overwritten for unmatched records.
            tipoCorrecto = True
            esta = False

            'Recorre los registros del kardex, checando si uno de ellos no coincide con los resultados del DUI
            For Each registro As RegistroKardex In registrosKardex
                ' An RPES record stays only if at least one DUI record matches it field by field
                ' in VerificarExistenciaMateria.
                esta = False
                For Each registroDUI As RegistroDUI In registrosDUI
                    If VerificarExistenciaMateria(alumno, registro, registroDUI) = True Then
                        esta = True
                        Exit For
                    End If
                Next

                If esta = False Then
                    'cuando NO se encuentra el key del kardex en la tabla de kardex_dui: SE requeire iniciar do again el proceso
                    EliminarMateriaKardex(alumno.ClaveUnica, registro, errror)
                    tipoCorrecto = AgregarATablaEliminadas(registro, RegistrosEliminados, errror)

                End If
            Next

            'Inhabilitamos las materias del kardex 
            For Each registro As RegistroKardex In RegistrosEliminados
                ' Removal happens after the scan because a List cannot change while For Each walks
                ' it.
                registrosKardex.Remove(registro)
            Next


        Catch ex As Exception
            errror = "Error: Ocurrió un error al validar los registros"
        End Try
    End Sub

    ''' <summary>
    ''' Verifica si existe una materia del Kardex del DUI dentro de una DataRow del kardex del SII
    ''' </summary>
    ''' <param name="rKardex">Datarow del Kardex del SII</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function VerificarExistenciaMateria(alumno As Alumno, rKardex As RegistroKardex, rDUI As RegistroDUI)
        ' Returns an Object holding True or False. A match needs two things. First, the record's
        ' programme and plan must appear in the student's history. Second, subject, cycle, period,
        ' exam type, state, group, ModalidadSD, programme, plan, active flag and Modalidad must
        ' all be equal; the grade is not compared. The DUI side carries the values set by
        ' VerificarMateriasCarreraPlan and the later recalculations.
        Try

            Dim encontroPlan As Boolean = alumno.CarrerasPlan.Any(Function(x) x.Carrera = rKardex.Carrera AndAlso x.Plan = rKardex.Plan)
            If encontroPlan = False Then
                Return False
            Else
                If rKardex.ClaveMateria <> rDUI.ClaveMateria Then
                    Return False 'no esta la materia por eso se oculta 
                Else
                    If rKardex.Ciclo <> rDUI.Ciclo Then
                        Return False 'no esta la materia por eso se oculta 
                    Else
                        If rKardex.Periodo <> rDUI.Periodo Then
                            Return False 'no esta la materia por eso se oculta 
                        Else
                            If rKardex.TipoExamen <> rDUI.TipoExamen Then
                                Return False 'no esta la materia por eso se oculta 
                            Else
                                If rKardex.EdoMateria <> rDUI.EdoMateria Then
                                    Return False 'no esta la materia por eso se oculta 
                                Else
                                    If rKardex.ClaveGrupo <> rDUI.ClaveGrupo Then
                                        Return False 'no esta la materia por eso se oculta 
                                    Else
                                        If rKardex.ModalidadSD <> rDUI.ModalidadSD Then
                                            Return False 'no esta la materia por eso se oculta 
                                        Else
                                            If rKardex.Carrera <> rDUI.Carrera Then
                                                Return False 'no esta la materia por eso se oculta 
                                            Else
                                                If rKardex.Plan <> rDUI.Plan Then
                                                    Return False 'no esta la materia por eso se oculta 
                                                Else
                                                    If rKardex.Activo <> rDUI.Activo Then
                                                        Return False 'no esta la materia por eso se oculta 
                                                    Else
                                                        If rKardex.Modalidad <> rDUI.Modalidad Then
                                                            Return False 'no esta la materia por eso se oculta 
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            Return True

        Catch ex As Exception
            MessageBox.Show(ex.ToString(), "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' False makes the caller treat the RPES record as missing from the DUI and delete it.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Verifica si se encuentra un registro kardex del RPES dentro de la colección
    ''' </summary>
    ''' <param name="rKardex">Registro Kardex del RPES a verificar</param>
    ''' <param name="registrosEliminados">Lista donde se almacenan las materias eliminadas</param>
    ''' <param name="errror">Descripcion de la excepcion en caso de existir</param>
    ''' <returns>True si el registro ya se encontraba en la colección</returns>
    ''' <remarks></remarks>
    Private Function AgregarATablaEliminadas(rKardex As RegistroKardex, registrosEliminados As List(Of RegistroKardex), ByRef errror As String) As Boolean
        Try

            ' Ten fields are compared; ClaveUnica and Modalidad are not. Two records that differ
            ' only in those count as the same.
            Dim duplicada As Boolean = _
                    registrosEliminados.Any(Function(x) x.ClaveMateria = rKardex.ClaveMateria AndAlso x.Ciclo = rKardex.Ciclo AndAlso x.Periodo = rKardex.Periodo AndAlso _
                                                        x.TipoExamen = rKardex.TipoExamen AndAlso x.EdoMateria = rKardex.EdoMateria AndAlso x.ClaveGrupo = rKardex.ClaveGrupo AndAlso _
                                                        x.ModalidadSD = rKardex.ModalidadSD AndAlso x.Activo = rKardex.Activo AndAlso x.Carrera = rKardex.Carrera AndAlso _
                                                        x.Plan = rKardex.Plan)

            If Not duplicada Then
                registrosEliminados.Add(rKardex)
            End If
            ' True means the record was already listed, which RegistroEliminado takes as "no new
            ' removal" for its loop.
            Return duplicada

        Catch ex As Exception
            errror = ex.ToString()
            ' False on an exception counts as a new removal, so EliminaMateriasAnuladas runs
            ' another pass.
            Return False
        End Try
    End Function


#End Region

    ''' <summary>
    ''' Asigna la nueva clave de plan de acuerdo al registro historico corresppondiente del alumno
    ''' </summary>
    ''' <param name="alumno"></param>
    ''' <param name="registrosDUI"></param>
    ''' <remarks></remarks>
    Private Sub ActualizacionClaveXPlan(alumno As Alumno, registrosDUI As List(Of RegistroDUI))
        'sustituimos la clave del ciclo del alumno por la de su numero de control anterior
        For Each registro In registrosDUI
            ' Reads registro.Carrera and registro.Plan, which VerificarMateriasCarreraPlan must
            ' already have set; table 4 supplies the rest.
            ActualizaClaveMateria(alumno.ClaveUnica, registro.Carrera, registro.Plan, DS_ALUMNOS.Tables(4), registro.ClaveMateria, registro.Modalidad)
            Application.DoEvents()
        Next registro
    End Sub

#End Region 'REALIZAR IMPORTACIÓN

#Region "INSERTAR DATOS DATA GRID VIEW"

    ''' <summary>
    ''' Inserta una nueva fila en el DataGridView. Solo está habilitado para servicios del DUI donde
    ''' no se obtuvieron los datos necesarios para continuar con el proceso
    ''' </summary>
    ''' <param name="dgv">Componente DataGridView a insertar la información</param>
    ''' <param name="clave_unica">Clave única obtenida (alumno o servicio del DUI)</param>
    ''' <param name="estado">Descripcion del estado a insertar, y que indica que no se pudo continuar con el proceso debido a la falta de datos</param>
    ''' <returns>DataGridView ya actualizado. Por cuestiones de rendimiento, se hace un objeto ligero para ser regresado al objeto principal</returns>
    ''' <remarks></remarks>
    Private Function InsertarDatoDAtagridView(dgv As DataGridView, clave_unica As String, estado As String) As DataGridView
        ' Returns the same dgv it was given, so the callers' "DataGridView1 = ..." assignments
        ' leave the field unchanged.
        Dim rowDGV As DataGridViewRow = Nothing

        'Insertamos los datos;
        Dim resultado As New Action(Sub()
                                        rowDGV = dgv.Rows(dgv.Rows.Add())
                                        rowDGV.Cells("colClaveUnica").Value = clave_unica
                                        rowDGV.Cells("colEstado").Value = estado
                                        Dim botonVer As New DataGridViewButtonCell()
                                        rowDGV.Cells("colVer") = botonVer
                                        'Si la descripcion incluye el identificador de error, graficamos las columnas respectivas y colocamos la descripcion del error
                                        If InStr(1, estado, "error", CompareMethod.Text) > 0 Then
                                            rowDGV.DefaultCellStyle.BackColor = Color.Red
                                            rowDGV.Cells("colError").Value = Regex.Replace(estado, "\berror\b:", "", RegexOptions.IgnoreCase)
                                        ElseIf InStr(1, estado, "DUI:", CompareMethod.Text) > 0 Then
                                            rowDGV.DefaultCellStyle.BackColor = Color.Orange
                                            rowDGV.Cells("colError").Value = Regex.Replace(estado, "\bDUI\b:", "", RegexOptions.IgnoreCase)
                                        End If
                                        RecorrerDataGridView(dgv) 'Mueve el foco hasta el final del control DataGridView
                                    End Sub)

        'Si se trata de un thread distinto, llamamos al objeto principal. En caso de ser el mismo, lo llamamos para mantener la seguridad threads
        If dgv.InvokeRequired Then
            ' BeginInvoke returns before the row exists. Posted calls run in order, so rows still
            ' appear in call order.
            dgv.BeginInvoke(resultado)
        Else
            resultado.Invoke()
        End If
        Application.DoEvents()

        'Regresamos el objeto DGV
        Return dgv
    End Function

    ''' <summary>
    ''' Inserta una nueva fila en el DataGridView. Se usa generalmente despues de analizar las materias del DUI contra las del RPES
    ''' </summary>
    ''' <param name="dgv">>Componente DataGridView a insertar la información</param>
    ''' <param name="registro">Registro que representa a la materia del RPES o DUI</param>
    ''' <param name="errorr">Descripcion del error en caso de detectarse</param>
    ''' <param name="estado">Descripcion del estado de la materia</param>
    ''' <returns>DataGridView ya actualizado. Por cuestiones de rendimiento, se hace un objeto ligero para ser regresado al objeto principal</returns>
    ''' <remarks></remarks>
    Private Function InsertarDatoDAtagridView(dgv As DataGridView, registro As IRegistro, errorr As String, estado As String) As DataGridView
        Dim rowDGV As DataGridViewRow = Nothing

        'Insertamos los datos de la materia en cuestión al objeto DataGridView; así como la descripcion del error y estado
        Dim resultado As New Action(Sub()
                                        rowDGV = dgv.Rows(dgv.Rows.Add())
                                        rowDGV.Cells("colClaveUnica").Value = registro.ClaveUnica
                                        rowDGV.Cells("colCiclo").Value = String.Format("{0} ({1})", registro.Ciclo, registro.Periodo)
                                        rowDGV.Cells("colMateria").Value = registro.ClaveMateria
                                        rowDGV.Cells("colEstado").Value = estado
                                        ' colError always receives errorr, so Ver shows it even on
                                        ' rows not painted red; red depends only on estado.
                                        rowDGV.Cells("colError").Value = errorr
                                        Dim botonVer As New DataGridViewButtonCell()
                                        rowDGV.Cells("colVer") = botonVer
                                        'Si la descripcion incluye el identificador de error, graficamos la fila respectiva
                                        If InStr(1, estado, "error", CompareMethod.Text) > 0 Then
                                            rowDGV.DefaultCellStyle.BackColor = Color.Red
                                        End If
                                        RecorrerDataGridView(dgv)
                                    End Sub)

        'Si se trata de un thread distinto, llamamos al objeto principal. En caso de ser el mismo, lo llamamos para mantener la seguridad threads
        If dgv.InvokeRequired Then
            dgv.BeginInvoke(resultado)
        Else
            resultado.Invoke()
        End If
        Application.DoEvents()

        'Regresamos el objeto DGV
        Return dgv
    End Function

    ''' <summary>
    ''' Coloca el focus en la última fila del componente DataGridView para mostrar en pantalla
    ''' la fila actualizada con la descripcion del error (si se omitió un registro)
    ''' </summary>
    ''' <param name="dgv">Control DataGridView a actualizar su foco en pantalla</param>
    ''' <remarks></remarks>
    Private Sub RecorrerDataGridView(dgv As DataGridView)
        ' Auto-scrolls only when the view is within 30 rows of the end, so a user who scrolled
        ' back stays put. With 200 rows and 8 visible, a first visible index of 165 gives 173 >=
        ' 170 and jumps to the last row; 160 gives 168 and does not.
        Dim verifica As Boolean = dgv.DisplayedRowCount(False) + dgv.FirstDisplayedScrollingRowIndex >= (dgv.Rows.Count - 30)
        If verifica = True Then
            dgv.FirstDisplayedScrollingRowIndex = dgv.Rows.Count - 1
        End If
    End Sub
#End Region 'INSERTAR DATOS DATA GRID VIEW

#Region "CONTROLAR PROGRESS BAR' Y LABELS "
    ''' <summary>
    ''' va mostrando una animacion al usuario indicando que estamos realizando todavia el proceso
    ''' </summary>
    ''' <param name="numero"></param>
    ''' <remarks></remarks>
    Private Sub Mostrar_Ocultar_Controles(ByVal numero As Short)
        'PROCESANDO
        If numero = 1 Then

            ' numero 1 means stage 1 is running and 2 means stage 1 is done with stage 2 running.
            ' 3 means cancelled and 4 means finished; any other value changes nothing.
            If lab_p1d.InvokeRequired Then
                lab_p1d.Invoke(New VoidAction(Sub()
                                                  lab_p1d.Visible = True
                                                  lab_p1d.ForeColor = Color.Blue
                                                  lab_p1d.Text = "Procesando..."
                                              End Sub))
            Else
                lab_p1d.Visible = True
                lab_p1d.ForeColor = Color.Blue
                lab_p1d.Text = "Procesando..."
                lab_p1d.Refresh()
            End If

            If progress1.InvokeRequired Then
                progress1.BeginInvoke(New VoidAction(Sub() progress1.Visible = True))
            Else
                progress1.Visible = True
            End If

            ' HECHO
        ElseIf numero = 2 Then
            If lab_p1d.InvokeRequired Then
                lab_p1d.Invoke(New VoidAction(Sub()
                                                  lab_p1d.Visible = True
                                                  lab_p1d.ForeColor = Color.Green
                                                  lab_p1d.Text = "Hecho"
                                              End Sub))
            Else
                lab_p1d.Visible = True
                lab_p1d.ForeColor = Color.Green
                lab_p1d.Text = "Hecho"
                lab_p1d.Refresh()
            End If

            If lab_p2d.InvokeRequired Then
                lab_p2d.Invoke(New VoidAction(Sub()
                                                  lab_p2d.Visible = True
                                                  lab_p2d.ForeColor = Color.Blue
                                                  lab_p2d.Text = "Procesando..."
                                              End Sub))
            Else
                lab_p2d.Visible = True
                lab_p2d.ForeColor = Color.Blue
                lab_p2d.Text = "Procesando..."
                lab_p2d.Refresh()
            End If

            'CANCELANDO
        ElseIf numero = 3 Then
            If lab_p1d.InvokeRequired Then
                lab_p1d.Invoke(New VoidAction(Sub()
                                                  lab_p1d.Visible = False
                                                  lab_p1d.ForeColor = Color.Blue
                                                  lab_p1d.Text = "Procesando..."
                                              End Sub))
            Else
                lab_p1d.Visible = False
                lab_p1d.ForeColor = Color.Blue
                lab_p1d.Text = "Procesando..."
                lab_p1d.Refresh()
            End If

            If lab_p2d.InvokeRequired Then
                lab_p2d.Invoke(New VoidAction(Sub()
                                                  lab_p2d.Visible = False
                                                  lab_p2d.ForeColor = Color.Blue
                                                  lab_p2d.Text = "Procesando..."
                                              End Sub))
            Else
                lab_p2d.Visible = False
                lab_p2d.ForeColor = Color.Blue
                lab_p2d.Text = "Procesando..."
                lab_p2d.Refresh()
            End If

            If progress1.InvokeRequired Then
                progress1.Invoke(New VoidAction(Sub() progress1.Visible = False))
            Else
                progress1.Visible = False
            End If

            If progress2.InvokeRequired Then
                progress2.Invoke(New VoidAction(Sub() progress2.Visible = False))
            Else
                progress2.Visible = False
            End If

            ' State 3 hides Procesar and turns Cancelar into Salir, so a cancelled form cannot
            ' start again.
            If b_iniciar_procesod.InvokeRequired Then
                b_iniciar_procesod.Invoke(New VoidAction(Sub()
                                                             b_iniciar_procesod.Enabled = True
                                                             b_iniciar_procesod.Visible = False
                                                         End Sub))
            Else
                b_iniciar_procesod.Enabled = True
                b_iniciar_procesod.Visible = False
            End If


            If b_cancelard.InvokeRequired Then
                b_cancelard.Invoke(New VoidAction(Sub()
                                                      b_cancelard.Visible = True
                                                      b_cancelard.Text = "Salir"
                                                  End Sub))
            Else
                b_cancelard.Visible = True
                b_cancelard.Text = "Salir"
            End If

            If TableLayoutPanel1.InvokeRequired Then
                TableLayoutPanel1.Invoke(New VoidAction(Sub() TableLayoutPanel1.Visible = True))
            Else
                TableLayoutPanel1.Visible = True
            End If

            If lbEstado.InvokeRequired Then
                lbEstado.Invoke(New VoidAction(Sub()
                                                   lbEstado.Visible = True
                                                   lbEstado.Text = "Proceso cancelado..."
                                                   lbEstado.ForeColor = Color.Red
                                               End Sub))
            Else
                lbEstado.Visible = True
                lbEstado.Text = "Proceso cancelado..."
                lbEstado.ForeColor = Color.Red
            End If

            ' Only the validated and total counters are zeroed; lab_actualizadosd keeps its value.
            If lab_vand.InvokeRequired Then
                lab_vand.Invoke(New VoidAction(Sub() lab_vand.Text = "0"))
            Else
                lab_vand.Text = "0"
                lab_vand.Refresh()
            End If

            If lab_sond.InvokeRequired Then
                lab_sond.Invoke(New VoidAction(Sub() lab_sond.Text = "0"))
            Else
                lab_sond.Text = "0"
                lab_sond.Refresh()
            End If

            'CONCLUIDO
        ElseIf numero = 4 Then

            If lab_p1d.InvokeRequired Then
                lab_p1d.Invoke(New VoidAction(Sub()
                                                  lab_p1d.Visible = True
                                                  lab_p1d.ForeColor = Color.Green
                                                  lab_p1d.Text = "Hecho..."
                                              End Sub))
            Else
                lab_p1d.Visible = True
                lab_p1d.ForeColor = Color.Green
                lab_p1d.Text = "Hecho..."
                lab_p1d.Refresh()
            End If

            If lab_p2d.InvokeRequired Then
                lab_p2d.Invoke(New VoidAction(Sub()
                                                  lab_p2d.Visible = True
                                                  lab_p2d.ForeColor = Color.Green
                                                  lab_p2d.Text = "Hecho..."
                                              End Sub))
            Else
                lab_p2d.Visible = True
                lab_p2d.ForeColor = Color.Green
                lab_p2d.Text = "Hecho.."
                lab_p2d.Refresh()
            End If

            If progress1.InvokeRequired Then
                progress1.Invoke(New VoidAction(Sub() progress1.Visible = False))
            Else
                progress1.Visible = False
            End If

            If progress2.InvokeRequired Then
                progress2.Invoke(New VoidAction(Sub() progress2.Visible = False))
            Else
                progress2.Visible = False
            End If

            If b_cancelard.InvokeRequired Then
                b_cancelard.Invoke(New VoidAction(Sub()
                                                      b_cancelard.Visible = True
                                                      b_cancelard.Text = "Salir"
                                                  End Sub))
            Else
                b_cancelard.Visible = True
                b_cancelard.Text = "Salir"
            End If

            If TableLayoutPanel1.InvokeRequired Then
                TableLayoutPanel1.Invoke(New VoidAction(Sub() TableLayoutPanel1.Visible = True))
            Else
                TableLayoutPanel1.Visible = True
            End If

            If lbEstado.InvokeRequired Then
                lbEstado.Invoke(New VoidAction(Sub()
                                                   lbEstado.Visible = True
                                                   lbEstado.Text = "Proceso Terminado..."
                                                   lbEstado.ForeColor = Color.Blue
                                               End Sub))
            Else
                lbEstado.Visible = True
                lbEstado.Text = "Proceso Terminado..."
                lbEstado.ForeColor = Color.Blue
            End If

            ' Closes an owned form named "RPES" if there is one.
            Cerrar_Dialogo("RPES", "___")


            If b_iniciar_procesod.InvokeRequired Then
                b_iniciar_procesod.Invoke(New VoidAction(Sub() b_iniciar_procesod.Visible = False))
            Else
                b_iniciar_procesod.Visible = False
            End If

            Application.DoEvents()

        End If
    End Sub
#End Region
#Region "BACKGROUND WORKER"


    ''' <summary>
    ''' Runs on a thread-pool thread, which is why every control write below goes through Invoke or
    ''' BeginInvoke.
    ''' </summary>
    Private Sub bw_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        ' Do some time-consuming work on this thread.

        If hiloEspera.CancellationPending Then
            ' CancellationPending is read only here, before any work starts; cancelling mid-run
            ' goes through cancelo.
            e.Cancel = True
        Else
            Try
                'Instanciamos el proceso de importacion. Para ello deberemos
                'hacer uso de la clase Backgroundworker

                'iniciamos programando que muestre la animacion
                Mostrar_Ocultar_Controles(1)

                Application.DoEvents()

                ' Report progress to 'UI' thread
                CType(sender, BackgroundWorker).ReportProgress(1)

                If tipo = Enumeradores.TIPO.TODOS Or tipo = Enumeradores.TIPO.POR_CARRERA Then
                    Timer1.Start()

                    'Recuperamos la informacion de los alumnos que tienen que ser trabajados

                    Dim DT As DataTable = Consulta_Alumnos_Kardex_DUI_BD(carreraSeleccion)

                    'Si hay datos, en la base del servicio web del DUI
                    If DT Is Nothing = False Then
                        ' An empty table gives zero iterations and a normal finish; only Nothing
                        ' is reported as having no data.
                        ProcesarTodosOCarreras(DT, e)

                        Timer1.Stop()
                    Else
                        'Si no hubo datos en la base SQL del servicio web, se marca un error por consola
                        errorHilo = True
                        MessageBox.Show("No hay Datos...", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        CType(sender, BackgroundWorker).ReportProgress(100)
                        ' Setting e.Cancel makes RunWorkerCompleted show the cancelled state.
                        ' errorHilo is only read when the run was not cancelled.
                        e.Cancel = True
                    End If
                Else
                    Dim resultado As Boolean = False

                    resultado = Inicia_Importacion(claveUnica, ciclo, tipo, periodo, tipo)
                    If resultado = False Then
                        ValidarProgressBar()
                        Mostrar_Ocultar_Controles(3)
                        ' So that RunWorkerCompleted keeps the cancelled state.
                        e.Cancel = True
                    End If

                End If

                'Completado.
                CType(sender, BackgroundWorker).ReportProgress(75)

                Application.DoEvents()

            Catch ex As Exception
                errorHilo = True
                MessageBox.Show(ex.Message)
                CType(sender, BackgroundWorker).ReportProgress(100)
                e.Cancel = True
            End Try
        End If

    End Sub

    Private Sub ProcesarTodosOCarreras(ByRef DT As DataTable, ByVal e As DoWorkEventArgs)
        Dim aContador As Long = 0
        MostrarControl(gbTiempo, True, "")
        MostrarControl(gbAlumnos, True, "")
        MostrarControl(lbFinal, True, DT.Rows.Count.ToString)

        For aReg As Long = 0 To DT.Rows.Count - 1
            aContador = aReg + 1
            ' Checked before each student; the student under way stops at its own checks.
            If cancelo Then
                e.Cancel = True
                Exit For
            End If

            If Inicia_Importacion(DT.Rows(aReg)("clave_unica"), "", Enumeradores.TIPO.INDIVIDUAL, "", tipo) = False Then
                ValidarProgressBar()
            End If
            'Actualizamos la posicion del aReg
            MostrarControl(lbTotalNum, True, aContador.ToString)

        Next
    End Sub

    ''' <summary>
    ''' Es invocado desde un hilo secundario/background para ser actualizado por el hilo principal. Utilizado por ProcesarTodosOCarreras
    ''' </summary>
    ''' <param name="control">Control a ser actualizado</param>
    ''' <param name="visible">Visibilidad del control a actualizar la propiedad Visible</param>
    ''' <param name="text">Texto a actualizar la propiedad Text</param>
    ''' <remarks></remarks>
    Private Sub MostrarControl(control As Control, visible As Boolean, text As String)
        ' Types must match exactly. A GroupBox only gets Visible and a Label only gets Text;
        ' subclasses and other controls are left untouched.
        If control.GetType() Is GetType(GroupBox) Then
            If control.InvokeRequired Then
                control.Invoke(New VoidAction(Sub() control.Visible = visible))
            Else
                control.Visible = visible
            End If
        ElseIf control.GetType() Is GetType(Label) Then
            If control.InvokeRequired Then
                control.Invoke(New VoidAction(Sub() control.Text = text))
            Else
                control.Text = text
            End If

        End If
    End Sub

    Private Sub bw_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)

        ' First, handle the case where an exception was thrown.
        If e.Cancelled Then

            ' e.Cancelled reflects the e.Cancel set in bw_DoWork, which covers the batch cancel,
            ' a failed individual import and the errors handled there.
            Mostrar_Ocultar_Controles(3)
            'the worker was canceled
        Else
            'Termina la actualización
            If errorHilo Then
                ' Called with Nothing arguments. On this thread it closes the form only when the
                ' button already reads "Salir".
                b_cancelar_Click(Nothing, Nothing)
            Else 'Si termina correctamente
                Mostrar_Ocultar_Controles(4)
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' CERRAR LA VENTANA DE RPES
    ''' </summary>
    ''' <param name="nombre_form"></param>
    ''' <param name="texto"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Cerrar_Dialogo(ByVal nombre_form As String, ByVal texto As String) As Boolean

        ' Closes the first owned form with that Name and returns False; True means none was found.
        If OwnedForms IsNot Nothing AndAlso OwnedForms.Length > 0 Then
            For i As Short = 0 To OwnedForms.Length - 1
                If OwnedForms(i).Name = nombre_form Then
                    OwnedForms(i).TopMost = False
                    OwnedForms(i).Close()
                    Return False
                End If
            Next
        End If
        Return True

    End Function

    ''' <summary>
    ''' VERIFICA QUE ESTE INTEGRA LA TABLA PARA CONTINUAR CON EL SEGUIMIENTO
    ''' </summary>
    ''' <param name="DT"></param>
    ''' <remarks></remarks>
    Private Sub VerificaIntegridadTabla(ByRef DT As DataTable)
        'recibe una tabla con un ciclo en especifico para buscar los renglones que impiden que por tener informacion erronea 
        'el sii no pueda guardar la informacion al pasarla a sentencias de kardex_insert

        '_______Indicar en el grid los renglones que no se deben procesar
        'Se validan los siguientes datos
        'Cve_materia
        'fecha acta
        Dim Rows_omitidas As New List(Of String), Rows As New List(Of DataRow), Rows_incluidas As New List(Of String)

        ' A student with one incomplete row loses all of their rows, with one grid line per
        ' student. Rows are collected first and removed after the scan because Rows cannot change
        ' during For Each.
        If Not DT Is Nothing Then
            If DT.Rows.Count > 0 Then
                Rows_omitidas = BuscaFilasIncompletas(DT)
                If Rows_omitidas.Count > 0 Then
                    For Each renglon As DataRow In DT.Rows
                        Dim cve_unica As String = renglon("cve_unica")
                        If Rows_omitidas.Contains(cve_unica) Then
                            'agregar al grid mensaje
                            If Not Rows_incluidas.Contains(cve_unica) Then
                                DataGridView1 = InsertarDatoDAtagridView(DataGridView1, cve_unica, "DUI: Datos Incompletos.Verificar con el departamento del DUI...")
                                Rows_incluidas.Add(cve_unica)
                            End If
                            Rows.Add(renglon)
                        End If
                    Next
                    'eliminar las filas
                    For Each cve_unica As DataRow In Rows
                        DT.Rows.Remove(cve_unica)
                    Next cve_unica
                    DT.AcceptChanges()
                    ' The box is owned by a new TopMost form so it shows above this TopMost
                    ' window; that form is disposed once the box is closed.
                    Using propietario As New Form() With {.TopMost = True}
                        MessageBox.Show(propietario, "Se ha detectado que algunos alumnos no tienen toda la información necesaria para completar la importación de sus datos. Por esta razón, serán excluidos del proceso. Por favor, verifique esta información con el departamento del DUI.", "INFORMACIÓN DE ALUMNOS INCOMPLETA", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Using
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' BUSCA FILAS INCOMPLETAS
    ''' </summary>
    ''' <param name="DT"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BuscaFilasIncompletas(ByVal DT As DataTable) As List(Of String)
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' busca las filas que no sirven para poder mostrar un mensaje controlado
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim ClavesOmitir As New List(Of String)

        Dim aTabla As New DataTable
        ' VerificarCamposNulos fills one row per column, with its name in Dato and its AceptaNulos
        ' flag. Each column that does not accept nulls must be non-empty in every row.
        aTabla.Columns.Add("Dato", GetType(String))
        aTabla.Columns.Add("AceptaNulos", GetType(Boolean))
        Try
            'Buscar los campos que aceptan nulos y los que no
            MComun.VerificarCamposNulos(aTabla)

            For Each fila_verificar As DataRow In aTabla.Rows
                If fila_verificar("AceptaNulos") = False Then
                    ' Field(Of String) throws for a non-string column or for a name missing from
                    ' DT. The empty catch then returns the keys found so far.
                    Dim renglones_null = From fila In DT.AsEnumerable() Where String.IsNullOrEmpty(fila.Field(Of String)(fila_verificar.Item("Dato").ToString)) _
                                 Select fila.Field(Of String)("cve_unica")
                    Dim claves As List(Of String) = renglones_null.ToList
                    If claves.Count > 0 Then
                        ' Union keeps each key once.
                        ClavesOmitir = ClavesOmitir.Union(claves).ToList
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
        Return ClavesOmitir

    End Function

#Region "Metodo para obtener los datos necesarios del web service del DUI"

    ''' <summary>
    ''' Realizar conexion al web services del DUI, obteniendo sus calificaciones 
    ''' correspondientes por la clave de alumno en turno
    ''' </summary>
    ''' <param name="clave_unica"></param>
    ''' <param name="carrera"></param>
    ''' <param name="facultad"></param>
    ''' <param name="clave_ciclo_escolar"></param>
    ''' <param name="pruebaDUI"></param>
    ''' <param name="objTipo"></param>
    ''' <param name="omitir_error"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Iniciar_Proceso_Servicio_DUI(ByVal clave_unica As String, ByVal carrera As String, ByVal facultad As String, ByVal clave_ciclo_escolar As String, ByVal pruebaDUI As Boolean, ByVal objTipo As Enumeradores.TIPO, ByRef omitir_error As Boolean) As Boolean

        '''se hace conexion con el servicio web utlizando el componente creado
        Dim DUI_RESPUESTA As New InformacionDUI.ClassDUI
        Dim error_string As String = ""
        Dim err_servicio As String = ""
        ' The student's previous kardex_dui rows are deleted before the service is asked. If that
        ' deletion fails, the method returns False and the caller stops the run.
        Dim Ciclo As String = ""

        'se eliminan los mvtos del kardex_dui que se encontraban cargados con anterioridad para el alumno actual
        If Elimina_Datos_Kardex_DUI_BD(clave_unica, clave_ciclo_escolar, carrera, error_string) = True Then

            Application.DoEvents()

            If clave_ciclo_escolar <> "" Then

                ' The cycle text must hold at least 9 characters: "2018-2019" becomes "18-19".
                ' Shorter text throws, and Inicia_Importacion catches it.
                Ciclo = clave_ciclo_escolar.Substring(0, 9).Substring(2, 2) & "-" & clave_ciclo_escolar.Substring(0, 9).Substring(7, 2)

            End If

            Dim tablas As Dictionary(Of String, List(Of Registro)) = DUI_RESPUESTA.Kardex(facultad, Ciclo, clave_unica, pruebaDUI, error_string, New SqlConnection(sqlconexion))

            Application.DoEvents()

            If tablas Is Nothing Then

                'Aquí se omiten los alumnos que no reportaron datos en la BD del DUI, y a los que se les aplica la importación por carreras y todos.
                ' AJUSTE A IMPORTACION OMITIENDO REGISTROS QUE NO VIENEN CON INFO DEL DUI
                If objTipo <> Enumeradores.TIPO.TODOS And objTipo <> Enumeradores.TIPO.POR_CARRERA Then
                    If error_string <> "" Then
                        err_servicio = "DUI reporta: " & error_string
                    Else
                        err_servicio = "DUI reporta: Ocurrió un Error al consultar Kardex..."
                    End If
                Else
                    omitir_error = True
                    Return True
                End If

            Else

                Try

                    'Verificamos que exista informacion para poder generar la tabla de informacion necesaria
                    'Vamos a pasar la informacion de la tabla kardex obtenida del dui a una fila dentro de una tabla 

                    Dim DT_KARDEX_DUI As New DataTable()

                    'OBTENER COLUMNAS DE LAS TABLAS AL VUELO
                    'obtenermos los datos generales
                    Dim dtColumnas_Kardex_DUI As DataTable = MComun.ObtenerColumnas_Tabla_SQL("Kardex_DUI")
                    Application.DoEvents()
                    'creamos la tabla
                    DT_KARDEX_DUI = CrearTabla("Kardex_DUI", dtColumnas_Kardex_DUI)
                    ' Columns come from the Kardex_DUI table's own schema so that Copiar_DT_SQL
                    ' gets a matching table.
                    For Each tabla In tablas
                        ' Each key's text up to its first comma becomes cve_unica, so "A,B" gives
                        ' "A". A key without a comma makes Substring throw, which the catch turns
                        ' into a False return.
                        Application.DoEvents()
                        For Each dato As Registro In tabla.Value
                            'agregamos los datos a la tabla 
                            InsertaDatosTabla(DT_KARDEX_DUI, dato, tabla.Key.ToString.Substring(0, tabla.Key.ToString.IndexOf(",")))
                            Application.DoEvents()
                        Next
                    Next
                    Application.DoEvents()

                    ' Students with incomplete rows are dropped before the copy.
                    VerificaIntegridadTabla(DT_KARDEX_DUI)
                    Return Copiar_DT_SQL(DT_KARDEX_DUI, 0)

                Catch ex As Exception
                    MessageBox.Show(ex.Message, "error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' Exit Function returns False.
                    Exit Function
                End Try


            End If
        End If
        ' Reached when the kardex_dui deletion failed, or when the service gave no data outside
        ' batch modes.
        Return False

    End Function
    Private Function CrearTabla(ByVal nombre_tabla As String, ByVal DT_Columnas As DataTable) As DataTable
        Dim DT_kardex As New DataTable(nombre_tabla)

        Dim dc_dato As New DataColumn

        For i As Short = 0 To DT_Columnas.Rows.Count - 1
            ' CREAR CADA COLUMNA DE ACUERDO AL TIPO DE DATO QUE LE CORRESPONDE

            dc_dato = New DataColumn(DT_Columnas.Rows(i).Item(0).ToString(), DT_Columnas.Rows(i).ItemArray(1).GetType)
            DT_kardex.Columns.Add(dc_dato)

        Next
        'regresamos la tabla ya creada
        Return DT_kardex
    End Function
    Private Function InsertaDatosTabla(ByVal DT As DataTable, ByVal datos As Registro, ByVal clave_unica As String) As DataTable
        'Insertamos los datos en la tabla 
        Dim nuevoRengl As DataRow = DT.NewRow()
        'DATOS DEL DUI
        nuevoRengl("cve_unica") = clave_unica
        ' DataRow name lookup ignores case, so "Cve_gpo" finds a "cve_gpo" column. A name not in
        ' the schema throws ArgumentException. Columns not set here stay DBNull.
        nuevoRengl("cve_mat") = datos.Cve_mat
        nuevoRengl("Cve_gpo") = datos.Cve_gpo
        nuevoRengl("Cic_esc") = datos.Cic_esc
        nuevoRengl("Per_imp") = datos.Per_imp
        nuevoRengl("Calif_fin") = datos.Calif_fin
        nuevoRengl("Tipo_exam") = datos.Tipo_exam
        nuevoRengl("Cve_salon") = datos.Cve_salon
        nuevoRengl("Edo_mat") = datos.Edo_mat
        nuevoRengl("Fecha_acta") = datos.Fecha_acta
        nuevoRengl("Num_acta") = datos.Num_acta
        nuevoRengl("Oportunid") = datos.Oportunid
        nuevoRengl("Rpe_sinod") = datos.Rpe_sinod

        DT.Rows.Add(nuevoRengl)
        Return DT
    End Function

#End Region

#Region "METODOS PARA CONTROLAR LOS PROGRESS BAR Y LABELS DE AVANCES Y ERRORES"

    ''' <summary>
    ''' Indica en el Form principal que hubo errores pero que se continua con la importación
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ValidarProgressBar()

        ' Only stages whose spinner is showing are marked incomplete.
        If progress1.Visible Then
            If lab_p1d.InvokeRequired Then
                lab_p1d.Invoke(New VoidAction(Sub()
                                                  lab_p1d.ForeColor = Color.Red
                                                  lab_p1d.Text = "incompleto... "
                                              End Sub))
            Else
                lab_p1d.ForeColor = Color.Red
                lab_p1d.Text = "incompleto... "
            End If
        End If

        If progress2.Visible Then
            If lab_p2d.InvokeRequired Then
                lab_p2d.BeginInvoke(New VoidAction(Sub()
                                                       lab_p2d.ForeColor = Color.Red
                                                       lab_p2d.Text = "incompleto... "
                                                   End Sub))
            Else
                lab_p2d.ForeColor = Color.Red
                lab_p2d.Text = "incompleto... "
            End If
            Application.DoEvents()
        End If

    End Sub

    ''' <summary>
    ''' determinar si hay que pedir al usuario que ingrese pos estado materia o calificacion
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function RegresaDatosFaltantes(ByVal cve_unica As String, ByVal carreraPlan As CarreraPlan, _
                                           ByRef asistencias As Int16, ByRef estado_materia As Char, _
                                           ByRef calificacion As String, ByRef error_ As String, ByVal materiaKardexDUI As RegistroDUI) As Boolean
        ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' DATOS A OBTENER 
        ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'clave_materia, estado_materia, calificacion y cal_fin, asistencias,fecha_reg, usuario, entidad_reg
        Dim resultado As Boolean = False

        estado_materia = materiaKardexDUI.EdoMateria.Trim()
        calificacion = materiaKardexDUI.CalificacionFinal
        If cancelo Then 'cancela la operacion 
            Return False
        End If

        ' The state from the DUI is replaced by one derived from the grade; the DUI value survives
        ' only when cancelo is already set.
        estado_materia = Regresa_Estado_Materia(calificacion.Trim(), facultad)


        asistencias = materiaKardexDUI.Asistencia

        ' Always False; callers ignore it.
        Return resultado

    End Function

    ''' <summary>
    ''' inicializa los progress y valores VAND SAND
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Inicializa_Controles()
        'inicializar datos para siguiente ciclo
        If progress1.InvokeRequired Then
            progress1.Invoke(New VoidAction(Sub() progress1.Visible = False))
        Else
            progress1.Visible = False
        End If

        If lab_p1d.InvokeRequired Then
            lab_p1d.BeginInvoke(New VoidAction(Sub()
                                                   lab_p1d.Text = "Hecho"
                                                   lab_p1d.ForeColor = Color.Green
                                               End Sub))
        Else
            lab_p1d.Text = "Hecho"
            lab_p1d.ForeColor = Color.Green
        End If

        If progress2.InvokeRequired Then
            progress2.BeginInvoke(New VoidAction(Sub() progress2.Visible = True))
        Else
            progress2.Visible = True
        End If

        If lab_p2d.InvokeRequired Then
            lab_p2d.BeginInvoke(New VoidAction(Sub()
                                                   lab_p2d.Text = "Procesando..."
                                                   lab_p2d.ForeColor = Color.Blue
                                                   lab_p2d.Visible = True
                                               End Sub))
        Else
            lab_p2d.Text = "Procesando..."
            lab_p2d.ForeColor = Color.Blue
            lab_p2d.Visible = True
        End If

    End Sub
#End Region

#Region "CALCULAR TIPO EXAMEN Y NÚMERO DE OPORTUNIDAD INSERTAR KARDEX DUI"

    ''' <summary>
    ''' calcula si la materia es ordinario, extraordinario o de titulo o Acreditación o especial, ademas de la 
    ''' oportunidad en la que se quedara el alumno, dependiendo de lo que ya este integrado en el KARDEX
    ''' </summary>
    ''' <param name="cve_unica"></param>
    ''' <param name="carreraPlan"></param>
    ''' <param name="error_"></param>
    ''' <param name="caso_examen_acreditacion" ></param>
    ''' <param name="materiaKardexDUI"></param>
    ''' <param name="oportunidad_insertar"></param>
    ''' <returns>
    ''' Regresa la oportunidad en que va a quedar, y clave_tipo_examen que puede cambiar dependiendo del calculo de la oportunidad
    ''' </returns>
    ''' <remarks></remarks>
    Private Function Calculando_Tipo_Examen_Numero_Oportunidad_KARDEX_DUI(ByVal cve_unica As String, _
                                                                          ByVal carreraPlan As CarreraPlan, _
                                                                          ByRef oportunidad_insertar As Int16, _
                                                                          ByRef error_ As String, _
                                                                          ByVal caso_examen_acreditacion As Boolean, _
                                                                          ByVal materiaKardexDUI As RegistroDUI) As Boolean

        'si es un examen de acreditación los tipos de examen 1: ORDINARIO, 2: EXTRAORDINARIO, 3: TITULO, 9: ESPECIAL
        Dim resultado As Boolean = False
        resultado = Calcular_Numero_Oportunidad_V2(cve_unica, materiaKardexDUI.ClaveMateria, materiaKardexDUI.Ciclo, materiaKardexDUI.Periodo, _
                                            materiaKardexDUI.TipoExamen, carreraPlan.Carrera, carreraPlan.Plan, oportunidad_insertar, _
                                            parcialesxmateria, carreraPlan.Generacion, error_, caso_examen_acreditacion)
        If cancelo Then 'cancela la operacion regresa la materia que todavia no calculaba su estado
            Return False
        End If
        Return resultado
    End Function

    Private Function Calcular_Numero_Oportunidad_V2(ByVal clave_unica As String, ByVal clave_materia As String, _
                                                  ByVal ciclo As String, ByVal periodo As String, _
                                                  ByRef clave_tipo_examen As Int16, ByVal carrera As String, _
                                                  ByVal plan As Int16, ByRef oportunidad_insertar As Int16, _
                                                  ByVal parcialesxmateria As Int16, ByVal generacion As Int16, _
                                                  ByRef error_ As String, ByVal caso_examen_acreditacion As Boolean) As Boolean

        Dim Cve_unica_como_Cadena As String = ""
        ' Reset so that a failed calculation leaves 0.
        oportunidad_insertar = 0
        Dim Clase_No_Oportunidad As New Calcular_No_Oportunidad.CCalcularNoOportunidad(clave_unica, _
                                                                                    clave_materia, ciclo, _
                                                                                    periodo, sqlconexion, _
                                                                                    carrera, plan, parcialesxmateria, generacion)
        ' clave_tipo_examen is passed on ByRef, so any change made by Calcula_Oportunidad_DUI_V2
        ' reaches the caller's record.
        Dim Resultado As Boolean = Clase_No_Oportunidad.Calcula_Oportunidad_DUI_V2(Cve_unica_como_Cadena, oportunidad_insertar, "", clave_tipo_examen, caso_examen_acreditacion)
        Clase_No_Oportunidad = Nothing 'Destruye el objeto 

        If Not Resultado Then
            ' The message is the same whatever made the calculation fail.
            error_ = "Error en la calificación capturada..."
        End If
        Return Resultado
    End Function

#End Region

#Region "CONTROLES DE LA INTERFAZ GRÁFICA"


    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        reloj += 1
        Dim ts As TimeSpan = TimeSpan.FromSeconds(reloj)
        If lbTiempoTrasncurrido.InvokeRequired Then
            lbTiempoTrasncurrido.BeginInvoke(New VoidAction(Sub() lbTiempoTrasncurrido.Text = ts.ToString))
        Else
            lbTiempoTrasncurrido.Text = ts.ToString
        End If

    End Sub

    Private Sub b_iniciar_proceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles b_iniciar_procesod.Click
        'PROGRAMAR BOTON DE INICIAR IIMPORTACIÓN
        'ejecutar codigo de importar calificaciones

        'Ejecuta el hilo de transmision en Tercer plano
        If hiloEspera.IsBusy <> True Then
            hiloEspera.RunWorkerAsync()
        End If

    End Sub

    Private Sub b_iniciar_proceso_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles b_iniciar_procesod.MouseLeave

        CType(sender, Button).ForeColor = Color.Blue
        CType(sender, Button).BackColor = Color.White

    End Sub

    Private Sub b_iniciar_proceso_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles b_iniciar_procesod.MouseMove

        CType(sender, Button).ForeColor = Color.White
        CType(sender, Button).BackColor = Color.Blue

    End Sub

    Private Sub b_cancelar_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles b_cancelard.MouseLeave

        CType(sender, Button).ForeColor = Color.Red
        CType(sender, Button).BackColor = Color.White

    End Sub

    Private Sub b_cancelar_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles b_cancelard.MouseMove

        CType(sender, Button).ForeColor = Color.White
        CType(sender, Button).BackColor = Color.Red

    End Sub

    Private Sub b_cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles b_cancelard.Click
        ' From another thread only cancelo is set, and only when the button already reads "Salir".
        If b_cancelard.InvokeRequired Then
            Me.b_cancelard.Invoke(New VoidAction(Sub()
                                                     If Me.b_cancelard.Text = "Salir" Then Me.cancelo = True
                                                 End Sub))
        Else
            ' Si el poder da clic en salir, cerrara el programa
            If Me.b_cancelard.Text = "Salir" Then
                'IMPORTACION CANCELADA
                Application.DoEvents()
                Me.cancelo = True
                ' ExitThread ends the UI thread's message loop and closes every form on it, not
                ' only this one.
                Application.ExitThread()
                Me.Close()
            Else
                Me.cancelo = True
            End If
        End If

        ' Any click after a cancel applies state 3 again.
        If cancelo = True Then
            Mostrar_Ocultar_Controles(3)
        End If
    End Sub


    ''' <summary>
    ''' Al dar clic en el boton de la columna Ver.. se desplega un mensaje con el error que se omitio
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MuestraDetallesDeError(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
        ' RowIndex -1 is the header row.
        If e.ColumnIndex = DataGridView1.Columns("colVer").Index AndAlso e.RowIndex <> -1 Then
            ' An empty or missing error text means the row carries no error message.
            If String.IsNullOrEmpty(DataGridView1.Rows(e.RowIndex).Cells("colError").Value) = True Then
                MessageBox.Show("El proceso concluyó sin errores.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show(DataGridView1.Rows(e.RowIndex).Cells("colError").Value.ToString, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If
    End Sub

#End Region

End Class
