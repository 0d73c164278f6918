Partial Class FSeleccionaIndividual_Todos

    ''' <summary>
    ''' Keeps every size the form is given within its MinimumSize and MaximumSize, as Windows does.
    ''' The designer fixes this window at 637 by 286, so on Windows the Me.Size lines of Load and of
    ''' the radio handlers never shrink it; Mono applies them as given, which hid Por Carrera and
    ''' Cancelar.
    ''' </summary>
    Protected Overrides Sub SetBoundsCore(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal specified As BoundsSpecified)
        If MinimumSize.Width > 0 Then width = Math.Max(width, MinimumSize.Width)
        If MinimumSize.Height > 0 Then height = Math.Max(height, MinimumSize.Height)
        If MaximumSize.Width > 0 Then width = Math.Min(width, MaximumSize.Width)
        If MaximumSize.Height > 0 Then height = Math.Min(height, MaximumSize.Height)
        MyBase.SetBoundsCore(x, y, width, height, specified)
    End Sub

End Class
