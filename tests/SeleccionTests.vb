''' <summary>
''' The selection window: the terms and careers it lists, what Continuar refuses, and its designed
''' size (637 by 286, every option and both buttons in view) whichever mode is picked.
''' </summary>
Public Class SeleccionTests

    <Fact>
    Public Sub Lista_periodos_y_carreras_guarda_su_tamano_y_rechaza_cada_seleccion_incompleta()
        ' The first window opens right after Bd.Limpiar, and the empty career list checked below
        ' depends on Carreras holding no rows at that point.
        Bd.Limpiar()
        ' With no careers in the database, Por Carrera lists none.
        Using p As Pantalla = Escenario.Seleccion()
            Dim f As FSeleccionaIndividual_Todos = CType(p.Ventana, FSeleccionaIndividual_Todos)
            ' Every write to a control goes through p.Hacer and every read through p.Leer; f is
            ' never touched directly.
            p.Hacer(Sub() f.rb_XCarrera.Checked = True)
            Assert.Equal(0, p.Leer(Function() f.cbOpciones.Items.Count))
        End Using

        ' ING is inserted before MED, yet the list checked later shows MED first, so Por Carrera
        ' does not keep insertion order.
        Bd.Ejecutar("INSERT INTO Carreras (clave_carrera, Nombrecarrera, grado) VALUES (@p0, @p1, 'L'), (@p2, @p3, 'L')",
                    "ING", "Ingeniería", "MED", "Medicina")
        Bd.Ejecutar("INSERT INTO Alumnos (clave_unica, nombre, apellido_paterno, apellido_materno) VALUES (@p0, 'Ana', 'Ruiz', 'Paz')", 123456)

        Using p As Pantalla = Escenario.Seleccion()
            Dim f As FSeleccionaIndividual_Todos = CType(p.Ventana, FSeleccionaIndividual_Todos)
            ' The size check is kept as a closure and re-run after each mode switch, so any mode
            ' that resizes the form fails at that step.
            Dim tamanoDisenado As Action = Sub() Assert.Equal(New Size(637, 286), p.Leer(Function() f.Size))
            tamanoDisenado()

            p.Hacer(Sub() f.rb_individual.Checked = True)
            tamanoDisenado()
            p.Pulsar(f.b_continuar)
            ' A single click with an empty key yields two messages, the empty-key one and then the
            ' invalid-key one, so the wait is for two.
            p.EsperarMensajes(2)
            Assert.Equal({"Es necesario escribir la clave única", "Clave única no válida..."}, p.Mensajes)
            For Each clave As String In {"12a", "999"}
                p.Hacer(Sub() f.tbClaveUnica.Text = clave)
                p.Pulsar(f.b_continuar)
                p.EsperarMensajes(p.Mensajes.Count + 1)
                Assert.Equal("Clave única no válida...", p.Mensajes.Last())
            Next

            ' Newest first: the current term, then the summer, the previous term and the winter.
            Dim hoy As Date = Date.Today
            ' Terms start in August: in October 2024 inicio is 2024, and in March 2025 it is still
            ' 2024.
            Dim inicio As Integer = If(hoy.Month >= 8, hoy.Year, hoy.Year - 1)
            ' January counts with August to December. In October 2024 the list is "2024-2025  S1",
            ' "2023-2024  VE", "2023-2024  S2", "2023-2024  IV"; in March 2025 it is "2024-2025
            ' S2", "2024-2025  IV", "2024-2025  S1", "2023-2024  VE".
            Dim esperados() As String = If(hoy.Month >= 8 OrElse hoy.Month = 1,
                {$"{inicio}-{inicio + 1}  S1", $"{inicio - 1}-{inicio}  VE", $"{inicio - 1}-{inicio}  S2", $"{inicio - 1}-{inicio}  IV"},
                {$"{inicio}-{inicio + 1}  S2", $"{inicio}-{inicio + 1}  IV", $"{inicio}-{inicio + 1}  S1", $"{inicio - 1}-{inicio}  VE"})
            p.Hacer(Sub() f.rb_XSemestre.Checked = True)
            tamanoDisenado()
            Assert.Equal(esperados, p.Leer(Function() f.cbOpciones.Items.Cast(Of String)().ToArray()))
            ' No term is picked after the switch, so Continuar must refuse.
            p.Pulsar(f.b_continuar)
            p.EsperarMensajes(p.Mensajes.Count + 1)
            Assert.Equal("Es necesario seleccionar un ciclo escolar", p.Mensajes.Last())

            p.Hacer(Sub() f.rb_XCarrera.Checked = True)
            tamanoDisenado()
            Assert.Equal({"MED - Medicina", "ING - Ingeniería"}, p.Leer(Function() f.cbOpciones.Items.Cast(Of String)().ToArray()))
            p.Pulsar(f.b_continuar)
            p.EsperarMensajes(p.Mensajes.Count + 1)
            Assert.Equal("Es necesario seleccionar una carrera", p.Mensajes.Last())

            p.Hacer(Sub() f.rb_todos.Checked = True)
            tamanoDisenado()
            p.Pulsar(f.b_cancelar)
            ' Cancelar must dispose the form, and the test waits until it has.
            p.EsperarDesecho(f)
        End Using
    End Sub

End Class
