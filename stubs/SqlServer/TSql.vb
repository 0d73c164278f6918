Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Rewrites the T-SQL forms that MariaDB lacks, statement by statement; everything else passes
''' unchanged. Covered: SELECT TOP n (as LIMIT n), CAST(.. AS NUMERIC(p,s)) (as DECIMAL), + beside
''' a string literal (as CONCAT), information_schema.columns/tables (limited to the current
''' database, as SQL Server's views are) and session options MariaDB has no use for (dropped).
''' </summary>
Public Module TSql

    Private Const Options As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline

    Private ReadOnly SessionOption As New Regex(
        "^\s*(SET\s+(NOCOUNT|ANSI_\w+|ARITHABORT|QUOTED_IDENTIFIER|CONCAT_NULL_YIELDS_NULL|NUMERIC_ROUNDABORT|" &
        "XACT_ABORT|FMTONLY|NO_BROWSETABLE|IMPLICIT_TRANSACTIONS|TEXTSIZE|DATEFORMAT|DATEFIRST|LOCK_TIMEOUT|" &
        "CURSOR_CLOSE_ON_COMMIT)\b|EXEC(UTE)?\s+sp_reset_connection\b)", Options)

    Private ReadOnly TopClause As New Regex("^(\s*SELECT\s+(?:DISTINCT\s+)?)TOP\s*\(?\s*(\d+)\s*\)?\s+", Options)

    Private ReadOnly NumericCast As New Regex("\bAS\s+NUMERIC\s*\(", Options)

    Private ReadOnly SchemaView As New Regex(
        "\binformation_schema\s*\.\s*(columns|tables)\b" &
        "(?:\s+(?:AS\s+)?(?!(?:WHERE|ORDER|GROUP|HAVING|LIMIT|UNION|JOIN|INNER|LEFT|RIGHT|CROSS|ON)\b)(\w+))?", Options)

    ' An operand of +: a string literal, a name or number (maybe a call with flat arguments) or a
    ' flat parenthesised expression. A lone literal is matched too, so that the scan never starts
    ' inside one.
    Private Const Operand As String = "(?:N?'(?:[^']|'')*'|[\w@.]+(?:\s*\([^()]*\))?|\([^()]*\))"
    Private ReadOnly OperandPattern As New Regex(Operand, Options)
    Private ReadOnly PlusChain As New Regex(Operand & "(?:\s*\+\s*" & Operand & ")*", Options)

    ''' <summary>The batch in MariaDB's dialect; empty when nothing is left to run.</summary>
    Public Function Translate(batch As String) As String
        Dim statements As New List(Of String)
        For Each statement As String In SplitStatements(batch)
            If Not SessionOption.IsMatch(statement) Then statements.Add(TranslateStatement(statement))
        Next
        Return String.Join(";" & vbLf, statements)
    End Function

    Private Function TranslateStatement(sql As String) As String
        sql = SchemaView.Replace(sql,
            Function(m) $"(SELECT * FROM information_schema.{m.Groups(1).Value} WHERE table_schema = DATABASE()) AS " &
                        If(m.Groups(2).Success, m.Groups(2).Value, $"`{m.Groups(1).Value}`"))
        sql = NumericCast.Replace(sql, "AS DECIMAL(")
        sql = PlusChain.Replace(sql, AddressOf Concatenation)

        Dim top As Match = TopClause.Match(sql)
        If top.Success Then
            sql = top.Groups(1).Value & sql.Substring(top.Length).TrimEnd() & " LIMIT " & top.Groups(2).Value
        End If
        Return sql
    End Function

    ''' <summary>a + 'x' + b becomes CONCAT(a, 'x', b) when one operand is a string literal.</summary>
    Private Function Concatenation(chain As Match) As String
        Dim operands As New List(Of String)
        For Each item As Match In OperandPattern.Matches(chain.Value)
            operands.Add(item.Value)
        Next
        If operands.Count < 2 OrElse Not operands.Any(Function(o) o.StartsWith("'") OrElse o.StartsWith("N'", StringComparison.OrdinalIgnoreCase)) Then
            Return chain.Value
        End If
        Return "CONCAT(" & String.Join(", ", operands) & ")"
    End Function

    ''' <summary>Splits at semicolons outside quotes and parentheses; blank statements are dropped.</summary>
    Public Function SplitStatements(batch As String) As List(Of String)
        Dim statements As New List(Of String)
        Dim current As New StringBuilder()
        Dim quote As Char = Nothing
        Dim depth As Integer = 0
        For Each c As Char In batch
            If quote <> Nothing Then
                If c = quote Then quote = Nothing
            ElseIf c = "'"c OrElse c = """"c OrElse c = "`"c Then
                quote = c
            ElseIf c = "("c Then
                depth += 1
            ElseIf c = ")"c Then
                depth -= 1
            ElseIf c = ";"c AndAlso depth = 0 Then
                statements.Add(current.ToString())
                current.Clear()
                Continue For
            End If
            current.Append(c)
        Next
        statements.Add(current.ToString())
        statements.RemoveAll(Function(s) String.IsNullOrWhiteSpace(s))
        Return statements
    End Function

End Module
