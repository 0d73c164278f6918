''' <summary>
''' One English group of the .dbf as it goes into the schedule: subject, group, teacher, room and
''' hours, with Dia holding the day digits it meets on (1 Monday ... 6 Saturday), e.g. "135".
''' </summary>
Public Class Grupos

#Region "Attributes"

    Private Property _id As Long
    Private Property _salon As String
    Private Property _horaI As String
    Private Property _horaF As String
    Private Property _grupo As String
    Private Property _rpe As String
    ''' <summary>
    ''' Capacidad is an Int16, so it only holds values up to 32767, and a larger capacity cannot be
    ''' represented here.
    ''' </summary>
    Private Property _capacidad As Int16
    Private Property _materia As String
    Private Property _dia As String

#End Region

#Region "Constructors"

    ''' <summary>
    ''' All values are stored exactly as passed, with no Trim, unlike CarreraPlan and RegistroDUI.
    ''' Any code comparing these strings against trimmed ones has to trim them first.
    ''' </summary>
    Public Sub New(ByVal id As Long, ByVal salon As String, ByVal horaI As String, ByVal horaF As String, ByVal grupo As String,
                   ByVal rpe As String, ByVal capacidad As Int16, ByVal materia As String, ByVal dia As String)
        _id = id
        _salon = salon
        _horaI = horaI
        _horaF = horaF
        _grupo = grupo
        _rpe = rpe
        _capacidad = capacidad
        _materia = materia
        _dia = dia
    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property Salon As String
        Get
            Return _salon
        End Get
    End Property

    Public ReadOnly Property HoraI As String
        Get
            Return _horaI
        End Get
    End Property

    Public ReadOnly Property HoraF As String
        Get
            Return _horaF
        End Get
    End Property

    Public ReadOnly Property Grupo As String
        Get
            Return _grupo
        End Get
    End Property

    Public ReadOnly Property Rpe As String
        Get
            Return _rpe
        End Get
    End Property

    Public ReadOnly Property Capacidad As Int16
        Get
            Return _capacidad
        End Get
    End Property

    Public ReadOnly Property Materia As String
        Get
            Return _materia
        End Get
    End Property

    ''' <summary>
    ''' Dia is the only property of the group that can be written after construction. The caller can
    ''' therefore build up the day digits of a group, so "13" becomes "135" once Friday is added,
    ''' while every other value stays fixed.
    ''' </summary>
    Property Dia As String
        Get
            Return _dia
        End Get
        Set(ByVal Value As String)
            _dia = Value
        End Set
    End Property

#End Region

End Class
