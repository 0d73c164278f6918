''' <summary>
''' One subject entry as the DUI reports it, staged in Kardex_DUI and exposed through IRegistro for
''' the import. Career, plan, generation and active flag are unknown until ActualizaCarreraPlan
''' matches the record to an entry of the student's history.
''' </summary>
Public Class RegistroDUI
    Implements IRegistro

#Region "Attributes"

    Private Property _claveUnica As String
    Private Property _claveMateria As String
    Private Property _ciclo As String
    Private Property _periodo As String
    Private Property _tipoExamen As Short
    Private Property _edoMateria As String
    Private Property _claveGrupo As String
    Private Property _modalidadSD As Short
    Private Property _oportunidad As String
    Private Property _calificacionFinal As String
    Private Property _asistencia As Int16
    Private Property _rpe As String
    Private Property _numActa As String
    Private Property _fechaActa As Date
    ''' <summary>
    ''' Until ActualizaCarreraPlan runs, Activo, Generacion and the modality read 0, and Carrera and
    ''' Plan read Nothing.
    ''' </summary>
    Private Property _activo As Short
    Private Property _carrera As String
    Private Property _plan As String
    Private Property _generacion As Short
    Private Property _modalidad As Short

#End Region

#Region "Constructors"

    ''' <summary>
    ''' String arguments are trimmed like RegistroKardex does, so the two kinds of record compare
    ''' equal field by field.
    ''' </summary>
    Public Sub New(ByVal cve_unica As String, ByVal cve_mat As String, ByVal ciclo As String, ByVal periodo As String,
                   ByVal tipo_examen As Short, ByVal edo_mat As String, ByVal cve_gpo As String, ByVal id_modalidad_sd As Short,
                   ByVal oportunid As String, ByVal calif_fin As String, ByVal asistencia As Int16, ByVal rpe_sinod As String,
                   ByVal num_acta As String, ByVal fecha_acta As Date)
        ' Trim is called on every string argument, so none of them may be Nothing. A field that
        ' the DUI left null has to be replaced with text before the record is built.
        _claveUnica = cve_unica.Trim
        _claveMateria = cve_mat.Trim
        _ciclo = ciclo.Trim
        _periodo = periodo.Trim
        _tipoExamen = tipo_examen
        _edoMateria = edo_mat.Trim
        _claveGrupo = cve_gpo.Trim
        _modalidadSD = id_modalidad_sd
        _oportunidad = oportunid.Trim
        _calificacionFinal = calif_fin.Trim
        _asistencia = asistencia
        _rpe = rpe_sinod.Trim
        _numActa = num_acta.Trim
        _fechaActa = fecha_acta
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Keys the record to the career/plan entry of the student's history it belongs to.
    ''' </summary>
    Public Sub ActualizaCarreraPlan(ByVal carrera As String, ByVal plan As String, ByVal generacion As Short, ByVal activo As Short)
        ' Carrera and plan are trimmed again, so values that did not come from CarreraPlan match
        ' as well. A second call overwrites the first match completely.
        _carrera = carrera.Trim
        _plan = plan.Trim
        _generacion = generacion
        _activo = activo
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
            ' Unlike the constructor, the setter does not trim the value. A padded key such as
            ' "123 " would then stop matching the same subject in RegistroKardex field by field.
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
            ' TipoExamen is writable, so the exam type can be changed after staging, while the
            ' rest of the DUI's values stay as first reported.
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
            ' This setter writes the same field as ActualizaCarreraPlan, so whichever of the two
            ' runs last decides the active flag.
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

    ''' <summary>
    ''' This value reads 0 before ActualizaCarreraPlan, so a generation of 0 means the record was
    ''' never matched to the history.
    ''' </summary>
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
    ''' Stored as a Short and exposed as text, as in RegistroKardex.
    ''' </summary>
    Property Modalidad As String Implements IRegistro.Modalidad
        Get
            ' The text is the Short converted by CStr, so 3 reads "3", and a record whose modality
            ' was never set reads "0".
            Return CStr(_modalidad)
        End Get
        Set(ByVal Value As String)
            ' CShort throws on text that is not a number, including the empty string, and on
            ' values outside the range -32768 to 32767. The caller therefore has to hand in
            ' numeric text.
            _modalidad = CShort(Value)
        End Set
    End Property

    ''' <summary>
    ''' Oportunidad and the four properties after it are not part of IRegistro, so only code holding
    ''' a RegistroDUI itself can read them.
    ''' </summary>
    Public ReadOnly Property Oportunidad As String
        Get
            Return _oportunidad
        End Get
    End Property

    Public ReadOnly Property Asistencia As Int16
        Get
            Return _asistencia
        End Get
    End Property

    Public ReadOnly Property RPE As String
        Get
            Return _rpe
        End Get
    End Property

    Public ReadOnly Property NumActa As String
        Get
            Return _numActa
        End Get
    End Property

    ''' <summary>
    ''' A Date can never be Nothing. Passing Nothing to the constructor stores Date's default value
    ''' of 1 January of year 1 instead of an empty date.
    ''' </summary>
    Public ReadOnly Property FechaActa As Date
        Get
            Return _fechaActa
        End Get
    End Property

#End Region

End Class
