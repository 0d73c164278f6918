Imports System.Configuration
Imports System.Windows.Forms
Imports Importacion_DUI

''' <summary>
''' Does the administration program's part and no more: it opens the kardex import's selection
''' window, or the English groups import when the first argument is "grupos", with the connection
''' string, user, faculty and pruebaDUI from the next arguments. The connection defaults to the
''' RPES connection string of App.config.
''' </summary>
''' <example>Example.exe kardex "Data Source=..." usuario 1 False</example>
Module Programa

    <STAThread>
    Sub Main(ByVal args() As String)
        Dim conexion As String = If(args.Length > 1, args(1), ConfigurationManager.ConnectionStrings("RPES").ConnectionString)
        Dim usuario As String = If(args.Length > 2, args(2), Environment.UserName)
        Dim entidad As String = If(args.Length > 3, args(3), "1")
        Dim pruebaDUI As Boolean = args.Length > 4 AndAlso CBool(args(4))

        Application.EnableVisualStyles()
        Dim ventana As Form
        If args.Length > 0 AndAlso args(0) = "grupos" Then
            ventana = New FImportar_Grupos_DUI(conexion, usuario, entidad)
        Else
            ventana = New FSeleccionaIndividual_Todos(conexion, usuario, entidad, pruebaDUI)
        End If
        ' The import's Salir calls Application.ExitThread inside its modal window; under Mono that
        ' disposes the windows but leaves the message loop running, and ending the program from
        ' inside that click hangs Mono's shutdown. The loop itself ends it once the window is gone.
        AddHandler Application.Idle, Sub() If ventana.IsDisposed Then Environment.Exit(0)
        Application.Run(ventana)
    End Sub

End Module
