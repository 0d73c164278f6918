Imports System.Reflection
Imports System.Threading

''' <summary>
''' Opens a window on the tests' window thread, as the administration program does, and lets a
''' test work it from outside as a person would: clicking, waiting for what it shows, and
''' answering its message boxes and its file dialog.
''' </summary>
Friend Class Pantalla
    Implements IDisposable

    Private Const CAMPOS As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    ''' <summary>
    ''' The one thread every window of the tests runs on, as in the program: Mono's Windows Forms
    ''' posts the BackgroundWorker's completion to the first thread that made a control.
    ''' </summary>
    Private Shared _hiloVentanas As Thread
    Private Shared _enlace As Control

    Private ReadOnly _vigilante As Thread
    Private ReadOnly _atendidas As New HashSet(Of Object)
    Private _terminar As Boolean

    ''' <summary>The window the program opened.</summary>
    Public ReadOnly Property Ventana As Form

    ''' <summary>Every message box's text, in the order shown.</summary>
    Public ReadOnly Property Mensajes As New List(Of String)

    ''' <summary>The answer to a message box, from its text; None takes its first button.</summary>
    Public Property Respuesta As Func(Of String, DialogResult) = Function(texto) DialogResult.None

    ''' <summary>The file a file dialog is answered with; Nothing cancels it.</summary>
    Public Property Archivo As String

    Public Sub New(ByVal crear As Func(Of Form))
        If _hiloVentanas Is Nothing Then
            Dim listo As New ManualResetEventSlim(False)
            _hiloVentanas = New Thread(Sub()
                                           _enlace = New Control()
                                           Dim handle As IntPtr = _enlace.Handle
                                           listo.Set()
                                           Application.Run()
                                       End Sub) With {.IsBackground = True}
            _hiloVentanas.SetApartmentState(ApartmentState.STA)
            _hiloVentanas.Start()
            listo.Wait()
        End If
        _vigilante = New Thread(AddressOf Vigilar) With {.IsBackground = True}
        _vigilante.Start()
        Dim mostrada As New ManualResetEventSlim(False)
        _enlace.BeginInvoke(New Action(Sub()
                                           _Ventana = crear()
                                           AddHandler _Ventana.Shown, Sub() mostrada.Set()
                                           _Ventana.Show()
                                       End Sub))
        If Not mostrada.Wait(TimeSpan.FromSeconds(60)) Then
            Throw New TimeoutException("The window was not shown. Messages: " & String.Join(" | ", Mensajes))
        End If
    End Sub

    ''' <summary>Runs an action on the windows' thread and waits for it.</summary>
    Public Sub Hacer(ByVal accion As Action)
        _enlace.Invoke(accion)
    End Sub

    ''' <summary>Reads a value on the windows' thread.</summary>
    Public Function Leer(Of T)(ByVal lectura As Func(Of T)) As T
        Return CType(_enlace.Invoke(lectura), T)
    End Function

    ''' <summary>
    ''' Clicks a button without waiting, since a click may open a modal window; what it returns is
    ''' set once the click's handler has returned.
    ''' </summary>
    Public Function Pulsar(ByVal boton As Button) As ManualResetEventSlim
        Dim terminado As New ManualResetEventSlim(False)
        _enlace.BeginInvoke(New Action(Sub()
                                           boton.PerformClick()
                                           terminado.Set()
                                       End Sub))
        Return terminado
    End Function

    ''' <summary>The open window of a type, once it is there.</summary>
    Public Function Esperar(Of T As Form)() As T
        Dim ventanaAbierta As T = Nothing
        Esperar(Function()
                    ventanaAbierta = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                    Return ventanaAbierta IsNot Nothing
                End Function)
        Return ventanaAbierta
    End Function

    ''' <summary>Waits until a condition, checked on the windows' thread, holds.</summary>
    Public Sub Esperar(ByVal condicion As Func(Of Boolean), Optional ByVal segundos As Integer = 120)
        Sondear(Function() Leer(condicion), segundos)
    End Sub

    ''' <summary>Waits until this many message boxes have been answered.</summary>
    Public Sub EsperarMensajes(ByVal cuantos As Integer)
        Sondear(Function() Mensajes.Count >= cuantos, 120)
    End Sub

    ''' <summary>Waits until a window has been closed and disposed.</summary>
    Public Sub EsperarDesecho(ByVal ventanaCerrada As Form)
        Sondear(Function() ventanaCerrada.IsDisposed, 60)
    End Sub

    Private Sub Sondear(ByVal condicion As Func(Of Boolean), ByVal segundos As Integer)
        Dim limite As Date = Date.Now.AddSeconds(segundos)
        While Not condicion()
            If Date.Now > limite Then
                Throw New TimeoutException("Still waiting. Messages so far: " & String.Join(" | ", Mensajes))
            End If
            Thread.Sleep(50)
        End While
    End Sub

    ''' <summary>
    ''' Answers message boxes and file dialogs on the thread that shows them, whichever it is.
    ''' </summary>
    Private Sub Vigilar()
        While Not _terminar
            Try
                For Each abierta As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If abierta.GetType().Name = "MessageBoxForm" AndAlso abierta.Visible AndAlso _atendidas.Add(abierta) Then
                        ResponderMensaje(abierta)
                    End If
                Next
                ResponderArchivo()
            Catch ex As InvalidOperationException
                ' The list of forms changed while it was read: read it again.
            End Try
            Thread.Sleep(50)
        End While
    End Sub

    Private Sub ResponderMensaje(ByVal caja As Form)
        Dim texto As String = CStr(caja.GetType().GetField("msgbox_text", CAMPOS).GetValue(caja))
        SyncLock Mensajes
            Mensajes.Add(texto)
        End SyncLock
        Dim eleccion As DialogResult = Respuesta(texto)
        Dim botones() As Button = CType(caja.GetType().GetField("buttons", CAMPOS).GetValue(caja), Button()).Where(Function(b) b IsNot Nothing).ToArray()
        ' Mono's buttons carry no DialogResult: their text names the answer.
        Dim boton As Button = If(botones.FirstOrDefault(Function(b) b.Text.Replace("&", "") = eleccion.ToString()), botones(0))
        caja.BeginInvoke(New Action(Sub() boton.PerformClick()))
    End Sub

    Private Sub ResponderArchivo()
        If Ventana Is Nothing Then Return
        For Each campo As FieldInfo In Ventana.GetType().GetFields(CAMPOS).Where(Function(f) GetType(FileDialog).IsAssignableFrom(f.FieldType))
            Dim dialogo As FileDialog = CType(campo.GetValue(Ventana), FileDialog)
            Dim forma As Form = CType(GetType(CommonDialog).GetField("form", CAMPOS).GetValue(dialogo), Form)
            If forma Is Nothing OrElse Not forma.Visible Then
                ' The same dialog is shown again on the next run.
                _atendidas.Remove(forma)
            ElseIf _atendidas.Add(forma) Then
                Dim nombre As ComboBox = CType(GetType(FileDialog).GetField("fileNameComboBox", CAMPOS).GetValue(dialogo), ComboBox)
                Dim abrir As Button = CType(GetType(FileDialog).GetField("openSaveButton", CAMPOS).GetValue(dialogo), Button)
                Dim cancelar As Button = CType(GetType(FileDialog).GetField("cancelButton", CAMPOS).GetValue(dialogo), Button)
                Dim archivoElegido As String = Archivo
                forma.BeginInvoke(New Action(Sub()
                                                 If archivoElegido Is Nothing Then
                                                     cancelar.PerformClick()
                                                 Else
                                                     nombre.Text = archivoElegido
                                                     abrir.PerformClick()
                                                 End If
                                             End Sub))
            End If
        Next
    End Sub

    ''' <summary>Closes whatever windows the test left open.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Hacer(Sub()
                  For Each abierta As Form In Application.OpenForms.Cast(Of Form)().Reverse().ToList()
                      abierta.Close()
                      abierta.Dispose()
                  Next
              End Sub)
        Esperar(Function() Application.OpenForms.Count = 0, 30)
        _terminar = True
        _vigilante.Join()
    End Sub

End Class
