Imports System.Data
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' The steps the order pages share: the fields a browser sends with a form, the
''' hidden fields of one row of a list, the mail the SMTP sink received last for an address, and
''' a value read back from the running database.
''' </summary>
Public Module OrderPages

    ''' <summary>The fields a browser sends with the named form (inputs and selects; buttons, files and unchecked boxes left out), with changes.</summary>
    Public Function FormFields(html As String, formName As String, ParamArray changes As String()) As String()
        Dim form As String = Regex.Match(html, "<form name=""" & formName & """.*?</form>", RegexOptions.Singleline Or RegexOptions.IgnoreCase).Value
        Assert.True(form <> "", "the page has no form " & formName)
        form = Regex.Replace(form, "<!--.*?-->", "", RegexOptions.Singleline)
        Dim fields As New List(Of String)
        For Each tag As Match In Regex.Matches(form, "<(input|select)[^>]*>", RegexOptions.IgnoreCase)
            If Regex.IsMatch(tag.Value, "type=""(button|submit|file)""", RegexOptions.IgnoreCase) Then Continue For
            If Regex.IsMatch(tag.Value, "type=""(radio|checkbox)""", RegexOptions.IgnoreCase) AndAlso Not Regex.IsMatch(tag.Value, "\schecked", RegexOptions.IgnoreCase) Then Continue For
            Dim name As Match = Regex.Match(tag.Value, "name=""([^""]*)""", RegexOptions.IgnoreCase)
            If Not name.Success Then Continue For
            Dim value As Match = Regex.Match(tag.Value, "value\s*=\s*""([^""]*)""", RegexOptions.IgnoreCase)
            fields.Add(WebUtility.HtmlDecode(name.Groups(1).Value))
            fields.Add(If(value.Success, WebUtility.HtmlDecode(value.Groups(1).Value), ""))
        Next
        Return Changed(fields, changes)
    End Function

    ''' <summary>The field list with each (name, value) of changes set, or added when the list lacks it.</summary>
    Public Function Changed(fields As List(Of String), ParamArray changes As String()) As String()
        For i As Integer = 0 To changes.Length - 1 Step 2
            Dim at As Integer = -1
            For j As Integer = 0 To fields.Count - 1 Step 2
                If fields(j) = changes(i) Then at = j
            Next
            If at >= 0 Then
                fields(at + 1) = changes(i + 1)
            Else
                fields.Add(changes(i))
                fields.Add(changes(i + 1))
            End If
        Next
        Return fields.ToArray()
    End Function

    ''' <summary>The page's text as a browser shows it, scripts and comments left out, with the values of its fields.</summary>
    Public Function Shown(html As String) As String
        Return Regex.Replace(html, "<script.*?</script>|<!--.*?-->|<[^>]*?value=""([^""]*)""[^>]*>|<[^>]*>", "$1", RegexOptions.Singleline)
    End Function

    ''' <summary>A %Key% the page left unreplaced.</summary>
    Public Const Unreplaced As String = "%[A-Za-z][A-Za-z0-9_]*%"

    ''' <summary>The hidden fields (name, value) of the list row that shows both texts, as the list's script reads them.</summary>
    Public Function RowFields(list As String, ParamArray texts As String()) As Dictionary(Of String, String)
        For Each row As Match In Regex.Matches(list, "<tr>.*?</tr>", RegexOptions.Singleline)
            If Not texts.All(Function(t) row.Value.Contains(">" & t & "<")) Then Continue For
            Dim fields As New Dictionary(Of String, String)
            For Each tag As Match In Regex.Matches(row.Value, "<input type=""hidden"" name=""([^""]*)"" value=""([^""]*)""", RegexOptions.IgnoreCase)
                If Not fields.ContainsKey(tag.Groups(1).Value) Then fields.Add(tag.Groups(1).Value, WebUtility.HtmlDecode(tag.Groups(2).Value))
            Next
            Return fields
        Next
        Assert.True(False, "the list shows no row with " & String.Join(" and ", texts))
        Return Nothing
    End Function

    Public Function RepositoryPath() As String
        Dim dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While dir IsNot Nothing AndAlso Not File.Exists(Path.Combine(dir.FullName, "start.sh"))
            dir = dir.Parent
        End While
        Return dir.FullName
    End Function

    ''' <summary>The subject and text of the last mail the SMTP sink received for the address ("" if none came).</summary>
    Public Function LastMailTo(address As String) As String
        For i As Integer = 1 To 50
            Dim log As String
            Using reader As New StreamReader(New FileStream(Path.Combine(RepositoryPath(), ".run", "smtp.log"), FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                log = reader.ReadToEnd()
            End Using
            Dim message = log.Split({"---------- MESSAGE FOLLOWS ----------"}, StringSplitOptions.None).
                LastOrDefault(Function(m) m.Contains(vbLf & "To: " & address & vbLf) AndAlso m.Contains("------------ END MESSAGE"))
            If message IsNot Nothing Then
                Dim parts As String() = message.Split({vbLf & vbLf}, 2, StringSplitOptions.None)
                Dim subject As String = Regex.Match(parts(0), "Subject: =\?utf-8\?Q\?(.*)\?=").Groups(1).Value
                Dim bytes As New List(Of Byte)
                For Each m As Match In Regex.Matches(subject, "=([0-9A-F]{2})|.")
                    bytes.AddRange(If(m.Groups(1).Success, {Convert.ToByte(m.Groups(1).Value, 16)}, Encoding.ASCII.GetBytes(m.Value)))
                Next
                Dim body As String = parts(1).Split({"------------ END MESSAGE"}, StringSplitOptions.None)(0)
                ' a mail with an attachment: the text is the first part
                Dim text As Match = Regex.Match(body, "content-transfer-encoding: base64\n\n([A-Za-z0-9+/=\n]+)", RegexOptions.IgnoreCase)
                If text.Success Then body = text.Groups(1).Value
                Return Encoding.UTF8.GetString(bytes.ToArray()) & vbLf & Encoding.UTF8.GetString(Convert.FromBase64String(body))
            End If
            Threading.Thread.Sleep(100)
        Next
        Return ""
    End Function

    ''' <summary>A card key value as the pages pass it: encrypted with the program's own key.</summary>
    Public Function Encrypt(value As String) As String
        clsSettingXML.ini(Path.Combine(RepositoryPath(), "src", "Config", "BCPConfig.xml"))
        Dim cipher As New clsCipher_Decording()
        cipher.ini()
        Return cipher.EncryptString(value, "")
    End Function

    ''' <summary>The value the single-value query gives on the running database, as text.</summary>
    Public Function DbValue(sql As String) As String
        Dim table As New DataTable()
        table.Columns.Add("v")
        Dim connection As clsDBConnection = OpenDatabase()
        Try
            connection.QueryExecuteReader("select (" & sql & ") as v", table, Nothing, False, True)
        Finally
            connection.DBClose()
        End Try
        Return If(table.Rows.Count = 0, "", table.Rows(0)(0).ToString())
    End Function
End Module
