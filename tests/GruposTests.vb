''' <summary>
''' The groups import: English groups from a .dbf file into the schedule, from the window the
''' administration program opens, answering its file dialog and message boxes.
''' </summary>
Public Class GruposTests

    ''' <summary>Terms, teacher 1234, and the schedule before the import.</summary>
    Private Shared Sub Preparar()
        ' Every test starts from the same rows. The database is emptied, then the term 2024-2025
        ' and teacher 1234 are registered, because a file with an unregistered term or an unknown
        ' teacher makes the import stop or ask, as the later tests show.
        Bd.Limpiar()
        Bd.Ejecutar("INSERT INTO Ciclos_escolares (clave_ciclo_escolar) VALUES ('2024-2025')")
        Bd.Ejecutar("INSERT INTO Profesores (rpe_profesor, nombre) VALUES (1234, 'Profesora de inglés')")
        ' An English group of the term, which the import replaces, and two it leaves alone.
        For Each grupo In {("ING", "2024-2025", "S1", 5009), ("ARQ", "2024-2025", "S1", 7001), ("ING", "2023-2024", "S2", 5009)}
            ' Each tuple is (career, term, period, subject) and becomes one schedule row with
            ' group 09, room Z9, day 1, 7 to 9 and no signature. Horario prints such a row as
            ' "1234 7001 09 Z9 1 7.00-9.00 ", where the trailing space is the empty signature
            ' column.
            Bd.Ejecutar("INSERT INTO ProfesoresMateriasHorario (rpe_profesor, clave_materia, clave_grupo, clave_ciclo_escolar, periodo, clave_salon, dias, " &
                        "hora_inicio, hora_final, clave_carrera_materia) VALUES (1234, @p0, '09', @p1, @p2, 'Z9', '1', 7, 9, @p3)",
                        grupo.Item4, grupo.Item2, grupo.Item3, grupo.Item1)
        Next
    End Sub

    ''' <summary>The schedule of a term as "teacher subject group room days start-end signed" lines.</summary>
    Private Shared Function Horario(ByVal ciclo As String, ByVal periodo As String) As String()
        ' Ordering by subject, group and room gives the lines a fixed order, so expected arrays
        ' can be compared as they stand. The columns are joined in the order selected, with the
        ' signature last.
        Return Bd.Consultar("SELECT rpe_profesor, clave_materia, clave_grupo, clave_salon, dias, hora_inicio, hora_final, firma FROM ProfesoresMateriasHorario " &
                            "WHERE clave_ciclo_escolar = @p0 AND periodo = @p1 ORDER BY clave_materia, clave_grupo, clave_salon", ciclo, periodo).
            AsEnumerable().Select(Function(r) $"{r(0)} {r(1)} {r(2)} {r(3)} {r(4)} {r(5)}-{r(6)} {r(7)}").ToArray()
    End Function

    Private Shared Function Abrir() As Pantalla
        Return New Pantalla(Function() New FImportar_Grupos_DUI(Bd.Conexion, "prueba", "1"))
    End Function

    ''' <summary>Presses Iniciar and waits until the run has ended.</summary>
    Private Shared Function Iniciar(ByVal p As Pantalla) As FImportar_Grupos_DUI
        Dim f As FImportar_Grupos_DUI = CType(p.Ventana, FImportar_Grupos_DUI)
        ' Pulsar's event is set once the click handler returns; if that takes more than 120
        ' seconds, the assertion fails with the text given.
        Assert.True(p.Pulsar(f.b_iniciar_proceso).Wait(TimeSpan.FromSeconds(120)), "The run did not end.")
        ' This is read once, not polled: the button must already be enabled again when the handler
        ' has returned, and that is how a finished run is told from one still going.
        Assert.True(p.Leer(Function() f.b_iniciar_proceso.Enabled))
        Return f
    End Function

    <Fact>
    Public Sub Guarda_cada_grupo_por_salon_y_horario_con_sus_dias_y_reemplaza_los_del_periodo()
        ' The file's rooms and hours are space-separated lists taken pairwise in order, one pair
        ' per day. Group 01 gives A1 07-09 on days 1 and 2 and B2 10-12 on day 3, stored as an A1
        ' row with days "12" and a B2 row with days "3".
        Preparar()
        Using p As Pantalla = Abrir()
            p.Archivo = Dbf.Grupos("grupos",
                ("01", "24-25", "S1", "A1 A1 B2", "07:0009:00 07:0009:00 10:0012:00", 5001, "1234"),
                ("02", "24-25", "S1", "C3", "08:0013:00", 5002, "1234"),
                ("03", "24-25", "S1", "D4", "08:0012:00 08:0012:00", 5003, "1234"))
            ' Group 02's single five-hour block, 8:00 to 13:00, is expected to be stored with days
            ' "6" rather than day 1.
            Dim f As FImportar_Grupos_DUI = Iniciar(p)
            ' Only two boxes come up, and Pantalla's default answers both with the first button.
            ' The deleted rows and the 1 in the signature column show that this confirms the
            ' deletion and answers that teachers sign. The file's "24-25" is shown as the term
            ' 2024-2025.
            Assert.Equal({"A continuación serán eliminados los GRUPOS de INGLÉS " & vbCrLf & vbCrLf & "del ciclo: 2024-2025 periodo: S1" & vbCrLf & vbCrLf & "¿ Desea Continuar ?",
                          "¿ Los Profesores Firman ? "}, p.Mensajes)
            ' Each of the four steps reads Hecho, and both counters end at 4, matching the four
            ' rows written: A1 and B2 for group 01, C3 for 02 and D4 for 03.
            Assert.Equal({"Hecho", "Hecho", "Hecho", "Hecho", "4", "4"},
                         p.Leer(Function() {f.lab_p1.Text, f.lab_p2.Text, f.lab_p3.Text, f.lab_p4.Text, f.lab_son.Text, f.lab_van.Text}))
            ' The D4 group meets for exactly four hours, so it keeps its day; its second hours have no room.
            Assert.Equal({"1234 5001 01 A1 12 7.00-9.00 1", "1234 5001 01 B2 3 10.00-12.00 1", "1234 5002 02 C3 6 8.00-13.00 1",
                          "1234 5003 03 D4 1 8.00-12.00 1", "1234 7001 09 Z9 1 7.00-9.00 "}, Horario("2024-2025", "S1"))

            ' A second file in the same window: only its groups are in the schedule.
            p.Archivo = Dbf.Grupos("grupos", ("04", "24-25", "S1", "E5", "07:0009:00", 5004, "1234"))
            ' The second run again deletes all English rows of 2024-2025 S1, which are now the
            ' ones the first run wrote, so only group 04 and the ARQ row are left.
            Iniciar(p)
            Assert.Equal({"1234 5004 04 E5 1 7.00-9.00 1", "1234 7001 09 Z9 1 7.00-9.00 "}, Horario("2024-2025", "S1"))
        End Using
        ' The English row of 2023-2024 S2 lies outside the file's term and period, so neither run
        ' touches it.
        Assert.Single(Horario("2023-2024", "S2"))
        ' Each room of the files is registered once, including A1, which is listed twice. Z9,
        ' written only straight into the schedule, is not there.
        Assert.Equal({"A1", "B2", "C3", "D4", "E5"}, Bd.Consultar("SELECT clave_salon FROM Salones ORDER BY 1").AsEnumerable().Select(Function(r) r(0).ToString()))
    End Sub

    <Fact>
    Public Sub Un_RPE_desconocido_se_lista_y_con_Si_queda_el_profesor_cero()
        ' An unknown teacher brings up a box listing the unknown RPEs in an RPES window, and the
        ' answer to that box decides whether the import goes on.
        Preparar()
        Using p As Pantalla = Abrir()
            Dim listados As New List(Of String)
            Dim siguiente As DialogResult = DialogResult.No
            ' Pantalla's watcher calls this for each box. The RPE list is saved and answered with
            ' siguiente, the signature question with No, and every other box with Yes. Single
            ' throws unless exactly one RPES window is open.
            p.Respuesta = Function(texto)
                              If texto.StartsWith("Se encontraron RPES") Then
                                  listados.Add(Application.OpenForms.OfType(Of RPES)().Single().TextBox1.Text)
                                  Return siguiente
                              End If
                              Return If(texto.Contains("Firman"), DialogResult.No, DialogResult.Yes)
                          End Function
            p.Archivo = Dbf.Grupos("grupos", ("01", "24-25", "S1", "A1", "07:0009:00", 5001, "9999"))
            Iniciar(p)
            ' With No to the RPE list, the schedule is as Preparar left it, English row 5009
            ' included, so nothing was deleted or written.
            Assert.Equal({"1234 5009 09 Z9 1 7.00-9.00 ", "1234 7001 09 Z9 1 7.00-9.00 "}, Horario("2024-2025", "S1"))

            ' The lambda captures this variable, so the next run answers the RPE list with Yes.
            siguiente = DialogResult.Yes
            Iniciar(p)
            ' Both runs list the same RPE, each time after a line break.
            Assert.Equal({vbCrLf & "9999", vbCrLf & "9999"}, listados)
        End Using
        ' With Yes, the group is kept with teacher 0 and signature 0, since the signature question
        ' was answered No; the term's English row 5009 was replaced.
        Assert.Equal({"0 5001 01 A1 1 7.00-9.00 0", "1234 7001 09 Z9 1 7.00-9.00 "}, Horario("2024-2025", "S1"))
    End Sub

    <Fact>
    Public Sub Campos_distintos_ciclo_sin_registrar_sin_archivo_y_Cancelar_no_tocan_el_horario()
        Preparar()
        Dim antes() As String = Horario("2024-2025", "S1")
        Using p As Pantalla = Abrir()
            Dim f As FImportar_Grupos_DUI = CType(p.Ventana, FImportar_Grupos_DUI)
            ' cve_mat as text, and a field GRUPOS_DUI lacks.
            Dim campos = Dbf.CAMPOS_GRUPOS.Select(Function(c) If(c.Nombre = "cve_mat", (c.Nombre, "C"c, c.Largo), c)).
                Concat({("extra", "C"c, CByte(2))}).ToArray()
            p.Archivo = Dbf.Escribir("grupos", campos, New List(Of Object()) From {
                New Object() {"01", "01", "24-25", "S1", "A1", "07:0009:00", "5001", 30, "1", "1234", 25, "N", "N", "", "x"}})
            Iniciar(p)
            Assert.Equal("Verificar los siguientes datos de la tabla.- " & vbCrLf & vbCrLf & "Tipo de Dato: String es diferente" & vbCrLf &
                         "Columna: extra no existe" & vbCrLf, p.Mensajes(0))
            ' A file whose structure was rejected puts no rows in GRUPOS_DUI.
            Assert.Equal(0, CInt(Bd.Consultar("SELECT COUNT(*) FROM GRUPOS_DUI").Rows(0)(0)))

            p.Mensajes.Clear()
            ' The file's term 19-20 is shown as 2019-2020, which is not registered, so the import
            ' stops with a message naming it.
            p.Archivo = Dbf.Grupos("grupos", ("01", "19-20", "S1", "A1", "07:0009:00", 5001, "1234"))
            Iniciar(p)
            Assert.Contains("Es necesario registrar los siguientes ciclos escolares: " & vbCrLf & vbCrLf & "2019-2020", p.Mensajes.Single())

            p.Mensajes.Clear()
            ' Nothing makes Pantalla cancel the file dialog.
            p.Archivo = Nothing
            Iniciar(p)
            Assert.Equal({"NO Seleccionó el Archivo, es necesario que lo Seleccione"}, p.Mensajes)

            ' Cancelar, clicked as soon as it shows from the moment given while the import runs.
            Dim cancelarDesde As Action(Of Func(Of Boolean)) =
                Sub(momento) p.Hacer(Sub()
                                         ' The timer is created on the windows' thread through
                                         ' Hacer, so its ticks run there and may touch the form.
                                         ' Every 1 ms it checks the condition and the button, and
                                         ' it stops itself before clicking, so Cancelar is clicked
                                         ' at most once per run.
                                         Dim persona As New Timer With {.Interval = 1}
                                         AddHandler persona.Tick, Sub()
                                                                      If momento() AndAlso f.b_cancelar.Visible AndAlso f.b_cancelar.CanSelect Then
                                                                          persona.Stop()
                                                                          f.b_cancelar.PerformClick()
                                                                      End If
                                                                  End Sub
                                         persona.Start()
                                     End Sub)
            p.Mensajes.Clear()
            p.Archivo = Dbf.Grupos("grupos", ("01", "24-25", "S1", "A1", "07:0009:00", 5001, "1234"))
            ' A condition that is always true clicks Cancelar at its first chance. Only the cancel
            ' confirmation is then recorded, the deletion question never comes up, and the
            ' schedule equals what it was before.
            cancelarDesde(Function() True)
            Iniciar(p)
            Assert.Equal({"¿Está seguro que desea CANCELAR el proceso?"}, p.Mensajes)
            Assert.Equal(antes, Horario("2024-2025", "S1"))

            ' Cancelar while the groups are inserted, from the second on: none of them stays.
            p.Archivo = Dbf.Grupos("grupos", ("01", "24-25", "S1", "A1", "07:0009:00", 5001, "1234"),
                                   ("02", "24-25", "S1", "B2", "07:0009:00", 5002, "1234"), ("03", "24-25", "S1", "C3", "07:0009:00", 5003, "1234"))
            ' Val reads the progress counter as a number, so Cancelar is clicked once two groups
            ' have been counted. Afterwards the term's English row 5009 is gone too, yet none of
            ' the file's groups remains.
            cancelarDesde(Function() Val(f.lab_van.Text) >= 2)
            Iniciar(p)
            Assert.Equal({"1234 7001 09 Z9 1 7.00-9.00 "}, Horario("2024-2025", "S1"))
        End Using
    End Sub

    <Fact>
    Public Sub Ver_estructura_muestra_los_campos_del_archivo()
        Using p As Pantalla = Abrir()
            ' No data is needed: the message lists the file structure and must name every field of
            ' CAMPOS_GRUPOS.
            p.Pulsar(CType(p.Ventana, FImportar_Grupos_DUI).b_ver_estructura)
            p.EsperarMensajes(1)
            For Each campo In Dbf.CAMPOS_GRUPOS
                Assert.Contains(campo.Nombre, p.Mensajes(0))
            Next
        End Using
    End Sub

End Class
