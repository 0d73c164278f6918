''' <summary>
''' Declares the shape of a record, holding key, subject, cycle, period, group, career, plan,
''' generation and final grade values.
''' </summary>
Public Interface IRegistro
#Region "Propiedades"
    ReadOnly Property ClaveUnica() As String
    ''' <summary>
    ''' Only ClaveMateria, TipoExamen, Activo and Modalidad can be set; all other members are
    ''' read-only.
    ''' </summary>
    Property ClaveMateria As String
    ReadOnly Property Ciclo As String
    ReadOnly Property Periodo As String
    Property TipoExamen As Short
    ReadOnly Property EdoMateria As String
    ReadOnly Property ClaveGrupo As String
    ReadOnly Property ModalidadSD As Short
    Property Activo As Short
    ReadOnly Property Carrera As String
    ReadOnly Property Plan As String
    ReadOnly Property Generacion As Short
    ReadOnly Property CalificacionFinal As String
    Property Modalidad As String
#End Region
End Interface
