''' <summary>
''' One entry of a student's career/plan history: the career and study plan the student entered
''' in a cycle and period, and whether it is the active one.
''' </summary>
Public Class CarreraPlan

#Region "Attributes"

    Private Property _carrera As String
    Private Property _plan As String
    Private Property _generacion As Short
    Private Property _grado As String
    Private Property _ciclo As String
    Private Property _periodo As String
    Private Property _tipoIngreso As String
    Private Property _activo As Short

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Each string argument is trimmed so it can be compared with the trimmed career and plan
    ''' values that RegistroDUI.ActualizaCarreraPlan stores. Because Trim is called on each one,
    ''' none may be Nothing. Generation, entry type and active flag are kept exactly as passed.
    ''' </summary>
    Public Sub New(ByVal carrera As String, ByVal plan As String, ByVal generacion As Short, ByVal grado As String,
                   ByVal ciclo As String, ByVal periodo As String, ByVal tipo_ingreso As String, ByVal activo As Short)
        _carrera = carrera.Trim
        _plan = plan.Trim
        _generacion = generacion
        _grado = grado.Trim
        _ciclo = ciclo.Trim
        _periodo = periodo.Trim
        _tipoIngreso = tipo_ingreso
        _activo = activo
    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property Carrera As String
        Get
            Return _carrera
        End Get
    End Property

    Public ReadOnly Property Plan As String
        Get
            Return _plan
        End Get
    End Property

    Public ReadOnly Property Generacion As Short
        Get
            Return _generacion
        End Get
    End Property

    Public ReadOnly Property Grado As String
        Get
            Return _grado
        End Get
    End Property

    Public ReadOnly Property Ciclo As String
        Get
            Return _ciclo
        End Get
    End Property

    Public ReadOnly Property Periodo As String
        Get
            Return _periodo
        End Get
    End Property

    ''' <summary>
    ''' Alumno.CarreraActiva returns the first entry whose value is 1, so every other value, 0
    ''' included, counts as inactive. If two entries both hold 1, only the earlier one in the
    ''' history is ever returned.
    ''' </summary>
    Public ReadOnly Property Activo As Short
        Get
            Return _activo
        End Get
    End Property

#End Region

End Class
