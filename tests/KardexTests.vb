''' <summary>
''' The kardex import in its four modes, from the selection window as the administration program
''' opens it, and the checks it makes on the way.
''' </summary>
Public Class KardexTests

    ''' <summary>
    ''' This touches the selection controls directly, so callers hand it to Escenario.Importar or
    ''' run it through Hacer.
    ''' </summary>
    Private Shared Sub PorAlumno(ByVal f As FSeleccionaIndividual_Todos, ByVal clave As String)
        f.rb_individual.Checked = True
        f.tbClaveUnica.Text = clave
    End Sub

    ''' <summary>Salir closes the import; no message box may have come up on the way.</summary>
    Private Shared Sub Salir(ByVal p As Pantalla, ByVal importacion As Importar_DUI_Service)
        ' Any box that came up would fail here, so tests expecting one check and clear Mensajes
        ' first. After a run the cancel button reads Salir, so pressing it closes the window, and
        ' the wait ends only once the window is disposed.
        Assert.Empty(p.Mensajes)
        p.Pulsar(importacion.b_cancelard)
        p.EsperarDesecho(importacion)
    End Sub

    <Fact>
    Public Sub Por_alumno_inserta_actualiza_y_elimina_segun_el_DUI_y_repetido_no_modifica()
        Escenario.Catalogos("2023-2024", "2024-2025")
        Escenario.Alumno(123456, "ARQ")
        Escenario.Dui(123456, 5001, "2024-2025", "S1", "8", "A")
        Escenario.Dui(123456, 5002, "2024-2025", "S1", "9", "A")
        Escenario.Dui(123456, 5003, "2024-2025", "S2", "5", "R")
        Escenario.Kardex(123456, 5002, "2024-2025", "S1", "7", "A")
        Escenario.Kardex(123456, 5004, "2023-2024", "S2", "8", "A")
        Escenario.Kardex(123456, 7001, "2023-2024", "S2", "9", "A")

        Using p As Pantalla = Escenario.Seleccion()
            Dim importacion As Importar_DUI_Service = Escenario.Importar(p, Sub(f) PorAlumno(f, "123456"))
            ' Traced: 5001 is missing from the kardex and is added; 5002 has 7 where the DUI has 9
            ' and is updated; 5003 is added as R. 5004, in the kardex but not in the DUI, is
            ' deleted, while 7001 of the same term is expected to stay.
            Assert.Equal({"123456 5004 Eliminado...", "123456 5001 Se actualizó...", "123456 5002 Se actualizó...", "123456 5003 Se actualizó..."},
                         Escenario.Bitacora(p, importacion))
            ' The title carries the student's name, and the three counters read 3, one per DUI
            ' record, all of them changed.
            Assert.Equal({"  Alumno: Ana Ruiz Paz", "3", "3", "3"},
                         p.Leer(Function() {importacion.lab_titulo.Text, importacion.lab_vand.Text, importacion.lab_sond.Text, importacion.lab_actualizadosd.Text}))
            Salir(p, importacion)
        End Using
        ' The three DUI records are in the kardex with their DUI grades, and 7001 stays as it was.
        Assert.Equal({"5001 2024-2025 S1 8 A 1 2010 1234", "5002 2024-2025 S1 9 A 1 2010 1234", "5003 2024-2025 S2 5 R 1 2010 1234",
                      "7001 2023-2024 S2 9 A 1 2010 "}, Escenario.KardexDe(123456))

        Using p As Pantalla = Escenario.Seleccion()
            Dim importacion As Importar_DUI_Service = Escenario.Importar(p, Sub(f) PorAlumno(f, "123456"))
            ' Running again on the same data finds each record equal in the kardex, so nothing is
            ' written and the updated counter reads 0.
            Assert.Equal({"123456 5001 sin modificación...", "123456 5002 sin modificación...", "123456 5003 sin modificación..."},
                         Escenario.Bitacora(p, importacion))
            Assert.Equal("0", p.Leer(Function() importacion.lab_actualizadosd.Text))
            Salir(p, importacion)
        End Using
        ' The three imported records plus 7001 mean the second run neither added nor removed a
        ' row.
        Assert.Equal(4, Escenario.KardexDe(123456).Length)
    End Sub

    <Fact>
    Public Sub Por_semestre_importa_el_periodo_de_cada_alumno_y_elimina_sus_duplicados()
        Using p As Pantalla = Escenario.Seleccion()
            Dim f As FSeleccionaIndividual_Todos = CType(p.Ventana, FSeleccionaIndividual_Todos)
            ' Checking this mode fills cbOpciones with terms. The first one offered sets the
            ' scenario's term and period, so the data follow whatever the window offers.
            p.Hacer(Sub() f.rb_XSemestre.Checked = True)
            Dim termino As String = p.Leer(Function() CStr(f.cbOpciones.Items(0)))
            ' Characters 0 to 8 are the nine-character term, as in 2024-2025, and 11 to 12 are the
            ' two-character period, as in S1.
            Dim ciclo As String = termino.Substring(0, 9), periodo As String = termino.Substring(11, 2)
            Escenario.Catalogos("2023-2024", ciclo)
            Escenario.Alumno(123456, "ARQ")
            Escenario.Alumno(234567, "ARQ")
            Escenario.Dui(123456, 5001, ciclo, periodo, "8", "A")
            Escenario.Dui(123456, 5002, ciclo, periodo, "6", "A")
            Escenario.Dui(234567, 5001, ciclo, periodo, "9", "A")
            Escenario.Dui(234567, 5002, "2023-2024", "S2", "7", "A")
            ' Two identical rows of a subject of the term, and a subject of another term.
            Escenario.Kardex(234567, 5001, ciclo, periodo, "6", "A")
            Escenario.Kardex(234567, 5001, ciclo, periodo, "6", "A")
            Escenario.Kardex(234567, 5003, "2023-2024", "S2", "8", "A")

            ' Index 0 picks the term read above.
            Dim importacion As Importar_DUI_Service = Escenario.Importar(p, Sub(s) s.cbOpciones.SelectedIndex = 0)
            ' The lines are sorted, so the check does not depend on the order they are logged.
            ' 123456's 5002 is logged both as Alumno ya verificado and as updated. Both duplicates
            ' of 234567 are deleted before 5001 is written again with the DUI grade 9.
            Assert.Equal({"123456 5001 Se actualizó...", "123456 5002 Alumno ya verificado...", "123456 5002 Se actualizó...",
                          "234567 5001 Eliminado...", "234567 5001 Eliminado...", "234567 5001 Se actualizó..."},
                         Escenario.Bitacora(p, importacion).OrderBy(Function(l) l))
            Salir(p, importacion)
            Assert.Equal({$"5001 {ciclo} {periodo} 8 A 1 2010 1234", $"5002 {ciclo} {periodo} 6 A 1 2010 1234"}, Escenario.KardexDe(123456))
            ' 234567's 5002 of 2023-2024 is not imported, since it lies outside the chosen term,
            ' and 5003 of that term stays.
            Assert.Equal({$"5001 {ciclo} {periodo} 9 A 1 2010 1234", "5003 2023-2024 S2 8 A 1 2010 "}, Escenario.KardexDe(234567))
        End Using
    End Sub

    ''' <summary>Students 123456 and 234567 of ARQ and 345678 of MED; the DUI has nothing of 234567.</summary>
    Private Shared Sub TresAlumnos()
        Escenario.Catalogos("2024-2025")
        Escenario.Alumno(123456, "ARQ")
        Escenario.Alumno(234567, "ARQ")
        Escenario.Alumno(345678, "MED")
        Escenario.Dui(123456, 5001, "2024-2025", "S1", "8", "A")
        Escenario.Dui(345678, 5002, "2024-2025", "S1", "9", "A")
    End Sub

    <Fact>
    Public Sub Todos_procesa_cada_alumno_y_salta_al_que_el_DUI_no_tiene()
        TresAlumnos()
        Using p As Pantalla = Escenario.Seleccion()
            Dim importacion As Importar_DUI_Service = Escenario.Importar(p, Sub(f) f.rb_todos.Checked = True)
            ' 234567 has no DUI records and gets no line in the log, yet both counters include all
            ' three students.
            Assert.Equal({"123456 5001 Se actualizó...", "345678 5002 Se actualizó..."}, Escenario.Bitacora(p, importacion))
            Assert.Equal({"3", "3"}, p.Leer(Function() {importacion.lbTotalNum.Text, importacion.lbFinal.Text}))
            Salir(p, importacion)
        End Using
        Assert.Single(Escenario.KardexDe(123456))
        Assert.Single(Escenario.KardexDe(345678))
    End Sub

    <Fact>
    Public Sub Por_carrera_procesa_solo_los_alumnos_de_la_carrera()
        TresAlumnos()
        Using p As Pantalla = Escenario.Seleccion()
            Dim importacion As Importar_DUI_Service = Escenario.Importar(p, Sub(f)
                                                                               ' ARQ covers 123456 and 234567, so the counters read
                                                                               ' 2, and 345678 of MED gets nothing.
                                                                               f.rb_XCarrera.Checked = True
                                                                               f.cbOpciones.SelectedItem = "ARQ - Arquitectura"
                                                                           End Sub)
            Assert.Equal({"123456 5001 Se actualizó..."}, Escenario.Bitacora(p, importacion))
            Assert.Equal({"2", "2"}, p.Leer(Function() {importacion.lbTotalNum.Text, importacion.lbFinal.Text}))
            Salir(p, importacion)
        End Using
        Assert.Single(Escenario.KardexDe(123456))
        Assert.Empty(Escenario.KardexDe(345678))
    End Sub

    <Fact>
    Public Sub Un_ciclo_sin_registrar_detiene_la_importacion_y_un_RPE_desconocido_queda_en_cero()
        Escenario.Catalogos("2024-2025")
        Escenario.Alumno(123456, "ARQ")
        ' 5001's teacher 9999 is not registered.
        Escenario.Dui(123456, 5001, "2024-2025", "S1", "8", "A", "9999")
        Escenario.Dui(123456, 5002, "2019-2020", "S1", "7", "A")

        Using p As Pantalla = Escenario.Seleccion()
            ' The import that stopped ends as cancelled, not as finished.
            Dim importacion As Importar_DUI_Service = Escenario.Importar(p, Sub(f) PorAlumno(f, "123456"), "Proceso cancelado...")
            ' The DUI's 2019-2020 is not in the catalogs, so a single message names it and nothing
            ' is written, not even 5001, whose term is registered.
            Assert.Contains("Es necesario registrar los siguientes ciclos escolares: " & vbCrLf & vbCrLf & "2019-2020", p.Mensajes.Single())
            p.Mensajes.Clear()
            Salir(p, importacion)
        End Using
        Assert.Empty(Escenario.KardexDe(123456))

        ' Once the term is registered, the same import goes through: 5001 is stored with teacher 0
        ' for the unknown RPE 9999, and no box comes up about it.
        Bd.Ejecutar("INSERT INTO Ciclos_escolares (clave_ciclo_escolar) VALUES ('2019-2020')")
        Using p As Pantalla = Escenario.Seleccion()
            Salir(p, Escenario.Importar(p, Sub(f) PorAlumno(f, "123456")))
        End Using
        Assert.Equal({"5001 2024-2025 S1 8 A 1 2010 0", "5002 2019-2020 S1 7 A 1 2010 1234"}, Escenario.KardexDe(123456))
    End Sub

    <Fact>
    Public Sub Un_alumno_sin_carrera_activa_se_reporta_y_Ver_muestra_su_error()
        Escenario.Catalogos("2024-2025")
        Escenario.Alumno(123456, "ARQ", activo:=0)
        Escenario.Dui(123456, 5001, "2024-2025", "S1", "8", "A")
        Escenario.Kardex(123456, 5002, "2023-2024", "S2", "8", "A")

        Using p As Pantalla = Escenario.Seleccion()
            Dim importacion As Importar_DUI_Service = Escenario.Importar(p, Sub(f) PorAlumno(f, "123456"))
            ' The log line names no subject and the row is painted red; the DUI record is not
            ' written and the older kardex row stays.
            Assert.Equal({"123456  Error: Sin carrera activa"}, Escenario.Bitacora(p, importacion))
            Assert.Equal(Color.Red, p.Leer(Function() importacion.DataGridView1.Rows(0).DefaultCellStyle.BackColor))
            ' Ver, as a click on the row's button cell.
            Dim verClic As Reflection.MethodInfo = GetType(DataGridView).GetMethod("OnCellContentClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            p.Ventana.BeginInvoke(New Action(Sub() verClic.Invoke(importacion.DataGridView1, {New DataGridViewCellEventArgs(importacion.DataGridView1.Columns("colVer").Index, 0)})))
            p.EsperarMensajes(1)
            ' The message carries the error text with a leading space.
            Assert.Equal(" Sin carrera activa", p.Mensajes.Single())
            p.Mensajes.Clear()
            Salir(p, importacion)
        End Using
        Assert.Equal({"5002 2023-2024 S2 8 A 1 2010 "}, Escenario.KardexDe(123456))
    End Sub

    <Fact>
    Public Sub Cancelar_detiene_la_ventana_y_Salir_la_cierra()
        Escenario.Catalogos("2024-2025")
        Escenario.Alumno(123456, "ARQ")
        Using p As Pantalla = Escenario.Seleccion()
            Dim f As FSeleccionaIndividual_Todos = CType(p.Ventana, FSeleccionaIndividual_Todos)
            p.Hacer(Sub() PorAlumno(f, "123456"))
            ' Only b_continuar is pressed, so the import window opens without being started.
            p.Pulsar(f.b_continuar)
            Dim importacion As Importar_DUI_Service = p.Esperar(Of Importar_DUI_Service)()
            ' Cancelar is pressed before any start; the window then shows itself cancelled, turns
            ' the button into Salir and hides the start button.
            p.Pulsar(importacion.b_cancelard)
            p.Esperar(Function() importacion.lbEstado.Text = "Proceso cancelado..." AndAlso importacion.b_cancelard.Text = "Salir")
            Assert.False(p.Leer(Function() importacion.b_iniciar_procesod.Visible))
            ' No box asked to confirm the cancel, and a second press of the same button closes the
            ' window.
            Salir(p, importacion)
        End Using
    End Sub

    <Fact>
    Public Sub Cada_registro_va_al_plan_de_su_periodo_y_las_equivalencias_cambian_la_clave()
        Escenario.Catalogos("2019-2020", "2022-2023", "2024-2025")
        ' 123456 changed from plan 2005 to plan 2010 in 2021-2022.
        Bd.Ejecutar("INSERT INTO Alumnos (clave_unica, nombre, apellido_paterno) VALUES (123456, 'Eva', 'Luna')")
        ' 123456 is in plan 2005 from 2018-2019 and in plan 2010 from 2021-2022.
        Escenario.Historial(123456, "ARQ", 2005, "2018-2019", 0)
        Escenario.Historial(123456, "ARQ", 2010, "2021-2022", 1)
        ' The 2019-2020 record falls before the change of plan, and the 2022-2023 one after it.
        Escenario.Dui(123456, 5001, "2019-2020", "S1", "8", "A")
        Escenario.Dui(123456, 5002, "2022-2023", "S1", "9", "A")
        ' For 234567, of plan 2010, subject 5003 of plan 2005 stands for 5004.
        Escenario.Alumno(234567, "MED")
        ' This row maps subject 5003 of MED's plan 2005 to subject 5004 of plan 2010.
        Bd.Ejecutar("INSERT INTO Revalidaciones_Materias (clave_carrera, clave_plan_estudios, clave_materia_plan, clave_plan_revalidacion, " &
                    "clave_materia_revalidacion) VALUES ('MED', 2005, 5003, 2010, 5004)")
        Escenario.Dui(234567, 5003, "2024-2025", "S1", "7", "A")

        Using p As Pantalla = Escenario.Seleccion()
            Salir(p, Escenario.Importar(p, Sub(f) f.rb_todos.Checked = True))
        End Using
        ' A record before the change belongs to plan 2005 and also to the current licenciatura plan.
        Assert.Equal({"5001 2019-2020 S1 8 A 1 2005 1234", "5001 2019-2020 S1 8 A 1 2010 1234", "5002 2022-2023 S1 9 A 1 2010 1234"},
                     Escenario.KardexDe(123456))
        ' The DUI's 5003 is stored under its equivalent 5004, with modality 5, which is what
        ' ActualizaClaveMateria gives for a key it changes.
        Assert.Equal({"5004 2024-2025 S1 7 A 1 2010 1234"}, Escenario.KardexDe(234567))
        Assert.Equal(5, CInt(Bd.Consultar("SELECT id_tipo_modalidad FROM Kardex WHERE clave_unica = 234567").Rows(0)(0)))
    End Sub

End Class
