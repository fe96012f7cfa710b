' Stand-in for SQL Server that hands requests to MariaDB: rewrites the few T-SQL forms MariaDB does not read.
Imports System.Text
Imports System.Text.RegularExpressions

Module SqlText
    ' "procname", "procname @a, @b" (EXEC shorthand without EXEC)
    Private ReadOnly Shorthand As New Regex("^\s*([A-Za-z_][\w$.]*)\s*(@\w+\s*(,\s*@\w+\s*)*)?;?\s*$")
    ' 'alias' = expr  /  'alias' =( expr )
    Private ReadOnly QuotedAlias As New Regex("^(\s*)'([^']*)'\s*=\s*(.*?)(\s*)$", RegexOptions.Singleline)

    Function Rewrite(sql As String) As String
        Dim m = Shorthand.Match(sql)
        ' The named arguments are dropped: "spLista @id, @nome" becomes "CALL spLista()", and the
        ' procedure sees values only as session variables that TdsSession may have set, whereas
        ' SQL Server passes them as arguments.
        If m.Success Then Return "CALL " & m.Groups(1).Value & "()"
        Return RewriteSelectList(sql)
    End Function

    ' Splits the select list at top-level commas (up to the top-level FROM) and rewrites 'alias' = expr items.
    Private Function RewriteSelectList(sql As String) As String
        Dim start = sql.Length - sql.TrimStart().Length
        If Not sql.Substring(start).StartsWith("select", StringComparison.OrdinalIgnoreCase) Then Return sql
        Dim pos = start + 6
        Dim items As New List(Of String)
        Dim itemStart = pos, depth = 0, quoted = False, stopAt = sql.Length
        While pos < sql.Length
            Dim c = sql(pos)
            If c = "'"c Then
                quoted = Not quoted
            ElseIf Not quoted Then
                If c = "("c Then depth += 1
                If c = ")"c Then depth -= 1
                If depth = 0 AndAlso c = ","c Then items.Add(sql.Substring(itemStart, pos - itemStart)) : itemStart = pos + 1
                If depth = 0 AndAlso IsWordAt(sql, pos, "from") Then stopAt = pos : Exit While
            End If
            pos += 1
        End While
        items.Add(sql.Substring(itemStart, stopAt - itemStart))
        Dim changed = False
        For i = 0 To items.Count - 1
            Dim m = QuotedAlias.Match(items(i))
            If m.Success Then
                items(i) = m.Groups(1).Value & Concat(m.Groups(3).Value) & " AS `" & m.Groups(2).Value & "`" & m.Groups(4).Value
                changed = True
            End If
        Next
        If Not changed Then Return sql
        Return sql.Substring(0, start + 6) & String.Join(",", items) & " " & sql.Substring(stopAt)
    End Function

    ' ( a + ' ' + b ) -> CONCAT(a, ' ', b) when one of the joined parts is a string literal.
    Private Function Concat(expr As String) As String
        Dim e = expr.Trim()
        Dim parts = Split(e, "+"c)
        If parts.Count = 1 AndAlso e.StartsWith("(") AndAlso e.EndsWith(")") Then parts = Split(e.Substring(1, e.Length - 2), "+"c)
        ' A + with no string literal among its parts is left as it is, and MariaDB adds such
        ' operands as numbers where SQL Server joins strings; (a + ' ' + b) becomes CONCAT(a, ' ',
        ' b), but (a + b) stays.
        If parts.Count < 2 OrElse Not parts.Exists(Function(p) p.Trim().StartsWith("'")) Then Return expr
        Return "CONCAT(" & String.Join(", ", parts.ConvertAll(Function(p) p.Trim())) & ")"
    End Function

    ' Splits at a separator outside quotes and parentheses.
    Private Function Split(s As String, sep As Char) As List(Of String)
        Dim parts As New List(Of String)
        Dim depth = 0, quoted = False, last = 0
        For i = 0 To s.Length - 1
            Dim c = s(i)
            If c = "'"c Then quoted = Not quoted
            If Not quoted AndAlso c = "("c Then depth += 1
            If Not quoted AndAlso c = ")"c Then depth -= 1
            If Not quoted AndAlso depth = 0 AndAlso c = sep Then parts.Add(s.Substring(last, i - last)) : last = i + 1
        Next
        parts.Add(s.Substring(last))
        Return parts
    End Function

    Private Function IsWordAt(s As String, i As Integer, word As String) As Boolean
        If i + word.Length > s.Length OrElse String.Compare(s, i, word, 0, word.Length, StringComparison.OrdinalIgnoreCase) <> 0 Then Return False
        Dim before = If(i = 0, " "c, s(i - 1)), after = If(i + word.Length >= s.Length, " "c, s(i + word.Length))
        Return Not (Char.IsLetterOrDigit(before) OrElse before = "_"c OrElse Char.IsLetterOrDigit(after) OrElse after = "_"c)
    End Function
End Module
