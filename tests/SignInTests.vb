Imports Xunit
Imports PresenceWeb.FORMAuthentication

''' <summary>Start, sign-in and log-out on the started site, and the directory check behind them.</summary>
Public Class SignInTests

    <Fact>
    Public Sub StartServesTheLoginPageWithTheClientsDomainAndTheTranslatedButton()
        ' A fresh Site has no cookies. The login page must show the client's domain in the domain
        ' box and the translated caption on the submit button.
        Dim html As String = New Site().Get("login.aspx")
        Assert.Contains("value=""OFFICE"" name=""tbDomainName""", html)
        Assert.Contains("name=""btnSubmit"" value=""Anmelden""", html)
    End Sub

    <Fact>
    Public Sub PagesAreSentAsUtf8()
        ' A separate HttpClient is used, and the charset is read from the response's Content-Type
        ' header.
        Using client As New System.Net.Http.HttpClient()
            Assert.Equal("utf-8", client.GetAsync(Site.Root & "login.aspx").Result.Content.Headers.ContentType.CharSet)
        End Using
    End Sub

    <Fact>
    Public Sub SignInSetsTheTicketAndTheLoginCookieAndGoesOnToDefault()
        ' HttpClient follows the redirect after the post. Send records the URI of the last
        ' request, which is default.aspx. The ticket cookie .MONOAUTH and a LoginInfo cookie
        ' holding the user, the user's domain and the sign-in domain must both be set.
        Dim browser As Site = Site.SignIn("ben", "ben-pass")
        Dim cookies As System.Net.CookieCollection = browser.Cookies.GetCookies(New Uri(Site.Root))
        Assert.NotNull(cookies(".MONOAUTH"))
        Assert.Equal("uName=ben&uDomain=OFFICE&sDomain=OFFICE", cookies("LoginInfo").Value)
        Assert.Equal("/default.aspx", browser.Url.AbsolutePath)
    End Sub

    <Theory>
    <InlineData("ben", "wrong", "OFFICE")>
    <InlineData("ben", "ben-pass", "")>
    Public Sub RefusedSignInShowsInvalidCredentials(ByVal user As String, ByVal password As String, ByVal domain As String)
        ' A wrong password and an empty domain box each leave the browser on login.aspx with the
        ' message.
        Dim browser As Site = Site.SignIn(user, password, domain)
        Assert.Equal("/login.aspx", browser.Url.AbsolutePath)
        Assert.Contains("Invalid Credentials", browser.Html)
    End Sub

    <Fact>
    Public Sub UserNameWithItsDomainSignsInWithAnEmptyDomainBox()
        ' The domain prefix in the user name takes the place of the empty domain box.
        Assert.Equal("/default.aspx", Site.SignIn("OFFICE\ben", "ben-pass", "").Url.AbsolutePath)
    End Sub

    <Fact>
    Public Sub NextVisitFillsUserFromTheLoginCookie()
        Dim browser As Site = Site.SignIn("ben", "ben-pass")
        ' The LoginInfo cookie from sign-in goes with the later Get, so the user box comes back
        ' filled.
        Assert.Contains("value=""ben"" name=""tbUserID""", browser.Get("login.aspx"))
    End Sub

    <Fact>
    Public Sub LogOutEndsTheSessionAndShowsLogin()
        Dim browser As Site = Site.SignIn("ben", "ben-pass")
        ' logout.aspx answers with the login page. A later request for default.aspx ends on
        ' login.aspx, which shows the session is over.
        Assert.Contains("name=""tbUserID""", browser.Get("logout.aspx"))
        browser.Get("default.aspx")
        Assert.Equal("/login.aspx", browser.Url.AbsolutePath)
    End Sub

    <Theory>
    <InlineData("anna", "wrong", "OFFICE")>
    <InlineData("nobody", "anna-pass", "OFFICE")>
    <InlineData("anna", "anna-pass", "ELSEWHERE")>
    Public Sub DirectoryRefusesBadCredentials(ByVal user As String, ByVal password As String, ByVal domain As String)
        ' A wrong password, an unknown user and another domain must each make IsAuthenticated
        ' return False.
        Assert.False(New LDAP_AUTH().IsAuthenticated("LDAP://OFFICE", domain, user, password))
    End Sub

End Class
