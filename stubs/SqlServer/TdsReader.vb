Imports System.Data.SqlTypes
Imports System.Text

''' <summary>
''' Reads a client message: little-endian integers, UCS-2 strings, TYPE_INFO and the values of RPC
''' parameters and bulk-load rows, decoded to .NET values (DBNull for NULL).
''' </summary>
Public Class TdsReader

    ''' <summary>
    ''' Decodes a client message held whole in memory. One cursor advances through the primitives.
    ''' ReadTypeInfo turns a TYPE_INFO into a TdsColumn, and ReadValue uses that column to choose
    ''' the length prefix and to pass the raw bytes to Decode.
    ''' </summary>
    Private ReadOnly data As Byte()
    Private position As Integer

    Private Shared ReadOnly Base1900 As New DateTime(1900, 1, 1)

    Public Sub New(data As Byte())
        Me.data = data
    End Sub

#Region "Primitives"
    Public ReadOnly Property AtEnd As Boolean
        Get
            Return position >= data.Length
        End Get
    End Property

    Public Function ReadByte() As Byte
        position += 1
        Return data(position - 1)
    End Function

    Public Function ReadUInt16() As Integer
        position += 2
        Return BitConverter.ToUInt16(data, position - 2)
    End Function

    Public Function ReadInt32() As Integer
        position += 4
        Return BitConverter.ToInt32(data, position - 4)
    End Function

    Public Function ReadInt64() As Long
        position += 8
        Return BitConverter.ToInt64(data, position - 8)
    End Function

    Public Function ReadBytes(count As Integer) As Byte()
        Dim result(count - 1) As Byte
        Array.Copy(data, position, result, 0, count)
        position += count
        Return result
    End Function

    Public Function ReadUnicode(characters As Integer) As String
        Return Encoding.Unicode.GetString(ReadBytes(2 * characters))
    End Function

    ''' <summary>B_VARCHAR: a byte count of characters, then UCS-2.</summary>
    Public Function ReadBVarChar() As String
        Return ReadUnicode(ReadByte())
    End Function

    ''' <summary>Skips the ALL_HEADERS block that starts SQL batch and RPC messages.</summary>
    Public Sub SkipAllHeaders()
        position += BitConverter.ToInt32(data, position)
    End Sub

    ''' <summary>The rest of the message as UCS-2 text.</summary>
    Public Function ReadRemainingUnicode() As String
        Return ReadUnicode((data.Length - position) \ 2)
    End Function
#End Region

