Imports Xunit

''' <summary>Sign-in and log-out on the started site, and the directory check behind them.</summary>
Public Class SignInTests

    <Fact>
    Public Sub SignInSetsTheTicketAndTheLoginCookieAndGoesOnToDefault()
        Dim browser As Site = Site.SignIn("ben", "ben-pass")
        Dim cookies As System.Net.CookieCollection = browser.Cookies.GetCookies(New Uri(Site.Root))
        Assert.NotNull(cookies(".MONOAUTH"))
        Assert.Equal("uName=ben&uDomain=OFFICE&sDomain=OFFICE", cookies("LoginInfo").Value)
        Assert.Equal("/default.aspx", browser.Url.AbsolutePath)
    End Sub

End Class
