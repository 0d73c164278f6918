''' <summary>
''' A field of the .dbf file and, once compared with the SQL table, what is wrong with it: Falto 1
''' missing column, 2 other type, 3 shorter length, 0 nothing.
''' </summary>
Public Class Campos

#Region "Attributes"

    Private Property _nombre As String
    Private Property _tipo As String
    Private Property _longitud As Integer
    Private Property _falto As Short

#End Region

#Region "Constructors"

    Public Sub New(ByVal nombre As String, ByVal tipo As String, ByVal longitud As Integer, ByVal falto As Short)
        _nombre = nombre
        _tipo = tipo
        _longitud = longitud
        _falto = falto
    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property Nombre As String
        Get
            Return _nombre
        End Get
    End Property

    Public ReadOnly Property Tipo As String
        Get
            Return _tipo
        End Get
    End Property

    Public ReadOnly Property Longitud As Integer
        Get
            Return _longitud
        End Get
    End Property

    Public ReadOnly Property Falto As Short
        Get
            Return _falto
        End Get
    End Property

#End Region

End Class
