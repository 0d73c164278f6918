Public Class RPES

    Private Sub RPES_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' Appends to whatever TextBox1 already shows and never clears it, so repeated calls pile up
    ''' values.
    ''' </summary>
    Public Sub Carga_RPES(ByVal dt As DataTable, ByVal campo As String)
        Dim dr As Integer
        For dr = 0 To dt.Rows.Count - 1
            ' CLng rounds fractions to whole numbers, and each value gets a line break before it,
            ' so the first line added is blank.
            Me.TextBox1.Text = Me.TextBox1.Text & vbCrLf & CLng(dt.Rows(dr).Item(campo))
        Next
        Me.TextBox1.Refresh()

    End Sub
End Class
