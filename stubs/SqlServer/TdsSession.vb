Imports System.Data
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports MySqlConnector

''' <summary>
''' One client connection: reads its TDS messages, runs them on its own MariaDB connection and
''' answers with the tokens SqlClient expects.
''' </summary>
Public Class TdsSession

#Region "Message types"
    ''' <summary>
    ''' Serves one client: Run reads whole messages, dispatches them by type, and Send splits each
    ''' reply into packets of the size agreed at login. Login opens the MariaDB connection that all
    ''' later requests share. An "insert bulk" batch must come before the bulk-load message, because
    ''' LoadRows writes to the bulkTable that the batch records.
    ''' </summary>
    Private Const SqlBatch As Byte = 1
    Private Const RpcRequest As Byte = 3
    Private Const TabularResult As Byte = 4
    Private Const Attention As Byte = 6
    Private Const BulkLoad As Byte = 7
    Private Const Login7 As Byte = 16
    Private Const PreLogin As Byte = 18

    Private Const ExecuteSqlProcId As Integer = 10
#End Region

#Region "Fields"
    Private ReadOnly client As TcpClient
    Private ReadOnly stream As NetworkStream
    Private ReadOnly socketPath As String
    Private packetSize As Integer = 4096
    Private db As MySqlConnection
    ''' <summary>The destination table named by the last "insert bulk".</summary>
    Private bulkTable As String
#End Region

#Region "Statements SqlBulkCopy sends"
    Private Shared ReadOnly BulkMetadataBatch As New Regex(
        "^\s*select\s+@@trancount\s*;\s*SET\s+FMTONLY\s+ON\s+select\s+\*\s+from\s+(?<table>.+?)\s+SET\s+FMTONLY\s+OFF\b",
        RegexOptions.IgnoreCase Or RegexOptions.Singleline)
    Private Shared ReadOnly InsertBulk As New Regex(
        "^\s*insert\s+bulk\s+(?<table>(?:\[[^\]]*\]|""[^""]*""|[^\s(])+)", RegexOptions.IgnoreCase)
    Private Shared ReadOnly ProcedureName As New Regex("^\s*(?:\[?dbo\]?\.)?\[?(?<name>[A-Za-z_][\w$]*)\]?\s*;?\s*$")
#End Region

    Public Sub New(client As TcpClient, socketPath As String)
        Me.client = client
        Me.stream = client.GetStream()
        Me.socketPath = socketPath
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Byte
                Dim message As Byte() = ReadMessage(type)
                If message Is Nothing Then Exit Do

                Select Case type
                    Case PreLogin
                        ' The reply offers no encryption, so a client that requires encryption
                        ' cannot connect, whereas SQL Server can negotiate TLS.
                        Send(PreLoginResponse())
                    Case Login7
                        Login(message)
                    Case SqlBatch
                        Dim reader As New TdsReader(message)
                        reader.SkipAllHeaders()
                        Send(Batch(reader.ReadRemainingUnicode()))
                    Case RpcRequest
                        Send(Rpc(New TdsReader(message)))
                    Case BulkLoad
                        Send(LoadRows(New TdsReader(message)))
                    Case Attention
                        ' Each request is answered before the next message is read, so nothing is
                        ' still running to cancel; SQL Server would stop the current batch.
                        Dim w As New TdsWriter()
                        w.Done(TdsWriter.TokenDone, TdsWriter.DoneAttention, 0, 0)
                        Send(w.ToArray())
                    Case Else
                        Send(Guarded(TdsWriter.TokenDone,
                                     Sub(w) Throw New NotSupportedException($"TDS message type {type} is not supported by the stand-in.")))
                End Select
            Loop
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is SocketException
            ' The client went away.
        Catch ex As Exception
            Console.Error.WriteLine(ex)
        Finally
            db?.Dispose()
            client.Dispose()
        End Try
    End Sub

#Region "Packets"
    ''' <summary>A whole message (its packets up to end-of-message), or Nothing when the client closed.</summary>
    Private Function ReadMessage(ByRef type As Byte) As Byte()
        Dim payload As New MemoryStream()
        Dim header(7) As Byte
        Do
            If stream.ReadAtLeast(header, header.Length, throwOnEndOfStream:=False) < header.Length Then Return Nothing
            type = header(0)
            ' The reset-connection bits (0x08, 0x10) of pooled connections are ignored.
            Dim body(((CInt(header(2)) << 8) Or header(3)) - header.Length - 1) As Byte
            stream.ReadExactly(body)
            payload.Write(body)
        Loop Until (header(1) And 1) = 1
        Return payload.ToArray()
    End Function

    Private Sub Send(tokens As Byte())
        Dim offset As Integer = 0
        Dim packetId As Integer = 1
        Do
            Dim count As Integer = Math.Min(packetSize - 8, tokens.Length - offset)
            Dim last As Boolean = offset + count >= tokens.Length
            Dim length As Integer = count + 8
            stream.Write(New Byte() {TabularResult, If(last, CByte(1), CByte(0)), CByte(length >> 8), CByte(length And &HFF), 0, 0, CByte(packetId), 0})
            stream.Write(tokens, offset, count)
            offset += count
            packetId = (packetId + 1) Mod 256
            If last Then Exit Do
        Loop
    End Sub
