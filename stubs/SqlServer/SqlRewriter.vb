' Turns the SQL Server syntax that BizCardWEB's SQL uses into MariaDB's. Quoted literals and
' comments are never changed. What it does:
'   with (nolock)                       dropped
'   SELECT [DISTINCT] TOP(n) / TOP n    LIMIT n at the end of that SELECT
'   N'...'                              '...' (MariaDB's N'' is 3-byte utf8, too narrow for utf8mb4)
'   isNull(a, b)                        IFNULL(a, b)
'   DATALENGTH(x)                       LENGTH(x)
'   IDENT_CURRENT('T')                  the table's AUTO_INCREMENT less one
'   COLLATE Japanese_..._BIN2           COLLATE utf8mb4_bin
'   [name]                              `name`
'   ORDER BY t.col after a UNION        ORDER BY col (MariaDB refuses table names there)
'   TABLE_NAME = BINARY 'T'             TABLE_NAME = 'T', in the driver's SQLPrimaryKeys query
'                                       only: with lower_case_table_names=1 the catalog holds
'                                       names in lower case, the callers do not. Its SQLStatistics
'                                       query stays: where that one finds rows, the driver crashes
'                                       in SQLFetch under Mono (ExecuteReader with KeyInfo on a
'                                       query without all key columns, as DBGetMax runs).
' OFFSET n ROWS FETCH NEXT m ROWS ONLY is MariaDB syntax too and stays.
Imports System.Collections.Generic
Imports System.Text

