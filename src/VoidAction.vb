''' <summary>
''' A parameterless piece of work handed to a control's Invoke or BeginInvoke.
''' </summary>
Public Delegate Sub VoidAction()
