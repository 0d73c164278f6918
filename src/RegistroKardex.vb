' Holds one student record (a kardex entry) behind the IRegistro interface. The constructors fill
' the private backing fields, trimming every string argument, and the public properties read those
' fields back. Most properties are read-only, so those values can only be set through a
' constructor. ClaveMateria, TipoExamen, Activo and Modalidad also have setters. Modalidad is
' stored as a Short but exchanged as a String, so it is converted on each get and set.
Option Explicit On
Option Strict On

Public Class RegistroKardex
    Implements IRegistro

#Region "Attributes"

    ''' <summary>
    ''' Private auto-implemented properties act as the backing fields for the IRegistro members
    ''' below; only this class's constructors and setters write them.
    ''' </summary>
    Private Property _claveUnica As String
    Private Property _claveMateria As String
    Private Property _ciclo As String
    Private Property _periodo As String
    Private Property _tipoExamen As Short
    Private Property _edoMateria As String
    Private Property _claveGrupo As String
    Private Property _modalidadSD As Short
    Private Property _activo As Short
    Private Property _carrera As String
    Private Property _plan As String
    Private Property _generacion As Short
    Private Property _calificacionFinal As String
    Private Property _modalidad As Short

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Leaves every string field as Nothing and every Short field as 0 until a setter or another
    ''' constructor fills them.
    ''' </summary>
    Public Sub New()
        ' Do nothing
    End Sub

    ''' <summary>
    ''' Sets only the four key fields: an integer key such as 1234 becomes "1234", and every other
    ''' field keeps its default (Nothing or 0). Calling Trim means claveMateria, ciclo and periodo
    ''' must not be Nothing, or a NullReferenceException is thrown.
    ''' </summary>
    Public Sub New(ByVal claveUnica As Integer, ByVal claveMateria As String, ByVal ciclo As String, ByVal periodo As String)
        _claveUnica = CStr(claveUnica)
        _claveMateria = claveMateria.Trim()
        _ciclo = ciclo.Trim()
        _periodo = periodo.Trim()
    End Sub

    ''' <summary>
    ''' Every string argument is trimmed, so " ABC " is stored as "ABC", and any Nothing string
    ''' argument throws a NullReferenceException. Short arguments are stored unchanged.
    ''' </summary>
    Public Sub New(ByVal claveUnica As String, ByVal claveMateria As String, ByVal ciclo As String, ByVal periodo As String,
                   ByVal tipoExamen As Short, ByVal edoMateria As String, ByVal claveGrupo As String, ByVal modalidadSD As Short,
                   ByVal activo As Short, ByVal carrera As String, ByVal plan As String, ByVal generacion As Short, ByVal calificacionFinal As String,
                   ByVal modalidad As Short)
        _claveUnica = claveUnica.Trim
        _claveMateria = claveMateria.Trim
        _ciclo = ciclo.Trim
        _periodo = periodo.Trim
        _tipoExamen = tipoExamen
        _edoMateria = edoMateria.Trim
        _claveGrupo = claveGrupo.Trim
        _modalidadSD = modalidadSD
        _activo = activo
        _carrera = carrera.Trim
        _plan = plan.Trim
        _generacion = generacion
        _calificacionFinal = calificacionFinal.Trim
        _modalidad = modalidad
    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property ClaveUnica As String Implements IRegistro.ClaveUnica
        Get
            Return _claveUnica
        End Get
    End Property

    Property ClaveMateria As String Implements IRegistro.ClaveMateria
        Get
            Return _claveMateria
        End Get
        Set(ByVal Value As String)
            ' Unlike the constructors, the setter stores the value without trimming it.
            _claveMateria = Value
        End Set
    End Property

    Public ReadOnly Property Ciclo As String Implements IRegistro.Ciclo
        Get
            Return _ciclo
        End Get
    End Property

    Public ReadOnly Property Periodo As String Implements IRegistro.Periodo
        Get
            Return _periodo
        End Get
    End Property

    Property TipoExamen As Short Implements IRegistro.TipoExamen
        Get
            Return _tipoExamen
        End Get
        Set(ByVal Value As Short)
            _tipoExamen = Value
        End Set
    End Property

    Public ReadOnly Property EdoMateria As String Implements IRegistro.EdoMateria
        Get
            Return _edoMateria
        End Get
    End Property

    Public ReadOnly Property ClaveGrupo As String Implements IRegistro.ClaveGrupo
        Get
            Return _claveGrupo
        End Get
    End Property

    Public ReadOnly Property ModalidadSD As Short Implements IRegistro.ModalidadSD
        Get
            Return _modalidadSD
        End Get
    End Property

    Property Activo As Short Implements IRegistro.Activo
        Get
            Return _activo
        End Get
        Set(ByVal Value As Short)
            _activo = Value
        End Set
    End Property

    Public ReadOnly Property Carrera As String Implements IRegistro.Carrera
        Get
            Return _carrera
        End Get
    End Property

    Public ReadOnly Property Plan As String Implements IRegistro.Plan
        Get
            Return _plan
        End Get
    End Property

    Public ReadOnly Property Generacion As Short Implements IRegistro.Generacion
        Get
            Return _generacion
        End Get
    End Property

    Public ReadOnly Property CalificacionFinal As String Implements IRegistro.CalificacionFinal
        Get
            Return _calificacionFinal
        End Get
    End Property

    ''' <summary>
    ''' Exposed as a String even though it is stored as a Short, so the value is converted on every
    ''' read and write. With Option Strict On, the conversions must be explicit.
    ''' </summary>
    Property Modalidad As String Implements IRegistro.Modalidad
        Get
            ' A stored 3 is returned as "3".
            Return CStr(_modalidad)
        End Get
        Set(ByVal Value As String)
            ' CShort("7") stores 7. Text that is not numeric throws an InvalidCastException, and a
            ' number outside -32768 to 32767 throws an OverflowException, leaving the old value in
            ' place.
            _modalidad = CShort(Value)
        End Set
    End Property

#End Region


End Class
