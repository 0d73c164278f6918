''' <summary>
''' The data the kardex tests write: students and their career history, English subjects, terms,
''' teachers, kardex rows and the DUI's records.
''' </summary>
Friend Module Escenario

    ''' <summary>The English subjects of the scenarios (facultad's English key is 'ING').</summary>
    Public ReadOnly MATERIAS_INGLES() As Integer = {5001, 5002, 5003, 5004}

    ''' <summary>
    ''' Empties the database and writes the catalogues: careers ARQ and MED (licenciatura), the
    ''' English subjects, a subject of ARQ, the given terms and teacher 1234.
    ''' </summary>
    Public Sub Catalogos(ParamArray ciclos() As String)
        Bd.Limpiar()
        Bd.Ejecutar("INSERT INTO Carreras (clave_carrera, Nombrecarrera, grado) VALUES ('ARQ', 'Arquitectura', 'L'), ('MED', 'Medicina', 'L')")
        For Each materia As Integer In MATERIAS_INGLES
            Bd.Ejecutar("INSERT INTO Materias (clave_materia, nombre, clave_carrera_materia) VALUES (@p0, @p1, 'ING')", materia, "Inglés " & materia)
        Next
        Bd.Ejecutar("INSERT INTO Materias (clave_materia, nombre, clave_carrera_materia) VALUES (7001, 'Dibujo', 'ARQ')")
        For Each ciclo As String In ciclos
            Bd.Ejecutar("INSERT INTO Ciclos_escolares (clave_ciclo_escolar) VALUES (@p0)", ciclo)
        Next
        Bd.Ejecutar("INSERT INTO Profesores (rpe_profesor, nombre) VALUES (1234, 'Profesora de inglés')")
    End Sub

    ''' <summary>A student with one entry of career history starting in 2020-2021 S1.</summary>
    Public Sub Alumno(ByVal clave As Integer, ByVal carrera As String, Optional ByVal activo As Integer = 1)
        Bd.Ejecutar("INSERT INTO Alumnos (clave_unica, nombre, apellido_paterno, apellido_materno) VALUES (@p0, 'Ana', 'Ruiz', 'Paz')", clave)
        Historial(clave, carrera, 2010, "2020-2021", activo)
    End Sub

    ''' <summary>An entry of a student's career history, starting in S1 of the cycle.</summary>
    Public Sub Historial(ByVal clave As Integer, ByVal carrera As String, ByVal plan As Integer, ByVal ciclo As String, ByVal activo As Integer)
        Bd.Ejecutar("INSERT INTO Alumnos_Carreras (clave_unica, clave_carrera, clave_plan_estudios, generacion, ciclo, periodo, tipo_ingreso, activo) " &
                    "VALUES (@p0, @p1, @p2, 2020, @p3, 'S1', 'N', @p4)", clave, carrera, plan, ciclo, activo)
    End Sub

    ''' <summary>A record of the DUI: cycle as "YYYY-YYYY", sent to the DUI as "YY-YY".</summary>
    Public Sub Dui(ByVal clave As Integer, ByVal materia As Integer, ByVal ciclo As String, ByVal periodo As String,
                   ByVal calificacion As String, ByVal estado As String, Optional ByVal rpe As String = "1234")
        Bd.Ejecutar("INSERT INTO dui_kardex (cve_unica, nombre, cve_mat, cve_gpo, cic_esc, per_imp, calif_fin, tipo_exam, cve_salon, edo_mat, " &
                    "fecha_acta, num_acta, oportunid, rpe_sinod) VALUES (@p0, 'Ana Ruiz Paz', @p1, '01', @p2, @p3, @p4, 'OR', 'A1', @p5, " &
                    "'2024-12-10', 'AC1', '1', @p6)",
                    clave, materia.ToString(), ciclo.Substring(2, 2) & "-" & ciclo.Substring(7, 2), periodo, calificacion, estado, rpe)
    End Sub

    ''' <summary>A kardex row as an earlier import of the DUI stored it.</summary>
    Public Sub Kardex(ByVal clave As Integer, ByVal materia As Integer, ByVal ciclo As String, ByVal periodo As String,
                      ByVal calificacion As String, ByVal estado As String, Optional ByVal carrera As String = "ARQ")
        Bd.Ejecutar("INSERT INTO Kardex (clave_unica, clave_materia, clave_ciclo_escolar, periodo, clave_tipo_examen, estado_materia, clave_grupo, " &
                    "id_modalidad_sd, activo, cve_carrera, cve_plan_estudios, generacion, calificacion, id_tipo_modalidad, num_oportunidad) " &
                    "VALUES (@p0, @p1, @p2, @p3, 1, @p4, '01', 1, 1, @p5, 2010, 2020, @p6, 4, 1)",
                    clave, materia, ciclo, periodo, estado, carrera, calificacion)
    End Sub

    ''' <summary>A student's kardex as "subject cycle period grade state attempt plan rpe" lines.</summary>
    Public Function KardexDe(ByVal clave As Integer) As String()
        Return Bd.Consultar("SELECT clave_materia, clave_ciclo_escolar, periodo, calificacion, estado_materia, num_oportunidad, cve_plan_estudios, " &
                            "rpe_profesor FROM Kardex WHERE clave_unica = @p0 ORDER BY clave_materia, clave_ciclo_escolar, periodo, cve_plan_estudios", clave).
            AsEnumerable().Select(Function(r) $"{r(0)} {r(1)} {r(2)} {r(3)} {r(4)} {r(5)} {r(6)} {r(7)}").ToArray()
    End Function

    ''' <summary>
    ''' Opens the selection window, chooses a mode with its option, presses Continuar, then
    ''' Procesar, and waits until the import's worker has ended with the window reporting the
    ''' state given (finished unless told). The window stays open.
    ''' </summary>
    Public Function Importar(ByVal p As Pantalla, ByVal elegir As Action(Of FSeleccionaIndividual_Todos),
                             Optional ByVal estado As String = "Proceso Terminado...") As Importar_DUI_Service
        Dim seleccion As FSeleccionaIndividual_Todos = CType(p.Ventana, FSeleccionaIndividual_Todos)
        p.Hacer(Sub() elegir(seleccion))
        p.Pulsar(seleccion.b_continuar)
        Dim importacion As Importar_DUI_Service = p.Esperar(Of Importar_DUI_Service)()
        Dim trabajador As ComponentModel.BackgroundWorker = CType(GetType(Importar_DUI_Service).GetField("hiloEspera",
            Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(importacion), ComponentModel.BackgroundWorker)
        p.Pulsar(importacion.b_iniciar_procesod)
        p.Esperar(Function() importacion.lbEstado.Text = estado AndAlso Not trabajador.IsBusy)
        Return importacion
    End Function

    ''' <summary>The import's log: "clave subject state" for every grid row.</summary>
    Public Function Bitacora(ByVal p As Pantalla, ByVal importacion As Importar_DUI_Service) As String()
        Return p.Leer(Function() importacion.DataGridView1.Rows.Cast(Of DataGridViewRow)().
                          Select(Function(r) $"{r.Cells("colClaveUnica").Value} {r.Cells("colMateria").Value} {r.Cells("colEstado").Value}").ToArray())
    End Function

    ''' <summary>Opens the selection window as the administration program does.</summary>
    Public Function Seleccion() As Pantalla
        Return New Pantalla(Function() New FSeleccionaIndividual_Todos(Bd.Conexion, "prueba", "1", False))
    End Function

End Module
