' Part of the Jet 4.0 stand-in (see OleDbConnection.vb): turns Jet SQL, as the program writes
' it, into SQLite SQL, and reads Data Source from a Jet connection string.
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Global.System.Data.OleDb

    Friend Module JetSql
        Private Const I As RegexOptions = RegexOptions.IgnoreCase
        Private ReadOnly DateLiteral As New Regex("#(\d{4}-\d\d-\d\d)(?:[ T](\d\d:\d\d:\d\d))?#")
        Private ReadOnly BoolLiteral As New Regex("\b(TRUE|FALSE)\b", I)
        Private ReadOnly FormatMonth As New Regex("\bFORMAT\s*\(([^,()']+),\s*'yyyy/MM'\s*\)", I)

        ''' <summary>
        ''' The file of a Jet connection string, with \ turned into the local separator.
        ''' </summary>
        Friend Function DataSource(ByVal connectionString As String) As String
            Dim m As Match = Regex.Match(connectionString, "Data Source\s*=\s*([^;]*)", I)
            Return m.Groups(1).Value.Trim().Replace("\"c, IO.Path.DirectorySeparatorChar)
        End Function

        ''' <summary>
        ''' Gives Nothing for a statement SQLite needs no work for (ALTER COLUMN: SQLite columns
        ''' take values of any width).
        ''' </summary>
        Friend Function Translate(ByVal sql As String) As String
            Dim s As String = sql.Trim()
            If Regex.IsMatch(s, "^(CREATE|ALTER)\s+TABLE\b", I) Then Return TranslateDdl(s)
            ' #yyyy-MM-dd HH:mm:ss#, #yyyy-MM-dd# and #yyyy-MM-ddTHH:mm:ss# become the text the
            ' dates are stored as; True/False become Jet's -1/0.
            s = OutsideLiterals(s, Function(code) BoolLiteral.Replace(DateLiteral.Replace(code, _
                    Function(m) "'" & m.Groups(1).Value & " " & If(m.Groups(2).Success, m.Groups(2).Value, "00:00:00") & "'"), _
                    Function(m) If(m.Value.ToUpperInvariant() = "TRUE", "-1", "0")))
            s = FormatMonth.Replace(s, "strftime('%Y/%m', $1)")
            s = UnwrapUnionMembers(s)
            s = DropOrderBeforeUnion(s)
            s = NumberUnionOrder(s)
            s = TopWithTies(s)
            Return AddInsertColumns(s)
        End Function

        Private Function TranslateDdl(ByVal s As String) As String
            If Regex.IsMatch(s, "^ALTER\s+TABLE\s+\S+\s+ALTER\s+COLUMN\b", I) Then Return Nothing
            Dim pk As Match = Regex.Match(s, "^ALTER\s+TABLE\s+(\S+)\s+ADD\s+PRIMARY\s+KEY\s*(\(.*\))$", I)
            If pk.Success Then
                Return "CREATE UNIQUE INDEX [" & pk.Groups(1).Value.Trim("["c, "]"c) & "_PK] ON " & pk.Groups(1).Value & " " & pk.Groups(2).Value
            End If
            ' Jet type names; a Yes/No field holds No when no value is given.
            Return OutsideLiterals(s, Function(code)
                                          code = Regex.Replace(code, "\b(LONG|SHORT|COUNTER|BYTE)\b", "INTEGER", I)
                                          code = Regex.Replace(code, "\b(YESNO|BIT)\b", "BOOLEAN DEFAULT 0", I)
                                          code = Regex.Replace(code, "\bDATE\b", "DATETIME", I)
                                          code = Regex.Replace(code, "\bSINGLE\b", "REAL", I)
                                          code = Regex.Replace(code, "\bMEMO\b", "TEXT COLLATE NOCASE", I)
                                          Return Regex.Replace(code, "\b(?:CHAR|VARCHAR|TEXT)\s*(\(\s*\d+\s*\))", "VARCHAR$1 COLLATE NOCASE", I)
                                      End Function)
        End Function

        ''' <summary>
        ''' Jet takes a parenthesised member after UNION; SQLite does not. A member that holds a
        ''' UNION or ORDER BY of its own becomes SELECT * FROM (...), any other loses its brackets.
        ''' </summary>
        Private Function UnwrapUnionMembers(ByVal s As String) As String
            Do
                Dim mask As String = Masked(s)
                Dim m As Match = Regex.Match(mask, "\bUNION(\s+ALL)?\s*\(", I)
                If Not m.Success Then Return s
                Dim open As Integer = m.Index + m.Length - 1
                Dim close As Integer = EndOfLevel(mask, open + 1, False)
                If TopLevel(mask, open + 1, close, "\b(UNION|ORDER\s+BY)\b") IsNot Nothing Then
                    s = s.Substring(0, open) & "SELECT * FROM (" & s.Substring(open + 1)
                Else
                    s = s.Substring(0, open) & " " & s.Substring(open + 1, close - open - 1) & " " & s.Substring(close + 1)
                End If
            Loop
        End Function

        ''' <summary>
        ''' Jet takes ORDER BY in a member before UNION; SQLite only at the end. It is dropped there.
        ''' </summary>
        Private Function DropOrderBeforeUnion(ByVal s As String) As String
            Dim found As Boolean
            Do
                found = False
                Dim mask As String = Masked(s)
                For Each u As Match In Regex.Matches(mask, "\bUNION\b", I)
                    ' The member before this UNION starts after the previous UNION or the "(" of
                    ' its level.
                    Dim level As Integer = 0
                    Dim p As Integer = u.Index - 1
                    While p >= 0
                        If mask(p) = ")"c Then level += 1
                        If mask(p) = "("c Then
                            If level = 0 Then Exit While
                            level -= 1
                        End If
                        If level = 0 AndAlso p >= 4 AndAlso String.Compare(mask.Substring(p - 4, 5), "UNION", True) = 0 Then Exit While
                        p -= 1
                    End While
                    Dim order As Match = TopLevel(mask, p + 1, u.Index, "\bORDER\s+BY\b")
                    If order IsNot Nothing Then
                        s = s.Substring(0, order.Index) & " " & s.Substring(u.Index)
                        found = True
                        Exit For
                    End If
                Next
            Loop While found
            Return s
        End Function

        ''' <summary>
        ''' SELECT TOP n ... ORDER BY keys gives, as in Jet, every row that ties with the n-th:
        ''' the rows whose keys are among the first n keys. Without ORDER BY it is LIMIT n.
        ''' </summary>
        Private Function TopWithTies(ByVal s As String) As String
            Do
                Dim mask As String = Masked(s)
                Dim m As Match = Regex.Match(mask, "\bSELECT\s+TOP\s+(\d+)\s", I)
                If Not m.Success Then Return s
                Dim n As String = m.Groups(1).Value
                Dim start As Integer = m.Index + m.Length
                Dim e As Integer = EndOfLevel(mask, start, True)
                Dim order As Match = TopLevel(mask, start, e, "\bORDER\s+BY\b")
                Dim text As String
                If order Is Nothing Then
                    text = "SELECT " & s.Substring(start, e - start) & " LIMIT " & n & " "
                Else
                    Dim from As Match = TopLevel(mask, start, order.Index, "\bFROM\b")
                    Dim where As Match = TopLevel(mask, start, order.Index, "\bWHERE\b")
                    Dim source As String = s.Substring(from.Index, If(where Is Nothing, order.Index, where.Index) - from.Index)
                    Dim condition As String = ""
                    If where IsNot Nothing Then condition = "(" & s.Substring(where.Index + 5, order.Index - where.Index - 5) & ") AND "
                    Dim keys As String = s.Substring(order.Index + order.Length, e - order.Index - order.Length)
                    Dim keyList As New List(Of String)
                    For Each key As String In SplitTopLevel(keys)
                        keyList.Add(Regex.Replace(key, "\s+(ASC|DESC)\s*$", "", I).Trim())
                    Next
                    Dim keyExprs As String = String.Join(", ", keyList)
                    text = "SELECT " & s.Substring(start, from.Index - start) & source & " WHERE " & condition & _
                           "(" & keyExprs & ") IN (SELECT " & keyExprs & " " & source & " WHERE " & condition & _
                           "1 ORDER BY " & keys & " LIMIT " & n & ") ORDER BY " & keys
                End If
                s = s.Substring(0, m.Index) & text & s.Substring(e)
            Loop
        End Function

        ''' <summary>
        ''' Jet takes the names of a UNION's result columns in its ORDER BY, also written with the
        ''' table in front (TD.SERIAL_NO); SQLite may not find them. They become column numbers.
        ''' </summary>
        Private Function NumberUnionOrder(ByVal s As String) As String
            Dim mask As String = Masked(s)
            If TopLevel(mask, 0, mask.Length, "\bUNION\b") Is Nothing Then Return s
            Dim order As Match = TopLevel(mask, 0, mask.Length, "\bORDER\s+BY\b")
            Dim first As Match = Regex.Match(mask, "^SELECT\s+(DISTINCT\s+)?", I)
            If order Is Nothing OrElse Not first.Success Then Return s
            Dim names As List(Of String) = OutputNames(s, first.Length)
            Dim terms As New List(Of String)
            For Each term As String In SplitTopLevel(s.Substring(order.Index + order.Length))
                Dim key As Match = Regex.Match(term, "^\s*(.*?)(\s+(ASC|DESC))?\s*$", I)
                Dim name As String = key.Groups(1).Value
                name = name.Substring(name.LastIndexOf("."c) + 1).Trim("["c, "]"c)
                Dim k As Integer = names.FindIndex(Function(n) String.Compare(n.Trim("["c, "]"c), name, True) = 0)
                If k >= 0 Then term = " " & (k + 1) & key.Groups(2).Value
                terms.Add(term)
            Next
            Return s.Substring(0, order.Index + order.Length) & String.Join(",", terms)
        End Function

        ''' <summary>
        ''' Jet matches INSERT INTO t SELECT ... by column name; SQLite by position. The output
        ''' names of the SELECT become the column list.
        ''' </summary>
        Private Function AddInsertColumns(ByVal s As String) As String
            Dim m As Match = Regex.Match(Masked(s), "^INSERT\s+INTO\s+\S+\s+(?=SELECT\s)", I)
            If Not m.Success Then Return s
            Return s.Substring(0, m.Index + m.Length) & "(" & String.Join(", ", OutputNames(s, m.Index + m.Length + 6)) & ") " & s.Substring(m.Index + m.Length)
        End Function

        ''' <summary>
        ''' Names of the result columns of the select list that starts at start: the AS name, or
        ''' the column name without its table.
        ''' </summary>
        Private Function OutputNames(ByVal s As String, ByVal start As Integer) As List(Of String)
            Dim from As Match = TopLevel(Masked(s), start, s.Length, "\bFROM\b")
            Dim names As New List(Of String)
            For Each item As String In SplitTopLevel(s.Substring(start, from.Index - start))
                Dim asName As Match = Regex.Match(Masked(item), "\bAS\s+(\S+)\s*$", I)
                Dim name As String = item.Trim()
                If asName.Success Then name = item.Substring(asName.Groups(1).Index).Trim()
                names.Add(name.Substring(name.LastIndexOf("."c) + 1))
            Next
            Return names
        End Function

        ''' <summary>
        ''' Applies change to the text outside 'string' literals and [names].
        ''' </summary>
        Private Function OutsideLiterals(ByVal s As String, ByVal change As Func(Of String, String)) As String
            Dim result As New StringBuilder
            Dim codeStart As Integer = 0
            Dim p As Integer = 0
            While p < s.Length
                If s(p) = "'"c OrElse s(p) = "["c Then
                    Dim e As Integer = LiteralEnd(s, p)
                    result.Append(change(s.Substring(codeStart, p - codeStart))).Append(s, p, e - p)
                    codeStart = e
                    p = e
                Else
                    p += 1
                End If
            End While
            Return result.Append(change(s.Substring(codeStart))).ToString()
        End Function

        ''' <summary>
        ''' The text with the insides of literals and [names] blanked out, same length, so that
        ''' keywords and brackets are found only in the SQL itself.
        ''' </summary>
        Private Function Masked(ByVal s As String) As String
            Dim chars() As Char = s.ToCharArray()
            Dim p As Integer = 0
            While p < s.Length
                If s(p) = "'"c OrElse s(p) = "["c Then
                    Dim e As Integer = LiteralEnd(s, p)
                    For k As Integer = p + 1 To e - 2
                        chars(k) = "x"c
                    Next
                    p = e
                Else
                    p += 1
                End If
            End While
            Return New String(chars)
        End Function

        ''' <summary>
        ''' Index just past the literal or [name] that starts at p ('' inside a literal is a quote).
        ''' </summary>
        Private Function LiteralEnd(ByVal s As String, ByVal p As Integer) As Integer
            Dim closer As Char = If(s(p) = "["c, "]"c, "'"c)
            Dim k As Integer = p + 1
            While k < s.Length
                If s(k) = closer Then
                    If closer = "'"c AndAlso k + 1 < s.Length AndAlso s(k + 1) = "'"c Then
                        k += 2
                        Continue While
                    End If
                    Return k + 1
                End If
                k += 1
            End While
            Return s.Length
        End Function

        ''' <summary>
        ''' Index of the ")" that closes the level start is in, or (atUnion) of a UNION on that
        ''' level, or the end of the text.
        ''' </summary>
        Private Function EndOfLevel(ByVal mask As String, ByVal start As Integer, ByVal atUnion As Boolean) As Integer
            Dim level As Integer = 0
            For p As Integer = start To mask.Length - 1
                If mask(p) = "("c Then level += 1
                If mask(p) = ")"c Then
                    If level = 0 Then Return p
                    level -= 1
                End If
                If atUnion AndAlso level = 0 AndAlso Regex.IsMatch(mask.Substring(p, Math.Min(6, mask.Length - p)), "^UNION\b", I) _
                   AndAlso (p = 0 OrElse Not Char.IsLetterOrDigit(mask(p - 1))) Then Return p
            Next
            Return mask.Length
        End Function

        ''' <summary>
        ''' First match of pattern in mask between first and last that is outside any bracket
        ''' opened in that range.
        ''' </summary>
        Private Function TopLevel(ByVal mask As String, ByVal first As Integer, ByVal last As Integer, ByVal pattern As String) As Match
            For Each m As Match In New Regex(pattern, I).Matches(mask.Substring(0, last), first)
                Dim level As Integer = 0
                For p As Integer = first To m.Index - 1
                    If mask(p) = "("c Then level += 1
                    If mask(p) = ")"c Then level -= 1
                Next
                If level = 0 Then Return m
            Next
            Return Nothing
        End Function

        Private Function SplitTopLevel(ByVal s As String) As List(Of String)
            Dim mask As String = Masked(s)
            Dim parts As New List(Of String)
            Dim level As Integer = 0
            Dim partStart As Integer = 0
            For p As Integer = 0 To mask.Length - 1
                If mask(p) = "("c Then level += 1
                If mask(p) = ")"c Then level -= 1
                If mask(p) = ","c AndAlso level = 0 Then
                    parts.Add(s.Substring(partStart, p - partStart))
                    partStart = p + 1
                End If
            Next
            parts.Add(s.Substring(partStart))
            Return parts
        End Function
    End Module

End Namespace
