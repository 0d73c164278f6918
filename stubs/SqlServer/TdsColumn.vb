Imports System.Data.Common
Imports System.Text.RegularExpressions

''' <summary>
''' A column or parameter as TDS describes it: its type token, length, precision and scale, and
''' the flags SqlClient reads. Fixed-length types (INT4, DATETIME...) are kept as their nullable
''' counterpart (INTN, DATETIMN...) with Fixed set, since only the length prefix differs.
''' </summary>
Public Class TdsColumn

#Region "TDS type tokens"
    Public Const NullType As Byte = &H1F
    Public Const IntN As Byte = &H26
    Public Const GuidType As Byte = &H24
    Public Const DateN As Byte = &H28
    Public Const TimeN As Byte = &H29
    Public Const DateTime2N As Byte = &H2A
    Public Const BitN As Byte = &H68
    Public Const DecimalN As Byte = &H6A
    Public Const NumericN As Byte = &H6C
    Public Const FloatN As Byte = &H6D
    Public Const MoneyN As Byte = &H6E
    Public Const DateTimeN As Byte = &H6F
    Public Const Image As Byte = &H22
    Public Const Text As Byte = &H23
    Public Const NText As Byte = &H63
    Public Const BigVarBinary As Byte = &HA5
    Public Const BigVarChar As Byte = &HA7
    Public Const BigBinary As Byte = &HAD
    Public Const BigChar As Byte = &HAF
    Public Const NVarChar As Byte = &HE7
    Public Const NChar As Byte = &HEF

    ''' <summary>The length of a (max) column: its values are sent in PLP chunks.</summary>
    Public Const MaxLength As Integer = &HFFFF

    ''' <summary>Fixed-length type token: (nullable counterpart, length).</summary>
    Public Shared ReadOnly FixedTypes As New Dictionary(Of Byte, (Type As Byte, Length As Integer)) From {
        {&H30, (IntN, 1)}, {&H34, (IntN, 2)}, {&H38, (IntN, 4)}, {&H7F, (IntN, 8)},
        {&H32, (BitN, 1)}, {&H3B, (FloatN, 4)}, {&H3E, (FloatN, 8)},
        {&H3A, (DateTimeN, 4)}, {&H3D, (DateTimeN, 8)}, {&H7A, (MoneyN, 4)}, {&H3C, (MoneyN, 8)},
        {NullType, (NullType, 0)}}
#End Region

#Region "Collation"
    ''' <summary>SQL_Latin1_General_CP1_CI_AS: LCID 1033, case and kana/width insensitive, sort id 52.</summary>
    Public Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Public Const CollationName As String = "SQL_Latin1_General_CP1_CI_AS"
#End Region

