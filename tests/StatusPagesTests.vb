Imports Xunit

''' <summary>The contact choice after sign-in and the status pages, on the started site.</summary>
Public Class StatusPagesTests

    ''' <summary>Opens Status.aspx as the grid's choice does: a plain form posting hvCRef alone.</summary>
    Private Shared Function Choose(ByVal browser As Site, ByVal contactRef As String) As String
        ' If Html were not cleared, Post would copy every hidden field of the page last fetched
        ' into the request.
        browser.Html = Nothing
        Return browser.Post("Status.aspx", "hvCRef", contactRef)
    End Function

    <Fact>
    Public Sub LoginWithOneContactOpensItsStatus()
        ' A user with a single contact lands straight on its status, with the extension and status
        ' and no additional attributes row.
        Dim html As String = Site.SignIn("anna", "anna-pass").Html
        Assert.Contains("Welcome Anna", html)
        Assert.Contains(">2001<", html)
        Assert.Contains(">Available<", html)
        Assert.DoesNotContain("Additional attributes:", html)
    End Sub

    <Fact>
    Public Sub LoginWithSeveralContactsPagesTheGridAndOpensTheChosenOne()
        ' Seven contacts at the default page size of 5 give two pages. The size change names
        ' ddlMaxRecords in __EVENTTARGET; its order among the pairs does not matter because Post
        ' builds a dictionary. The chosen C005 shows its alternate number.
        Dim ben As Site = Site.SignIn("ben", "ben-pass")
        Assert.Equal("/default.aspx", ben.Url.AbsolutePath)
        Assert.Contains("[ 1 - 5 of 7 ]", ben.Html)
        Assert.DoesNotContain("btnPrev", ben.Html)
        ben.PostBack("btnNext", "Next")
        Assert.Contains("[ 6 - 7 of 7 ]", ben.Html)
        Assert.Contains(">2107<", ben.Html)
        Assert.DoesNotContain("btnNext", ben.Html)
        ben.PostBack("btnPrev", "Prev")
        Assert.Contains("[ 1 - 5 of 7 ]", ben.Html)
        ben.PostBack("__EVENTTARGET", "ddlMaxRecords", "ddlMaxRecords", "10")
        Assert.Contains("[ 1 - 7 of 7 ]", ben.Html)
        Assert.DoesNotContain("btnNext", ben.Html)
        Dim status As String = Choose(ben, "C005")
        Assert.Contains("Welcome Ben", status)
        Assert.Contains(">07700 900123<", status)
    End Sub

    <Theory>
    <InlineData("btnNext", "10", "[ 1 - 7 of 7 ]")>
    <InlineData("ddlMaxRecords", "5", "[ 1 - 5 of 7 ]")>
    Public Sub PageSizeChangeKeepsTheFirstShownContactInRange(ByVal first As String, ByVal size As String, ByVal range As String)
        Dim ben As Site = Site.SignIn("ben", "ben-pass")
        ' In the first case, Next shows 6 - 7 and size 10 then shows 1 - 7. In the second, size 10
        ' shows 1 - 7 and size 5 then shows 1 - 5.
        If first = "btnNext" Then ben.PostBack("btnNext", "Next") Else ben.PostBack("__EVENTTARGET", "ddlMaxRecords", "ddlMaxRecords", "10")
        ben.PostBack("__EVENTTARGET", "ddlMaxRecords", "ddlMaxRecords", size)
        Assert.Contains(range, ben.Html)
    End Sub

    <Fact>
    Public Sub LoginWithNoContactSaysSoAndEndsTheSession()
        ' A user with no contact gets the not-found message. A later Status.aspx request ends on
        ' login.aspx because the session was closed.
        Dim carl As Site = Site.SignIn("carl", "carl-pass")
        Assert.Contains("The user profile carl cannot be found.", carl.Html)
        carl.Get("Status.aspx")
        Assert.Equal("/login.aspx", carl.Url.AbsolutePath)
    End Sub

    <Theory>
    <InlineData("C002", "14:00 (10/01/2031)|Budget review|08:15 (14/12/2026)", "Alternate number:|RowDnD")>
    <InlineData("C003", "<b>Expired:</b>|17:00 (01/12/2026)|+44 20 7946 0123|Back on Monday", "RowDnD")>
    <InlineData("C004", "Do not disturb:|>Yes<| (15/12/2026)", "RowExpiryDate|Notes:|Alternate number:")>
    <InlineData("C008", ">01/02/2031<", "Notes:|Alternate number:")>
    <InlineData("C006", ">Available<", "Additional attributes:|RowCreated|RowDnD")>
    Public Sub MyStatusShowsTheRowsItsStatusHolds(ByVal contactRef As String, ByVal shown As String, ByVal hidden As String)
        ' Each case splits on "|" into texts that must appear and texts that must not. C004 shows
        ' its do-not-disturb Yes but no expiry row, notes or alternate number. C006, being
        ' available, shows no additional attributes, created row or DND row.
        Dim status As String = Choose(Site.SignIn("ben", "ben-pass"), contactRef)
        For Each text As String In shown.Split("|"c)
            Assert.Contains(text, status)
        Next
        For Each text As String In hidden.Split("|"c)
            Assert.DoesNotContain(text, status)
        Next
    End Sub

    <Fact>
    Public Sub HelpInTheMenuOpensTheHelpOfMyStatus()
        Dim anna As Site = Site.SignIn("anna", "anna-pass")
        ' The captured href is relative, so Get resolves "My_Status.htm" against Root.
        Dim help As String = System.Text.RegularExpressions.Regex.Match(anna.Html, "<a id=""lnkHelp"" href=""([^""]*)"">Help</a>").Groups(1).Value
        Assert.Equal("My_Status.htm", help)
        Assert.Contains("<title>Help: My Status</title>", anna.Get(help))
    End Sub

    <Fact>
    Public Sub ColleagueStatusShowsItsDoNotDisturbInRedWithRefresh()
        ' A colleague's status opens through cRef in the query string. Its DND caption spans both
        ' columns in red with no second cell, and a refresh button is present.
        Dim html As String = Site.SignIn("anna", "anna-pass").Get("Status.aspx?cRef=C004")
        Assert.Contains("Ben's Status", html)
        Assert.Matches("<td id=""td1ofDND"" colspan=""2""><span id=""LbDNDCaption"" style=""color:Red;"">DO NOT DISTURB IS SET FOR THIS CONTACT", html)
        Assert.DoesNotContain("td2ofDND", html)
        Assert.Contains("name=""btnRefresh""", html)
    End Sub

End Class
