Imports System.Net
Imports System.Net.Http

''' <summary>
''' A browser for the running program (started by start.sh): keeps the session cookie and
''' follows no redirects, so each test sees where a page sends it.
''' </summary>
Public Class WebClient
    Public Shared ReadOnly BaseUrl As String = If(Environment.GetEnvironmentVariable("BIZCARD_URL"), "http://127.0.0.1:8080/cgi/")
    Private ReadOnly _client As HttpClient

    Public Sub New()
        _client = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer(), .AllowAutoRedirect = False})
    End Sub

    Public Function GetPage(page As String) As HttpResponseMessage
        Return _client.GetAsync(BaseUrl & page).Result
    End Function

    Public Function Post(page As String, ParamArray fields As String()) As HttpResponseMessage
        Dim form As New List(Of KeyValuePair(Of String, String))
        For i As Integer = 0 To fields.Length - 1 Step 2
            form.Add(New KeyValuePair(Of String, String)(fields(i), fields(i + 1)))
        Next
        Return _client.PostAsync(BaseUrl & page, New FormUrlEncodedContent(form)).Result
    End Function

    ''' <summary>Posts a body of its own, such as a file upload.</summary>
    Public Function PostContent(page As String, content As HttpContent) As HttpResponseMessage
        Return _client.PostAsync(BaseUrl & page, content).Result
    End Function

    ''' <summary>Follows a redirect answer and returns the text of the page it leads to.</summary>
    Public Function Follow(response As HttpResponseMessage) As String
        Return _client.GetAsync(New Uri(New Uri(BaseUrl), response.Headers.Location)).Result.Content.ReadAsStringAsync().Result
    End Function

    Public Shared Function Text(response As HttpResponseMessage) As String
        Return response.Content.ReadAsStringAsync().Result
    End Function

    ''' <summary>Posts a form with one uploaded file (multipart/form-data), as a file input sends it.</summary>
    Public Function PostFile(page As String, fileField As String, fileName As String, content As Byte(), ParamArray fields As String()) As HttpResponseMessage
        Dim form As New MultipartFormDataContent()
        For i As Integer = 0 To fields.Length - 1 Step 2
            form.Add(New StringContent(fields(i + 1)), fields(i))
        Next
        form.Add(New ByteArrayContent(content), fileField, fileName)
        Return _client.PostAsync(BaseUrl & page, form).Result
    End Function

    ''' <summary>Signs in through the sign-in form's target, as Login.html posts it.</summary>
    Public Function SignIn(orgaID As String, orgaPassword As String, syainNo As String, password As String) As HttpResponseMessage
        Return Post("autho.aspx", "sOrgaID", orgaID, "sOrgaPassword", orgaPassword, "sSyainNo", syainNo, "sSyainPassword", password)
    End Function
End Class