#Region "Properties"
    Public Property Name As String = ""
    Public Property Type As Byte
    Public Property Length As Integer
    Public Property Precision As Byte
    Public Property Scale As Byte
    Public Property Nullable As Boolean = True
    Public Property Identity As Boolean
    Public Property Fixed As Boolean

    ''' <summary>Types whose length is a USHORT (character and binary types).</summary>
    Public ReadOnly Property HasShortLength As Boolean
        Get
            Return Type = BigVarChar OrElse Type = BigChar OrElse Type = NVarChar OrElse Type = NChar OrElse
                   Type = BigVarBinary OrElse Type = BigBinary
        End Get
    End Property

    ''' <summary>
    ''' The fixed-length token (INT4, FLT8, DATETIME...) of a NOT NULL integer, bit, float or
    ''' datetime column, or 0: SqlClient reads such columns without length prefixes.
    ''' </summary>
    Public ReadOnly Property FixedToken As Byte
        Get
            If Nullable Then Return 0
            For Each entry In FixedTypes
                If entry.Key <> NullType AndAlso entry.Value.Type = Type AndAlso entry.Value.Length = Length Then Return entry.Key
            Next
            Return 0
        End Get
    End Property

    Public ReadOnly Property IsPlp As Boolean
        Get
            Return HasShortLength AndAlso Length = MaxLength
        End Get
    End Property

    Public ReadOnly Property IsCharacter As Boolean
        Get
            Return Type = BigVarChar OrElse Type = BigChar OrElse Type = NVarChar OrElse Type = NChar OrElse
                   Type = Text OrElse Type = NText
        End Get
    End Property
#End Region

#Region "Constructors"
    Public Sub New()
    End Sub

    Public Sub New(name As String, type As Byte, length As Integer, Optional nullable As Boolean = True)
        Me.Name = name
        Me.Type = type
        Me.Length = length
        Me.Nullable = nullable
    End Sub

    ''' <summary>A decimal(p,s) column; as SQL Server does, its length is always 17 (sign and 16 bytes).</summary>
    Public Shared Function NewDecimal(name As String, precision As Integer, scale As Integer) As TdsColumn
        precision = Math.Clamp(precision, 1, 38)
        Return New TdsColumn(name, DecimalN, 17) With {
            .Precision = CByte(precision), .Scale = CByte(Math.Clamp(scale, 0, precision))}
    End Function

    ''' <summary>nvarchar(n), or nvarchar(max) past 4000 characters.</summary>
    Public Shared Function NewNVarChar(name As String, characters As Integer) As TdsColumn
        Return New TdsColumn(name, NVarChar, If(characters > 4000, MaxLength, 2 * Math.Max(1, characters)))
    End Function
#End Region

#Region "Mapping from MariaDB"
    ''' <summary>
    ''' The SQL Server type that SqlClient reads back as the .NET type MySqlConnector gives for the
    ''' column: integers by size, DECIMAL with its precision and scale, DOUBLE/FLOAT as float,
    ''' DATE/DATETIME/TIMESTAMP as datetime, TIME as time, BOOL and BIT(1) as bit, text as nvarchar,
    ''' BIGINT UNSIGNED as decimal(20,0), binary as varbinary.
    ''' </summary>
    Public Shared Function FromMySql(info As DbColumn, fieldType As System.Type) As TdsColumn
        Dim name As String = info.ColumnName
        ' SQL Server leaves an expression without an alias unnamed; MariaDB names it by its text.
        If String.IsNullOrEmpty(info.BaseColumnName) AndAlso Not Regex.IsMatch(name, "^[A-Za-z_][A-Za-z0-9_$]*$") Then
            name = ""
        End If
        If name.Length > 128 Then name = name.Substring(0, 128)
        Dim size As Integer = If(info.ColumnSize, 0)

        Dim column As TdsColumn
        Select Case System.Type.GetTypeCode(fieldType)
            Case TypeCode.Boolean
                column = New TdsColumn(name, BitN, 1)
            Case TypeCode.Byte
                column = New TdsColumn(name, IntN, 1)
            Case TypeCode.SByte, TypeCode.Int16
                column = New TdsColumn(name, IntN, 2)
            Case TypeCode.UInt16, TypeCode.Int32
                column = New TdsColumn(name, IntN, 4)
            Case TypeCode.UInt32, TypeCode.Int64
                column = New TdsColumn(name, IntN, 8)
            Case TypeCode.UInt64
                column = NewDecimal(name, 20, 0)
            Case TypeCode.Single, TypeCode.Double
                column = New TdsColumn(name, FloatN, 8)
            Case TypeCode.Decimal
                Dim precision As Integer = If(info.NumericPrecision, 0)
                column = NewDecimal(name, If(precision > 0, precision, 38), If(info.NumericScale, 0))
            Case TypeCode.DateTime
                column = New TdsColumn(name, DateTimeN, 8)
            Case Else
                If fieldType Is GetType(TimeSpan) Then
                    column = New TdsColumn(name, TimeN, 5) With {.Scale = 7}
                ElseIf fieldType Is GetType(Byte()) Then
                    column = New TdsColumn(name, BigVarBinary, If(size > 0 AndAlso size <= 8000, size, MaxLength))
                Else
                    column = NewNVarChar(name, size)
                End If
        End Select
        column.Nullable = If(info.AllowDBNull, True)
        column.Identity = If(info.IsAutoIncrement, False)
        Return column
    End Function
#End Region

End Class
