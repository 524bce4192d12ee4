' Stand-in for Microsoft SQL Server (TDS 7.4 over SQLite): splits a T-SQL batch into statements and
' rewrites the T-SQL that the programs send and SQLite does not take.
Public Module TSql
    Private Const Mark1 As Char = ChrW(&HE000), Mark2 As Char = ChrW(&HE001)
    Private Const Opts As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline
    Private ReadOnly Now_ As String = "(strftime('%Y-%m-%d %H:%M:%f','now','localtime'))"

    ''' <summary>The statements of a batch (separated by ; or GO lines, comments dropped), rewritten for SQLite.</summary>
    Public Function Translate(batch As String) As List(Of String)
        Dim result As New List(Of String), quoted As New List(Of String), sb As New StringBuilder()
        Dim s = Regex.Replace(batch, "^[ \t]*GO[ \t]*\r?$", ";", RegexOptions.IgnoreCase Or RegexOptions.Multiline)
        Dim i = 0
        While i < s.Length
            Dim c = s(i)
            If c = "-"c AndAlso i + 1 < s.Length AndAlso s(i + 1) = "-"c Then
                While i < s.Length AndAlso s(i) <> vbLf : i += 1 : End While
            ElseIf c = "/"c AndAlso i + 1 < s.Length AndAlso s(i + 1) = "*"c Then
                Dim e = s.IndexOf("*/", i + 2)
                i = If(e < 0, s.Length, e + 2)
                sb.Append(" "c)
            ElseIf c = "'"c OrElse c = """"c OrElse c = "["c Then
                Dim close = If(c = "["c, "]"c, c), j = i + 1, text As New StringBuilder()
                While j < s.Length
                    If s(j) = close Then
                        If j + 1 < s.Length AndAlso s(j + 1) = close Then text.Append(close) : j += 2 : Continue While
                        Exit While
                    End If
                    text.Append(s(j)) : j += 1
                End While
                ' N'...' is a plain string literal in SQLite.
                If c = "'"c AndAlso sb.Length > 0 AndAlso Char.ToUpperInvariant(sb(sb.Length - 1)) = "N"c AndAlso
                   (sb.Length = 1 OrElse Not (Char.IsLetterOrDigit(sb(sb.Length - 2)) OrElse sb(sb.Length - 2) = "_"c)) Then sb.Length -= 1
                sb.Append(Mark1).Append(quoted.Count).Append(Mark2)
                quoted.Add(If(c = "'"c, "'" & text.Replace("'", "''").ToString() & "'", """" & text.Replace("""", """""").ToString() & """"))
                i = j + 1
            ElseIf c = ";"c Then
                Add(result, sb.ToString(), quoted) : sb.Clear() : i += 1
            Else
                sb.Append(c) : i += 1
            End If
        End While
        Add(result, sb.ToString(), quoted)
        Return result
    End Function

    Private Sub Add(result As List(Of String), stmt As String, quoted As List(Of String))
        If stmt.Trim() = "" Then Return
        stmt = Rewrite(stmt.Trim())
        result.Add(Regex.Replace(stmt, Mark1 & "(\d+)" & Mark2, Function(m) quoted(CInt(m.Groups(1).Value))))
    End Sub

    Private Function Rewrite(s As String) As String
        s = Regex.Replace(s, "^(BEGIN|COMMIT|ROLLBACK)\s+TRAN(SACTION)?\b", "$1", Opts)
        s = Regex.Replace(s, "\bGETDATE\s*\(\s*\)", Now_, Opts)
        s = Regex.Replace(s, "(\bSCOPE_IDENTITY\s*\(\s*\)|@@IDENTITY\b)", "last_insert_rowid()", Opts)
        s = Regex.Replace(s, "\bISNULL\s*\(", "IFNULL(", Opts)
        s = Regex.Replace(s, "\bLEN\s*\(", "length(", Opts)
        s = Regex.Replace(s, "^SELECT\s+(DISTINCT\s+)?TOP\s*\(?\s*(\d+)\s*\)?\s+(.*)$", "SELECT $1$3 LIMIT $2", Opts)
        ' update a set a.X=b.Y from T2 a JOIN T1 b ON (cond) -> UPDATE T2 AS a SET X=b.Y FROM T1 AS b WHERE (cond)
        Dim m = Regex.Match(s, "^UPDATE\s+(\w+)\s+SET\s+(.*?)\s+FROM\s+(\S+)\s+(?:AS\s+)?(\w+)\s+(?:INNER\s+)?JOIN\s+(\S+)\s+(?:AS\s+)?(\w+)\s+ON\s+(.*)$", Opts)
        If m.Success AndAlso String.Equals(m.Groups(1).Value, m.Groups(4).Value, StringComparison.OrdinalIgnoreCase) Then
            Dim alias_ = Regex.Escape(m.Groups(1).Value)
            Dim sets = Regex.Replace(m.Groups(2).Value, "(^|,)(\s*)" & alias_ & "\s*\.\s*", "$1$2", Opts)
            Dim cond = m.Groups(7).Value
            Dim w = Regex.Match(cond, "\bWHERE\b", Opts)
            If w.Success Then cond = $"({cond.Substring(0, w.Index)}) AND ({cond.Substring(w.Index + 5)})"
            s = $"UPDATE {m.Groups(3).Value} AS {m.Groups(4).Value} SET {sets} FROM {m.Groups(5).Value} AS {m.Groups(6).Value} WHERE {cond}"
        End If
        If Regex.IsMatch(s, "^CREATE\s+TABLE\b", Opts) Then
            ' Declared in lower case, so that the result columns tell it from the storage class INTEGER of an expression.
            s = Regex.Replace(s, "\b(big)?int\s+identity\b(\s*\(\s*\d+\s*,\s*\d+\s*\))?(\s+not\s+null)?(\s+primary\s+key)?", "integer PRIMARY KEY AUTOINCREMENT", Opts)
            ' Text columns compare as SQL Server's default collation does: ignoring case and trailing spaces.
            s = Regex.Replace(s, "\b(n?varchar|n?char|n?text)\b(\s*\(\s*(\d+|max)\s*\))?",
                              Function(t) t.Groups(1).Value & If(t.Groups(3).Value.ToLowerInvariant() = "max", "", t.Groups(2).Value) & " COLLATE SQLSERVER", Opts)
            ' Date columns compare with text as dates, as SQL Server converts the text to the column's type.
            s = Regex.Replace(s, "\b(small)?datetime\b", "$0 COLLATE SQLDATE", Opts)
        End If
        Return s
    End Function
End Module