#End Region

#Region "Sign-in"
    ''' <summary>Version 15.0.2000, encryption not supported, no instance check, no MARS.</summary>
    Private Shared Function PreLoginResponse() As Byte()
        Return New Byte() {
            0, 0, 21, 0, 6,     ' VERSION at 21, 6 bytes
            1, 0, 27, 0, 1,     ' ENCRYPTION at 27
            2, 0, 28, 0, 1,     ' INSTOPT at 28
            4, 0, 29, 0, 1,     ' MARS at 29
            &HFF,
            15, 0, &H7, &HD0, 0, 0,
            2,                  ' ENCRYPT_NOT_SUP
            0,
            0}
    End Function

    ''' <summary>LOGIN7: any user is accepted; the database named in it (default rpes) is opened.</summary>
    Private Sub Login(message As Byte())
        Dim requestedPacketSize As Integer = BitConverter.ToInt32(message, 8)
        Dim database As String = Encoding.Unicode.GetString(message, BitConverter.ToUInt16(message, 68), 2 * BitConverter.ToUInt16(message, 70))
        If database = "" Then database = "rpes"

        Dim w As New TdsWriter()
        Try
            ' The login's user name and password are never read; every session connects to MariaDB
            ' as root.
            Dim builder As New MySqlConnectionStringBuilder With {
                .Server = socketPath, .ConnectionProtocol = MySqlConnectionProtocol.UnixSocket,
                .UserID = "root", .Database = database, .Pooling = False, .AllowUserVariables = True,
                .GuidFormat = MySqlGuidFormat.None, .ConvertZeroDateTime = True, .DefaultCommandTimeout = 0}
            db = New MySqlConnection(builder.ConnectionString)
            db.Open()
        Catch ex As Exception
            w.ErrorMessage(4060, $"Cannot open database ""{database}"" requested by the login. {ex.Message}", 11)
            w.Done(TdsWriter.TokenDone, TdsWriter.DoneError, 0, 0)
            Send(w.ToArray())
            Return
        End Try

        If requestedPacketSize >= 512 AndAlso requestedPacketSize <= 32767 Then packetSize = requestedPacketSize
        w.EnvChange(1, database, "master")
        w.EnvChangeCollation()
        w.EnvChange(2, "us_english", "")
        w.LoginAck()
        w.EnvChange(4, packetSize.ToString(), "4096")
        w.Done(TdsWriter.TokenDone, TdsWriter.DoneFinal, 0, 0)
        Send(w.ToArray())
    End Sub
#End Region