#Region "Types and values"
    ''' <summary>TYPE_INFO: the type token and its length, precision, scale (collations are skipped).</summary>
    Public Function ReadTypeInfo() As TdsColumn
        Dim column As New TdsColumn With {.Type = ReadByte()}
        Dim fixedType As (Type As Byte, Length As Integer)
        If TdsColumn.FixedTypes.TryGetValue(column.Type, fixedType) Then
            column.Type = fixedType.Type
            column.Length = fixedType.Length
            column.Fixed = True
            Return column
        End If

        Select Case column.Type
            Case TdsColumn.IntN, TdsColumn.BitN, TdsColumn.FloatN, TdsColumn.MoneyN, TdsColumn.DateTimeN, TdsColumn.GuidType
                column.Length = ReadByte()
            Case TdsColumn.DecimalN, TdsColumn.NumericN
                column.Length = ReadByte()
                column.Precision = ReadByte()
                column.Scale = ReadByte()
            Case TdsColumn.DateN
                column.Length = 3
            Case TdsColumn.TimeN, TdsColumn.DateTime2N
                column.Scale = ReadByte()
            Case TdsColumn.BigVarBinary, TdsColumn.BigBinary
                column.Length = ReadUInt16()
            Case TdsColumn.BigVarChar, TdsColumn.BigChar, TdsColumn.NVarChar, TdsColumn.NChar
                column.Length = ReadUInt16()
                ReadBytes(TdsColumn.Collation.Length)
            Case TdsColumn.Text, TdsColumn.NText
                column.Length = ReadInt32()
                ReadBytes(TdsColumn.Collation.Length)
            Case TdsColumn.Image
                column.Length = ReadInt32()
            Case Else
                ' Types this switch lacks, such as datetimeoffset, sql_variant or xml, throw here,
                ' whereas SQL Server accepts them.
                Throw New NotSupportedException($"TDS data type 0x{column.Type:X2} is not supported by the stand-in.")
        End Select
        Return column
    End Function

    ''' <summary>
    ''' One value of the given type as RPC parameters and bulk-load rows carry it. Text, ntext and
    ''' image take the RPC form (a 4-byte length, no text pointer).
    ''' </summary>
    Public Function ReadValue(column As TdsColumn) As Object
        Dim raw As Byte()
        If column.Fixed Then
            raw = ReadBytes(column.Length)
        ElseIf column.IsPlp Then
            raw = ReadPlp()
        ElseIf column.HasShortLength Then
            Dim length As Integer = ReadUInt16()
            raw = If(length = &HFFFF, Nothing, ReadBytes(length))
        ElseIf column.Type = TdsColumn.Text OrElse column.Type = TdsColumn.NText OrElse column.Type = TdsColumn.Image Then
            Dim length As Integer = ReadInt32()
            raw = If(length = -1, Nothing, ReadBytes(length))
        Else
            Dim length As Integer = ReadByte()
            raw = If(length = 0, Nothing, ReadBytes(length))
        End If
        If raw Is Nothing OrElse column.Type = TdsColumn.NullType Then Return DBNull.Value
        Return Decode(column, raw)
    End Function

    ''' <summary>PLP: a total length (all ones for NULL), then chunks each with its length, then 0.</summary>
    Private Function ReadPlp() As Byte()
        If ReadInt64() = -1 Then Return Nothing
        Dim result As New List(Of Byte)
        Do
            Dim chunk As Integer = ReadInt32()
            If chunk = 0 Then Exit Do
            result.AddRange(ReadBytes(chunk))
        Loop
        Return result.ToArray()
    End Function

    Private Shared Function Decode(column As TdsColumn, raw As Byte()) As Object
        Select Case column.Type
            Case TdsColumn.IntN
                Select Case raw.Length
                    Case 1 : Return raw(0)
                    Case 2 : Return BitConverter.ToInt16(raw, 0)
                    Case 4 : Return BitConverter.ToInt32(raw, 0)
                    Case Else : Return BitConverter.ToInt64(raw, 0)
                End Select
            Case TdsColumn.BitN
                Return raw(0) <> 0
            Case TdsColumn.FloatN
                Return If(raw.Length = 4, CDbl(BitConverter.ToSingle(raw, 0)), BitConverter.ToDouble(raw, 0))
            Case TdsColumn.MoneyN
                ' money: high 32 bits first, then low; both in units of 1/10000.
                Dim units As Long = If(raw.Length = 4, BitConverter.ToInt32(raw, 0),
                                       (CLng(BitConverter.ToInt32(raw, 0)) << 32) Or BitConverter.ToUInt32(raw, 4))
                Return units / 10000D
            Case TdsColumn.DecimalN, TdsColumn.NumericN
                Dim parts(3) As Integer
                For i As Integer = 0 To (raw.Length - 1) \ 4 - 1
                    parts(i) = BitConverter.ToInt32(raw, 1 + 4 * i)
                Next
                ' SqlDecimal.Value throws OverflowException past System.Decimal's range, so
                ' decimal(38) values wider than that fail here, though SQL Server stores them.
                Return New SqlDecimal(column.Precision, column.Scale, raw(0) = 1, parts(0), parts(1), parts(2), parts(3)).Value
            Case TdsColumn.DateTimeN
                If raw.Length = 4 Then
                    Return Base1900.AddDays(BitConverter.ToUInt16(raw, 0)).AddMinutes(BitConverter.ToUInt16(raw, 2))
                End If
                ' datetime: days since 1900 and three-hundredths of a second since midnight.
                Dim milliseconds As Double = Math.Round(BitConverter.ToUInt32(raw, 4) / 0.3)
                Return Base1900.AddDays(BitConverter.ToInt32(raw, 0)).AddMilliseconds(milliseconds)
            Case TdsColumn.DateN
                Return DateTime.MinValue.AddDays(ReadUnsigned(raw, 0, 3))
            Case TdsColumn.TimeN
                Return TimeSpan.FromTicks(TimeTicks(raw, raw.Length, column.Scale))
            Case TdsColumn.DateTime2N
                Dim timeLength As Integer = raw.Length - 3
                Return DateTime.MinValue.AddDays(ReadUnsigned(raw, timeLength, 3)).AddTicks(TimeTicks(raw, timeLength, column.Scale))
            Case TdsColumn.GuidType
                Return New Guid(raw)
            Case TdsColumn.BigVarChar, TdsColumn.BigChar, TdsColumn.Text
                ' The collation read with the type is discarded, so every varchar value is read as
                ' code page 1252, whatever collation the client sent, unlike SQL Server, which
                ' uses the collation's code page.
                Return Encoding.GetEncoding(1252).GetString(raw)
            Case TdsColumn.NVarChar, TdsColumn.NChar, TdsColumn.NText
                Return Encoding.Unicode.GetString(raw)
            Case Else
                Return raw
        End Select
    End Function

    Private Shared Function ReadUnsigned(raw As Byte(), start As Integer, count As Integer) As Long
        Dim value As Long = 0
        For i As Integer = count - 1 To 0 Step -1
            value = (value << 8) Or raw(start + i)
        Next
        Return value
    End Function

    ''' <summary>A time of day in units of 10^-scale seconds, as 100 ns ticks.</summary>
    Private Shared Function TimeTicks(raw As Byte(), count As Integer, scale As Byte) As Long
        Return ReadUnsigned(raw, 0, count) * CLng(Math.Pow(10, 7 - scale))
    End Function
#End Region

End Class
