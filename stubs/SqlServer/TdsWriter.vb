Imports System.Data.SqlTypes
Imports System.Globalization
Imports System.IO
Imports System.Text

''' <summary>
''' Builds a server response: the token stream (LOGINACK, ENVCHANGE, COLMETADATA, ROW, DONE,
''' ERROR...) that TdsSession.Send cuts into packets.
''' </summary>
Public Class TdsWriter

#Region "Tokens and codes"
    Public Const TokenColMetadata As Byte = &H81
    Public Const TokenRow As Byte = &HD1
    Public Const TokenReturnStatus As Byte = &H79
    Public Const TokenError As Byte = &HAA
    Public Const TokenLoginAck As Byte = &HAD
    Public Const TokenEnvChange As Byte = &HE3
    Public Const TokenDone As Byte = &HFD
    Public Const TokenDoneProc As Byte = &HFE
    Public Const TokenDoneInProc As Byte = &HFF

    ' DONE status bits.
    Public Const DoneFinal As Integer = 0
    Public Const DoneMore As Integer = &H1
    Public Const DoneError As Integer = &H2
    Public Const DoneCount As Integer = &H10
    Public Const DoneAttention As Integer = &H20

    ' DONE current-command codes: SqlClient adds the count of any statement but a SELECT to
    ' ExecuteNonQuery's result.
    Public Const CommandSelect As Integer = &HC1
    Public Const CommandInsert As Integer = &HC3
    Public Const CommandUpdate As Integer = &HC5
#End Region

    Private ReadOnly buffer As New MemoryStream()
    Private ReadOnly output As New BinaryWriter(buffer)

    Private Shared ReadOnly Base1900 As New DateTime(1900, 1, 1)

    Public Function ToArray() As Byte()
        Return buffer.ToArray()
    End Function

    Public Sub Append(other As TdsWriter)
        output.Write(other.ToArray())
    End Sub

#Region "Primitives"
    Private Sub Unicode(text As String)
        output.Write(Encoding.Unicode.GetBytes(text))
    End Sub

    Private Sub BVarChar(text As String)
        output.Write(CByte(text.Length))
        Unicode(text)
    End Sub

    Private Sub UsVarChar(text As String)
        output.Write(CUShort(text.Length))
        Unicode(text)
    End Sub

    ''' <summary>A token with a USHORT length before its body.</summary>
    Private Sub Token(token As Byte, body As Action(Of TdsWriter))
        Dim part As New TdsWriter()
        body(part)
        Dim bytes As Byte() = part.ToArray()
        output.Write(token)
        output.Write(CUShort(bytes.Length))
        output.Write(bytes)
    End Sub
#End Region

#Region "Sign-in tokens"
    Public Sub LoginAck()
        Token(TokenLoginAck,
              Sub(t)
                  t.output.Write(CByte(1))                          ' SQL interface
                  ' The version is always TDS 7.4, whatever the client's login asked for, whereas
                  ' SQL Server replies with the version it settles on with that client.
                  t.output.Write(New Byte() {&H74, 0, 0, &H4})      ' TDS 7.4, high byte first
                  t.BVarChar("Microsoft SQL Server")
                  ' The server version reported is always 15.0.2000, where SQL Server reports its
                  ' own running build.
                  t.output.Write(New Byte() {15, 0, &H7, &HD0})     ' 15.0.2000
              End Sub)
    End Sub

    Public Sub EnvChange(type As Byte, newValue As String, oldValue As String)
        Token(TokenEnvChange,
              Sub(t)
                  t.output.Write(type)
                  t.BVarChar(newValue)
                  t.BVarChar(oldValue)
              End Sub)
    End Sub

    Public Sub EnvChangeCollation()
        Token(TokenEnvChange,
              Sub(t)
                  t.output.Write(CByte(7))
                  t.output.Write(CByte(TdsColumn.Collation.Length))
                  t.output.Write(TdsColumn.Collation)
                  t.output.Write(CByte(0))
              End Sub)
    End Sub
#End Region

#Region "Result tokens"
    Public Sub Done(token As Byte, status As Integer, command As Integer, count As Long)
        output.Write(token)
        output.Write(CUShort(status))
        output.Write(CUShort(command))
        output.Write(count)
    End Sub

    Public Sub ErrorMessage(number As Integer, message As String, severity As Byte)
        Token(TokenError,
              Sub(t)
                  t.output.Write(number)
                  ' State is always 1, the server name below is fixed, the procedure is empty and
                  ' the line is always 1, whereas SQL Server reports the error's real state, its
                  ' own name, and the procedure and line where the error arose.
                  t.output.Write(CByte(1))          ' state
                  t.output.Write(severity)
                  t.UsVarChar(message)
                  t.BVarChar("SqlServerStandIn")    ' server
                  t.BVarChar("")                    ' procedure
                  t.output.Write(1)                 ' line
              End Sub)
    End Sub

    Public Sub ReturnStatus(value As Integer)
        output.Write(TokenReturnStatus)
        output.Write(value)
    End Sub

    Public Sub ColMetadata(columns As IList(Of TdsColumn))
        output.Write(TokenColMetadata)
        output.Write(CUShort(columns.Count))
        For Each column As TdsColumn In columns
            output.Write(0UI)                                   ' user type
            ' Flags: nullable 0x01, read/write 0x08, identity 0x10 (read-only).
            Dim flags As Integer = If(column.Nullable, &H1, 0) Or If(column.Identity, &H10, &H8)
            output.Write(CUShort(flags))
            TypeInfo(column)
            BVarChar(column.Name)
        Next
    End Sub

    Private Sub TypeInfo(column As TdsColumn)
        If column.FixedToken <> 0 Then
            output.Write(column.FixedToken)
            Return
        End If
        output.Write(column.Type)
        Select Case column.Type
            Case TdsColumn.DecimalN
                output.Write(CByte(column.Length))
                output.Write(column.Precision)
                output.Write(column.Scale)
            Case TdsColumn.TimeN
                output.Write(column.Scale)
            Case TdsColumn.NVarChar
                output.Write(CUShort(column.Length))
                output.Write(TdsColumn.Collation)
            Case TdsColumn.BigVarBinary
                output.Write(CUShort(column.Length))
            Case Else
                output.Write(CByte(column.Length))
        End Select
    End Sub

    Public Sub Row(columns As IList(Of TdsColumn), values As Object())
        output.Write(TokenRow)
        For i As Integer = 0 To columns.Count - 1
            Value(columns(i), values(i))
        Next
    End Sub

    Private Sub Value(column As TdsColumn, item As Object)
        Dim prefixed As Boolean = column.FixedToken = 0
        If item Is Nothing OrElse TypeOf item Is DBNull Then
            If Not prefixed Then
                Throw New InvalidOperationException($"NULL in the NOT NULL column '{column.Name}'.")
            ElseIf column.IsPlp Then
                output.Write(ULong.MaxValue)
            ElseIf column.HasShortLength Then
                output.Write(UShort.MaxValue)
            Else
                output.Write(CByte(0))
            End If
            Return
        End If

        Select Case column.Type
            Case TdsColumn.IntN
                If prefixed Then output.Write(CByte(column.Length))
                Dim number As Long = Convert.ToInt64(item)
                Select Case column.Length
                    Case 1 : output.Write(CByte(number))
                    Case 2 : output.Write(CShort(number))
                    Case 4 : output.Write(CInt(number))
                    Case Else : output.Write(number)
                End Select
            Case TdsColumn.BitN
                If prefixed Then output.Write(CByte(1))
                output.Write(If(Convert.ToBoolean(item), CByte(1), CByte(0)))
            Case TdsColumn.FloatN
                If prefixed Then output.Write(CByte(8))
                output.Write(Convert.ToDouble(item))
            Case TdsColumn.DecimalN
                ' Sign byte, then the value scaled to the column's scale as a little-endian integer.
                Dim number As SqlDecimal = SqlDecimal.ConvertToPrecScale(New SqlDecimal(Convert.ToDecimal(item)), column.Precision, column.Scale)
                output.Write(CByte(column.Length))
                output.Write(If(number.IsPositive, CByte(1), CByte(0)))
                For i As Integer = 0 To (column.Length - 1) \ 4 - 1
                    output.Write(number.Data(i))
                Next
            Case TdsColumn.DateTimeN
                ' Days since 1900-01-01 and three-hundredths of a second since midnight.
                Dim moment As DateTime = Convert.ToDateTime(item)
                Dim days As Integer = (moment.Date - Base1900).Days
                Dim ticks As Long = CLng(Math.Round(moment.TimeOfDay.TotalMilliseconds * 0.3))
                If ticks >= 300L * 86400 Then
                    days += 1
                    ticks = 0
                End If
                If prefixed Then output.Write(CByte(8))
                output.Write(days)
                output.Write(CUInt(ticks))
            Case TdsColumn.TimeN
                ' time(7): 100 ns units in five bytes.
                output.Write(CByte(5))
                output.Write(BitConverter.GetBytes(DirectCast(item, TimeSpan).Ticks), 0, 5)
            Case TdsColumn.BigVarBinary
                LongValue(column, DirectCast(item, Byte()))
            Case Else
                LongValue(column, Encoding.Unicode.GetBytes(Convert.ToString(item, CultureInfo.InvariantCulture)))
        End Select
    End Sub

    ''' <summary>A character or binary value: USHORT length, or PLP chunks for (max) columns.</summary>
    Private Sub LongValue(column As TdsColumn, bytes As Byte())
        If column.IsPlp Then
            output.Write(CULng(bytes.Length))
            If bytes.Length > 0 Then
                output.Write(bytes.Length)
                output.Write(bytes)
            End If
            output.Write(0)
        Else
            output.Write(CUShort(bytes.Length))
            output.Write(bytes)
        End If
    End Sub
#End Region

End Class