#Region "Requests"
    Private Function Batch(text As String) As Byte()
        Return Guarded(TdsWriter.TokenDone,
            Sub(w)
                Dim metadata As Match = BulkMetadataBatch.Match(text)
                Dim insert As Match = InsertBulk.Match(text)
                If metadata.Success Then
                    BulkMetadata(w, UnquoteName(metadata.Groups("table").Value))
                ElseIf insert.Success Then
                    ' The columns come again, with their types, in the bulk-load message.
                    bulkTable = UnquoteName(insert.Groups("table").Value)
                    w.Done(TdsWriter.TokenDone, TdsWriter.DoneFinal, 0, 0)
                ElseIf IsProcedure(text) Then
                    ' A batch that is only a procedure's name runs it.
                    Execute(w, ProcedureName.Match(text).Groups("name").Value, CommandType.StoredProcedure, New List(Of MySqlParameter), False)
                Else
                    Execute(w, TSql.Translate(text), CommandType.Text, New List(Of MySqlParameter), False)
                End If
            End Sub)
    End Function

    ''' <summary>
    ''' One RPC: sp_executesql (statement, declarations, then the named values) or a stored
    ''' procedure by name, whose parameters MySqlConnector matches by name without the @.
    ''' </summary>
    Private Function Rpc(reader As TdsReader) As Byte()
        Return Guarded(TdsWriter.TokenDoneProc,
            Sub(w)
                reader.SkipAllHeaders()
                Dim nameLength As Integer = reader.ReadUInt16()
                Dim name As String
                If nameLength = &HFFFF Then
                    Dim procId As Integer = reader.ReadUInt16()
                    ' Only sp_executesql is handled by its id; other well-known procedure ids,
                    ' such as sp_prepare, fail here, whereas SQL Server runs them.
                    If procId <> ExecuteSqlProcId Then Throw New NotSupportedException($"System procedure {procId} is not supported by the stand-in.")
                    name = "sp_executesql"
                Else
                    ' Only the last part of a multi-part name is kept, so a schema or database
                    ' prefix is dropped and the procedure is looked up in the current MariaDB
                    ' database.
                    name = UnquoteName(reader.ReadUnicode(nameLength))
                End If
                reader.ReadUInt16()                                 ' option flags

                Dim parameters As New List(Of MySqlParameter)
                While Not reader.AtEnd
                    Dim parameterName As String = reader.ReadBVarChar()
                    ' The status flags, including the output bit, are ignored, and no RETURNVALUE
                    ' token is written, so output parameters get no values back from this stub.
                    reader.ReadByte()                               ' status flags
                    Dim column As TdsColumn = reader.ReadTypeInfo()
                    parameters.Add(New MySqlParameter(parameterName, reader.ReadValue(column)))
                End While

                If name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
                    Dim statement As String = CStr(parameters(0).Value)
                    Execute(w, TSql.Translate(statement), CommandType.Text, parameters.Skip(2).ToList(), True)
                Else
                    Execute(w, name, CommandType.StoredProcedure, parameters, True)
                End If
            End Sub)
    End Function

    ''' <summary>
    ''' Runs a statement batch or procedure and writes every result set, then the rows affected.
    ''' In a procedure or sp_executesql (inProcedure) the statements end with DONEINPROC and the
    ''' call with RETURNSTATUS and DONEPROC, as SQL Server sends them.
    ''' </summary>
    Private Sub Execute(w As TdsWriter, sql As String, type As CommandType, parameters As List(Of MySqlParameter), inProcedure As Boolean)
        Dim statementDone As Byte = If(inProcedure, TdsWriter.TokenDoneInProc, TdsWriter.TokenDone)
        Dim affected As Integer = -1
        If sql.Trim() <> "" Then
            Using command As New MySqlCommand(sql, db) With {.CommandType = type}
                command.Parameters.AddRange(parameters.ToArray())
                ' Prepared, so the values travel apart from the statement text.
                If parameters.Count > 0 Then command.Prepare()
                Using reader As MySqlDataReader = command.ExecuteReader()
                    Do
                        If reader.FieldCount > 0 Then WriteResult(w, reader, statementDone)
                    Loop While reader.NextResult()
                    ' RecordsAffected is one figure for the whole command, so a batch of several
                    ' statements gets a single count instead of the one DONE per statement that
                    ' SQL Server sends.
                    affected = reader.RecordsAffected
                End Using
            End Using
        End If

        If inProcedure Then
            If affected >= 0 Then w.Done(TdsWriter.TokenDoneInProc, TdsWriter.DoneMore Or TdsWriter.DoneCount, TdsWriter.CommandUpdate, affected)
            ' The status is always 0 here, whereas SQL Server returns the value of the procedure's
            ' RETURN statement.
            w.ReturnStatus(0)
            w.Done(TdsWriter.TokenDoneProc, TdsWriter.DoneFinal, 0, 0)
        ElseIf affected >= 0 Then
            w.Done(TdsWriter.TokenDone, TdsWriter.DoneCount, TdsWriter.CommandUpdate, affected)
        Else
            w.Done(TdsWriter.TokenDone, TdsWriter.DoneFinal, 0, 0)
        End If
    End Sub

    ''' <summary>One result set; it is written whole or not at all, so an error cannot cut a row.</summary>
    Private Shared Sub WriteResult(w As TdsWriter, reader As MySqlDataReader, done As Byte)
        Dim columns As List(Of TdsColumn) = Describe(reader)
        Dim part As New TdsWriter()
        part.ColMetadata(columns)
        Dim values(columns.Count - 1) As Object
        Dim count As Long = 0
        While reader.Read()
            reader.GetValues(values)
            part.Row(columns, values)
            count += 1
        End While
        part.Done(done, TdsWriter.DoneMore Or TdsWriter.DoneCount, TdsWriter.CommandSelect, count)
        w.Append(part)
    End Sub

    Private Shared Function Describe(reader As MySqlDataReader) As List(Of TdsColumn)
        Dim schema = reader.GetColumnSchema()
        Dim columns As New List(Of TdsColumn)
        For i As Integer = 0 To reader.FieldCount - 1
            columns.Add(TdsColumn.FromMySql(schema(i), reader.GetFieldType(i)))
        Next
        Return columns
    End Function

    ''' <summary>True when the batch is only the name of a procedure of the current database.</summary>
    Private Function IsProcedure(text As String) As Boolean
        Dim m As Match = ProcedureName.Match(text)
        If Not m.Success Then Return False
        Using command As New MySqlCommand("SELECT COUNT(*) FROM information_schema.routines " &
                                          "WHERE routine_schema = DATABASE() AND routine_type = 'PROCEDURE' AND routine_name = @name", db)
            command.Parameters.AddWithValue("@name", m.Groups("name").Value)
            Return Convert.ToInt64(command.ExecuteScalar()) > 0
        End Using
    End Function

    ''' <summary>
    ''' Runs the writing of a response; an exception becomes an ERROR token (severity 16) and a
    ''' DONE with the error bit, so the client raises SqlException and the connection stays usable.
    ''' </summary>
    Private Shared Function Guarded(finalToken As Byte, body As Action(Of TdsWriter)) As Byte()
        Dim w As New TdsWriter()
        Try
            body(w)
        Catch ex As Exception
            ' MariaDB's own errors are the client's business; anything else is logged as well.
            If Not TypeOf ex Is MySqlException Then Console.Error.WriteLine(ex)
            ' MariaDB's error numbers pass through unchanged, so SqlException.Number carries
            ' MariaDB codes rather than SQL Server's; other failures get 50000.
            Dim number As Integer = If(TypeOf ex Is MySqlException, DirectCast(ex, MySqlException).Number, 50000)
            w.ErrorMessage(number, ex.Message, 16)
            w.Done(finalToken, TdsWriter.DoneError, 0, 0)
        End Try
        Return w.ToArray()
    End Function
#End Region

#Region "Bulk copy"
    ''' <summary>
    ''' The answer to SqlBulkCopy's first batch: @@trancount (0), the destination's columns with no
    ''' rows, and the collation of each column as sp_tablecollations_100 gives it.
    ''' </summary>
    Private Sub BulkMetadata(w As TdsWriter, table As String)
        Dim columns As List(Of TdsColumn)
        Using command As New MySqlCommand($"SELECT * FROM {QuoteName(table)} LIMIT 0", db)
            Using reader As MySqlDataReader = command.ExecuteReader()
                columns = Describe(reader)
            End Using
        End Using

        Dim tranCount As New List(Of TdsColumn) From {New TdsColumn("", TdsColumn.IntN, 4, False)}
        w.ColMetadata(tranCount)
        ' This is always 0 here, whatever transaction is open.
        w.Row(tranCount, New Object() {0})
        w.Done(TdsWriter.TokenDone, TdsWriter.DoneMore Or TdsWriter.DoneCount, TdsWriter.CommandSelect, 1)

        w.ColMetadata(columns)
        w.Done(TdsWriter.TokenDone, TdsWriter.DoneMore Or TdsWriter.DoneCount, TdsWriter.CommandSelect, 0)

        Dim collations As New List(Of TdsColumn) From {
            New TdsColumn("colid", TdsColumn.IntN, 4, False), TdsColumn.NewNVarChar("name", 128),
            New TdsColumn("tds_collation_100", TdsColumn.BigVarBinary, 5), TdsColumn.NewNVarChar("collation_100", 128)}
        w.ColMetadata(collations)
        For i As Integer = 0 To columns.Count - 1
            Dim character As Boolean = columns(i).IsCharacter
            ' Every character column is given SQL_Latin1_General_CP1_CI_AS, whatever collation the
            ' MariaDB column has.
            w.Row(collations, New Object() {i + 1, columns(i).Name,
                                            If(character, TdsColumn.Collation, Nothing),
                                            If(character, TdsColumn.CollationName, Nothing)})
        Next
        w.Done(TdsWriter.TokenDone, TdsWriter.DoneCount, TdsWriter.CommandSelect, columns.Count)
    End Sub

    ''' <summary>
    ''' The bulk-load message: COLMETADATA of the copied columns, one ROW token per row, DONE. The
    ''' rows are inserted into the table of the last "insert bulk", all or none.
    ''' </summary>
    Private Function LoadRows(reader As TdsReader) As Byte()
        Return Guarded(TdsWriter.TokenDone,
            Sub(w)
                If reader.ReadByte() <> TdsWriter.TokenColMetadata Then Throw New InvalidDataException("The bulk-load message does not start with its column metadata.")
                Dim columns As New List(Of TdsColumn)
                For i As Integer = 1 To reader.ReadUInt16()
                    reader.ReadInt32()                              ' user type
                    reader.ReadUInt16()                             ' flags
                    Dim column As TdsColumn = reader.ReadTypeInfo()
                    column.Name = reader.ReadBVarChar()
                    columns.Add(column)
                Next

                Dim names As String = String.Join(", ", columns.Select(Function(c) QuoteName(c.Name)))
                Dim markers As String = String.Join(", ", columns.Select(Function(c, i) "@p" & i))
                Dim rows As Long = 0
                Using transaction As MySqlTransaction = db.BeginTransaction()
                    Using command As New MySqlCommand($"INSERT INTO {QuoteName(bulkTable)} ({names}) VALUES ({markers})", db, transaction)
                        For i As Integer = 0 To columns.Count - 1
                            command.Parameters.Add(New MySqlParameter("@p" & i, Nothing))
                        Next
                        command.Prepare()
                        While reader.ReadByte() = TdsWriter.TokenRow
                            For i As Integer = 0 To columns.Count - 1
                                command.Parameters(i).Value = reader.ReadValue(columns(i))
                            Next
                            command.ExecuteNonQuery()
                            rows += 1
                        End While
                    End Using
                    transaction.Commit()
                End Using
                w.Done(TdsWriter.TokenDone, TdsWriter.DoneCount, TdsWriter.CommandInsert, rows)
            End Sub)
    End Function
#End Region

#Region "Names"
    ''' <summary>The last part of a possibly multi-part, bracketed or quoted name.</summary>
    Private Shared Function UnquoteName(name As String) As String
        Dim parts As MatchCollection = Regex.Matches(name.Trim(), "\[(?:[^\]]|\]\])*\]|""[^""]*""|[^.]+")
        Dim last As String = parts(parts.Count - 1).Value
        If last.StartsWith("[") Then Return last.Substring(1, last.Length - 2).Replace("]]", "]")
        Return last.Trim(""""c)
    End Function

    Private Shared Function QuoteName(name As String) As String
        Return "`" & name.Replace("`", "``") & "`"
    End Function
#End Region

End Class
