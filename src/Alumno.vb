''' <summary>
''' A student and the career/plan history the import checks the DUI records against.
''' </summary>
Public Class Alumno

#Region "Attributes"

    Private Property _claveUnica As String
    Private Property _carrerasPlan As New List(Of CarreraPlan)

#End Region

#Region "Constructors"

    Public Sub New(ByVal claveUnica As String)
        _claveUnica = claveUnica.Trim
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Entries must be added in time order: the import reads entry i+1 as the change after entry i.
    ''' </summary>
    Public Sub AddCarreraPlan(ByVal carreraPlan As CarreraPlan)
        _carrerasPlan.Add(carreraPlan)
    End Sub

    ''' <summary>
    ''' The entry of the history marked active, or Nothing when there is none.
    ''' </summary>
    Public Function CarreraActiva() As CarreraPlan
        Return _carrerasPlan.FirstOrDefault(Function(c) c.Activo = 1)
    End Function

#End Region

#Region "Properties"

    Public ReadOnly Property ClaveUnica As String
        Get
            Return _claveUnica
        End Get
    End Property

    Public ReadOnly Property CarrerasPlan As List(Of CarreraPlan)
        Get
            Return _carrerasPlan
        End Get
    End Property

#End Region

End Class
