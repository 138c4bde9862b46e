Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Xunit

' The tests share the site, the stand-ins' data and StringConst's fields: run them one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A browser for the started site (test.sh starts it at http://127.0.0.1:8080/, or the port PRESENCEWEB_PORT names): it keeps the
''' cookies and posts a page's form back with its hidden fields, as a browser does.
''' </summary>
Public Class Site
    Public Shared ReadOnly Root As String = "http://127.0.0.1:" & If(Environment.GetEnvironmentVariable("PRESENCEWEB_PORT"), "8080") & "/"
    Private ReadOnly client As HttpClient
    Public Cookies As New CookieContainer
    Public Html As String
    Public Url As Uri

    Public Sub New()
        client = New HttpClient(New HttpClientHandler With {.CookieContainer = Cookies})
    End Sub

    Public Function [Get](ByVal page As String) As String
        Return Send(New HttpRequestMessage(HttpMethod.Get, New Uri(New Uri(Root), page)))
    End Function

    ''' <summary>Posts to page the hidden fields of the last page with the fields given.</summary>
    Public Function Post(ByVal page As String, ByVal ParamArray fields As String()) As String
        Dim form As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(If(Html, ""), "<input[^>]*type=""hidden""[^>]*>")
            Dim name As Match = Regex.Match(m.Value, " name=""([^""]*)""")
            Dim value As Match = Regex.Match(m.Value, " value=""([^""]*)""")
            If name.Success Then form(name.Groups(1).Value) = WebUtility.HtmlDecode(value.Groups(1).Value)
        Next
        For i As Integer = 0 To fields.Length - 1 Step 2
            form(fields(i)) = fields(i + 1)
        Next
        Dim request As New HttpRequestMessage(HttpMethod.Post, New Uri(New Uri(Root), page))
        request.Content = New FormUrlEncodedContent(form)
        Return Send(request)
    End Function

    ''' <summary>Posts the last page back to itself.</summary>
    Public Function PostBack(ByVal ParamArray fields As String()) As String
        Return Post(Url.AbsolutePath.TrimStart("/"c), fields)
    End Function

    Private Function Send(ByVal request As HttpRequestMessage) As String
        Dim response As HttpResponseMessage = client.SendAsync(request).Result
        Url = response.RequestMessage.RequestUri
        Html = response.Content.ReadAsStringAsync().Result
        Return Html
    End Function

    Public Shared Function SignIn(ByVal user As String, ByVal password As String, Optional ByVal domain As String = "OFFICE") As Site
        Dim browser As New Site
        browser.Get("login.aspx")
        browser.PostBack("tbUserID", user, "tbPassword", password, "tbDomainName", domain, "btnSubmit", "Login")
        Return browser
    End Function
End Class
