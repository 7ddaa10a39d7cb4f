' STAND-IN part of the ADODB stand-in: rewrites the Access (Jet) forms of SQL that the program's
' Access branches use into SQLite's, for the SQLite file that stands in for the .mdb database.
Friend Module JetSql

    Public Function ToSqlite(ByVal strSQL As String) As String
        Dim s As String = strSQL
        ' Jet-only derived table "[SELECT ...]. AS A"
        s = Text.RegularExpressions.Regex.Replace(s, "\[(SELECT [^\]]*)\]\.\s*AS", "($1) AS", Text.RegularExpressions.RegexOptions.IgnoreCase)
        s = Text.RegularExpressions.Regex.Replace(s, "DELETE\s+\*\s+FROM", "DELETE FROM", Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' Jet's & treats a Null operand as an empty string, while SQLite's || gives NULL when
        ' either side is NULL. A concatenation with a missing value therefore comes out NULL here.
        s = ReplaceOutsideQuotes(s, "&", "||")
        s = RewriteCalls(s, "INT", Function(a) "FLOOR(" & a(0) & ")")
        s = RewriteCalls(s, "SQR", Function(a) "SQRT(" & a(0) & ")")
        s = RewriteCalls(s, "LEN", Function(a) "LENGTH(" & a(0) & ")")
        s = RewriteCalls(s, "UCASE", Function(a) "UPPER(" & a(0) & ")")
        ' Jet's CLng rounds a half to the nearest even number, so CLng(2.5) is 2. SQLite's ROUND
        ' rounds a half away from zero, so this gives 3.
        s = RewriteCalls(s, "CLNG", Function(a) "CAST(ROUND(" & a(0) & ") AS INTEGER)")
        s = RewriteCalls(s, "LEFT", Function(a) "SUBSTR(" & a(0) & ",1," & a(1) & ")")
        s = RewriteCalls(s, "RIGHT", Function(a) "SUBSTR(" & a(0) & ",-(" & a(1) & "))")
        s = RewriteCalls(s, "MID", Function(a) "SUBSTR(" & String.Join(",", a) & ")")
        ' StrComp(a, b, 0) = 0 is a binary comparison
        s = RewriteCalls(s, "STRCOMP", Function(a) "STRCOMP_(" & String.Join(ChrW(1), a) & ")")
        ' Only the form StrComp(a, b, 0) = 0 becomes a plain comparison. Any other StrComp call
        ' stays as STRCOMP_, a function SQLite does not define, while Jet evaluates StrComp in any
        ' form.
        s = Text.RegularExpressions.Regex.Replace(s, "\bSTRCOMP_\(([^\x01]*?)\x01([^\x01]*?)\x01\s*0\s*\)\s*=\s*0", "($1 = $2)", Text.RegularExpressions.RegexOptions.IgnoreCase)
        s = RewritePowers(s)
        ' SELECT TOP n ... -> SELECT ... LIMIT n (the program uses TOP only in the outer query)
        Dim top As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(s, "^\s*SELECT\s+TOP\s+(\d+)\s", Text.RegularExpressions.RegexOptions.IgnoreCase)
        If top.Success Then
            ' Jet's TOP n with ORDER BY also returns the rows tied with the last one. LIMIT n
            ' returns exactly n rows.
            s = "SELECT " & s.Substring(top.Length).TrimEnd().TrimEnd(";"c) & " LIMIT " & top.Groups(1).Value & ";"
        End If
        Return s
    End Function

    ''' <summary>Positions of the text that lie inside '...' literals.</summary>
    Private Function InQuotes(ByVal s As String) As Boolean()
        Dim flags(s.Length - 1) As Boolean
        Dim inside As Boolean = False
        For i As Integer = 0 To s.Length - 1
            If s(i) = "'"c Then inside = Not inside : flags(i) = True Else flags(i) = inside
        Next
        Return flags
    End Function

    Private Function ReplaceOutsideQuotes(ByVal s As String, ByVal find As String, ByVal replacement As String) As String
        Dim quoted As Boolean() = InQuotes(s)
        Dim result As New Text.StringBuilder()
        For i As Integer = 0 To s.Length - 1
            If Not quoted(i) AndAlso String.CompareOrdinal(s, i, find, 0, find.Length) = 0 Then result.Append(replacement) Else result.Append(s(i))
        Next
        Return result.ToString()
    End Function

    ''' <summary>Index of the bracket that closes the one at index open, or -1.</summary>
    Private Function MatchingClose(ByVal s As String, ByVal open As Integer) As Integer
        Dim quoted As Boolean() = InQuotes(s)
        Dim depth As Integer = 0
        For i As Integer = open To s.Length - 1
            If quoted(i) Then Continue For
            If s(i) = "("c Then depth += 1
            If s(i) = ")"c Then depth -= 1 : If depth = 0 Then Return i
        Next
        Return -1
    End Function

    ''' <summary>Replaces each call NAME(args) outside literals by what rewrite makes of its top-level arguments.</summary>
    Private Function RewriteCalls(ByVal s As String, ByVal name As String, ByVal rewrite As Func(Of List(Of String), String)) As String
        Dim pattern As New Text.RegularExpressions.Regex("(?<![\w.])" & name & "\s*\(", Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim start As Integer = 0
        Do
            Dim m As Text.RegularExpressions.Match = pattern.Match(s, start)
            If Not m.Success Then Return s
            If InQuotes(s)(m.Index) Then start = m.Index + 1 : Continue Do
            Dim open As Integer = m.Index + m.Length - 1
            Dim close As Integer = MatchingClose(s, open)
            If close < 0 Then Return s
            Dim args As New List(Of String)
            Dim quoted As Boolean() = InQuotes(s)
            Dim depth As Integer = 0
            Dim argStart As Integer = open + 1
            For i As Integer = open + 1 To close - 1
                If quoted(i) Then Continue For
                If s(i) = "("c Then depth += 1
                If s(i) = ")"c Then depth -= 1
                If s(i) = ","c AndAlso depth = 0 Then args.Add(s.Substring(argStart, i - argStart)) : argStart = i + 1
            Next
            args.Add(s.Substring(argStart, close - argStart))
            Dim replacement As String = rewrite(args)
            s = s.Substring(0, m.Index) & replacement & s.Substring(close + 1)
            start = m.Index + replacement.Length - (close - open - 1) - 1
            If start <= m.Index Then start = m.Index + 1
        Loop
    End Function

    ''' <summary>a ^ b -> POWER(a, b), where a is a bracket group (with its function name) or a word, and b a word or a bracket group.</summary>
    Private Function RewritePowers(ByVal s As String) As String
        Do
            Dim quoted As Boolean() = InQuotes(s)
            Dim caret As Integer = -1
            For i As Integer = 0 To s.Length - 1
                If s(i) = "^"c AndAlso Not quoted(i) Then caret = i : Exit For
            Next
            If caret < 0 Then Return s
            Dim leftEnd As Integer = caret - 1
            While leftEnd >= 0 AndAlso s(leftEnd) = " "c : leftEnd -= 1 : End While
            Dim leftStart As Integer = leftEnd
            If leftEnd >= 0 AndAlso s(leftEnd) = ")"c Then
                Dim depth As Integer = 0
                For i As Integer = leftEnd To 0 Step -1
                    If s(i) = ")"c Then depth += 1
                    If s(i) = "("c Then depth -= 1 : If depth = 0 Then leftStart = i : Exit For
                Next
            End If
            While leftStart > 0 AndAlso (Char.IsLetterOrDigit(s(leftStart - 1)) OrElse s(leftStart - 1) = "_"c OrElse s(leftStart - 1) = "."c) : leftStart -= 1 : End While
            Dim rightStart As Integer = caret + 1
            While rightStart < s.Length AndAlso s(rightStart) = " "c : rightStart += 1 : End While
            Dim rightEnd As Integer = rightStart
            If rightStart < s.Length AndAlso s(rightStart) = "("c Then
                rightEnd = MatchingClose(s, rightStart)
            Else
                While rightEnd + 1 < s.Length AndAlso (Char.IsLetterOrDigit(s(rightEnd + 1)) OrElse s(rightEnd + 1) = "_"c OrElse s(rightEnd + 1) = "."c) : rightEnd += 1 : End While
            End If
            s = s.Substring(0, leftStart) & "POWER(" & s.Substring(leftStart, leftEnd - leftStart + 1) & "," & s.Substring(rightStart, rightEnd - rightStart + 1) & ")" & s.Substring(rightEnd + 1)
        Loop
    End Function
End Module