Public Module SqlRewriter

    Private Enum Kind
        Word
        Literal
        Ident
        Space
        Other
    End Enum

    Private Structure Tok
        Public Kind As Kind
        Public Text As String
        Public Sub New(k As Kind, t As String)
            Kind = k
            Text = t
        End Sub
    End Structure

    ' What is open at one parenthesis depth.
    Private Class Frame
        Public SelectAt As Integer = -1
        Public Limit As String
        Public HadUnion As Boolean
        Public InUnionOrder As Boolean
    End Class

    Public Function Rewrite(sql As String) As String
        If sql Is Nothing Then Return Nothing
        Dim t As List(Of Tok) = Tokenize(sql)
        Dim out As New List(Of Tok)
        Dim frames As New Stack(Of Frame)
        frames.Push(New Frame)
        Dim keyQuery As Boolean = sql.IndexOf("COLUMN_KEY = 'pri'", StringComparison.OrdinalIgnoreCase) >= 0
        Dim i As Integer = 0
        While i < t.Count
            Dim tk As Tok = t(i)
            Dim f As Frame = frames.Peek()
            Dim w As String = If(tk.Kind = Kind.Word, tk.Text.ToUpperInvariant(), "")
            Dim j As Integer = NextTok(t, i)

            If w = "N" AndAlso i + 1 < t.Count AndAlso t(i + 1).Kind = Kind.Literal AndAlso t(i + 1).Text.StartsWith("'") Then
                i += 1
                Continue While
            End If
            If w = "WITH" AndAlso IsText(t, j, "(") AndAlso IsText(t, NextTok(t, j), "NOLOCK") AndAlso IsText(t, NextTok(t, NextTok(t, j)), ")") Then
                i = NextTok(t, NextTok(t, j)) + 1
                Continue While
            End If
            If (w = "ISNULL" OrElse w = "DATALENGTH") AndAlso IsText(t, j, "(") Then
                out.Add(New Tok(Kind.Word, If(w = "ISNULL", "IFNULL", "LENGTH")))
                i = j
                Continue While
            End If
            If w = "IDENT_CURRENT" AndAlso IsText(t, j, "(") AndAlso NextTok(t, j) < t.Count AndAlso t(NextTok(t, j)).Kind = Kind.Literal AndAlso IsText(t, NextTok(t, NextTok(t, j)), ")") Then
                out.Add(New Tok(Kind.Other, "(SELECT AUTO_INCREMENT - 1 FROM information_schema.TABLES WHERE TABLE_SCHEMA = DATABASE() AND TABLE_NAME = " & t(NextTok(t, j)).Text & ")"))
                i = NextTok(t, NextTok(t, j)) + 1
                Continue While
            End If
            If w = "COLLATE" AndAlso j < t.Count AndAlso t(j).Text.StartsWith("Japanese", StringComparison.OrdinalIgnoreCase) Then
                out.Add(tk)
                out.Add(New Tok(Kind.Space, " "))
                out.Add(New Tok(Kind.Word, If(t(j).Text.ToUpperInvariant().Contains("_BIN"), "utf8mb4_bin", "utf8mb4_general_ci")))
                i = j + 1
                Continue While
            End If
            If w = "BINARY" AndAlso keyQuery AndAlso Back(out, 1) IsNot Nothing AndAlso (Back(out, 1) = "=" OrElse Back(out, 1).ToUpperInvariant() = "LIKE") AndAlso String.Equals(Back(out, 2), "TABLE_NAME", StringComparison.OrdinalIgnoreCase) Then
                i += 1
                Continue While
            End If
            If tk.Kind = Kind.Ident AndAlso tk.Text.StartsWith("[") Then
                out.Add(New Tok(Kind.Ident, "`" & tk.Text.Substring(1, tk.Text.Length - 2).Replace("]]", "]").Replace("`", "``") & "`"))
                i += 1
                Continue While
            End If

            Select Case w
                Case "SELECT"
                    f.SelectAt = out.Count
                    out.Add(tk)
                    i += 1
                    Dim k As Integer = j
                    If IsText(t, k, "DISTINCT") OrElse IsText(t, k, "ALL") Then k = NextTok(t, k)
                    Dim n As Integer = NextTok(t, k)
                    If IsText(t, n, "(") Then n = NextTok(t, n)
                    If IsText(t, k, "TOP") AndAlso n < t.Count AndAlso Char.IsDigit(t(n).Text(0)) Then
                        ' Copies what stands between SELECT and TOP, then takes TOP n or TOP(n).
                        While i < k
                            out.Add(t(i))
                            i += 1
                        End While
                        f.Limit = t(n).Text
                        i = If(IsText(t, NextTok(t, k), "("), NextTok(t, n), n) + 1
                    End If
                    Continue While
                Case "UNION", "EXCEPT", "INTERSECT"
                    If f.Limit IsNot Nothing AndAlso f.SelectAt >= 0 Then
                        out.Insert(f.SelectAt, New Tok(Kind.Other, "("))
                        out.Add(New Tok(Kind.Other, "LIMIT " & f.Limit & ") "))
                        f.Limit = Nothing
                    End If
                    f.HadUnion = True
                Case "ORDER"
                    If f.HadUnion AndAlso IsText(t, j, "BY") Then f.InUnionOrder = True
                Case "LIMIT", "OFFSET", "FETCH"
                    f.InUnionOrder = False
            End Select

            If f.InUnionOrder AndAlso tk.Kind <> Kind.Space AndAlso tk.Kind <> Kind.Other AndAlso i + 2 < t.Count AndAlso t(i + 1).Text = "." AndAlso t(i + 2).Kind <> Kind.Space Then
                ' A table qualifier in the ORDER BY of a UNION.
                i += 2
                Continue While
            End If

            If tk.Text = "(" Then
                out.Add(tk)
                frames.Push(New Frame)
            ElseIf tk.Text = ")" Then
                If frames.Count > 1 Then
                    Close(frames.Pop(), out)
                End If
                out.Add(tk)
            ElseIf tk.Text = ";" Then
                Close(f, out)
                frames.Pop()
                frames.Push(New Frame)
                out.Add(tk)
            Else
                out.Add(tk)
            End If
            i += 1
        End While
        While frames.Count > 0
            Close(frames.Pop(), out)
        End While

        Dim sb As New StringBuilder(sql.Length + 16)
        For Each o As Tok In out
            sb.Append(o.Text)
        Next
        Return sb.ToString()
    End Function

    ' Ends the SELECT open in a frame: a TOP taken from it becomes LIMIT.
    Private Sub Close(f As Frame, out As List(Of Tok))
        If f.Limit Is Nothing Then Return
        out.Add(New Tok(Kind.Other, " LIMIT " & f.Limit))
        f.Limit = Nothing
    End Sub

    ' The text of the n-th token back from the end of out that is not white space.
    Private Function Back(out As List(Of Tok), n As Integer) As String
        For k As Integer = out.Count - 1 To 0 Step -1
            If out(k).Kind <> Kind.Space Then
                n -= 1
                If n = 0 Then Return out(k).Text
            End If
        Next
        Return Nothing
    End Function

    Private Function NextTok(t As List(Of Tok), i As Integer) As Integer
        i += 1
        While i < t.Count AndAlso t(i).Kind = Kind.Space
            i += 1
        End While
        Return i
    End Function

    Private Function IsText(t As List(Of Tok), i As Integer, s As String) As Boolean
        Return i < t.Count AndAlso String.Equals(t(i).Text, s, StringComparison.OrdinalIgnoreCase)
    End Function

    ' Splits the text into words, quoted literals ('..' and ".."), quoted names ([..] and `..`),
    ' white space with comments, and single other characters. Backslash escapes nothing, as the
    ' server runs with NO_BACKSLASH_ESCAPES.
    Private Function Tokenize(s As String) As List(Of Tok)
        Dim t As New List(Of Tok)
        Dim i As Integer = 0
        While i < s.Length
            Dim c As Char = s(i)
            Dim st As Integer = i
            Dim k As Kind
            If Char.IsWhiteSpace(c) Then
                While i < s.Length AndAlso Char.IsWhiteSpace(s(i))
                    i += 1
                End While
                k = Kind.Space
            ElseIf c = "-"c AndAlso i + 1 < s.Length AndAlso s(i + 1) = "-"c Then
                i = s.IndexOf(ChrW(10), i)
                If i < 0 Then i = s.Length
                k = Kind.Space
            ElseIf c = "/"c AndAlso i + 1 < s.Length AndAlso s(i + 1) = "*"c Then
                i = s.IndexOf("*/", i + 2, StringComparison.Ordinal)
                i = If(i < 0, s.Length, i + 2)
                k = Kind.Space
            ElseIf c = "'"c OrElse c = """"c OrElse c = "`"c OrElse c = "["c Then
                Dim q As Char = If(c = "["c, "]"c, c)
                i += 1
                While i < s.Length
                    If s(i) = q Then
                        If i + 1 < s.Length AndAlso s(i + 1) = q Then
                            i += 2
                            Continue While
                        End If
                        Exit While
                    End If
                    i += 1
                End While
                i = Math.Min(i + 1, s.Length)
                k = If(c = "'"c OrElse c = """"c, Kind.Literal, Kind.Ident)
            ElseIf Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "@"c OrElse c = "$"c OrElse c = "#"c Then
                While i < s.Length AndAlso (Char.IsLetterOrDigit(s(i)) OrElse s(i) = "_"c OrElse s(i) = "@"c OrElse s(i) = "$"c OrElse s(i) = "#"c OrElse Char.IsSurrogate(s(i)))
                    i += 1
                End While
                k = Kind.Word
            Else
                i += 1
                k = Kind.Other
            End If
            t.Add(New Tok(k, s.Substring(st, i - st)))
        End While
        Return t
    End Function

End Module
