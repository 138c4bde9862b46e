Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>Change status on the started site; only these tests change a status, and only dana's (C009).</summary>
Public Class ChangeStatusTests

    Private Shared ReadOnly NextYear As String = (Date.Today.Year + 1).ToString()

    ''' <summary>Signs dana in and picks the status on ChangeStatus.aspx, as the list's own postback does.</summary>
    Private Shared Function Pick(ByVal status As String) As Site
        Dim dana As Site = Site.SignIn("dana", "dana-pass")
        dana.Get("ChangeStatus.aspx")
        ' The arguments read as field name and value pairs: the event target names the status
        ' list, and the list carries the status picked.
        dana.PostBack("__EVENTTARGET", "ddlStatus", "ddlStatus", status)
        Return dana
    End Function

    ''' <summary>Picks the status, then submits it with day, month, year, hour, minute, alternate number and notes.</summary>
    Private Shared Function Submit(ByVal status As String, ByVal day As String, ByVal month As String, ByVal year As String,
            ByVal hour As String, ByVal minute As String, ByVal alternate As String, ByVal notes As String) As Site
        Dim dana As Site = Pick(status)
        ' The status is posted again with the other fields, and btnSubmit names the button
        ' pressed; an empty string leaves that field blank on the page.
        dana.PostBack("ddlStatus", status, "tbExpiryDayMonth", day, "tbExpiryMonthDay", month, "tbExpiryYear", year,
            "tbExpiryTimeHr", hour, "tbExpiryTimeMin", minute, "tbAltenateNo", alternate, "txtNotes", notes, "btnSubmit", "Submit")
        Return dana
    End Function

    ''' <summary>
    ''' Each modes string joins one letter from each of the four hidden fields, in the order of the
    ''' loop below; disabled counts every disabled control on the page, and required counts the
    ''' markers drawn in black.
    ''' </summary>
    <Theory>
    <InlineData("AVL", "NNNN", 7, 0)>
    <InlineData("MTG", "OOOO", 0, 0)>
    <InlineData("OUT", "RRRR", 0, 4)>
    <InlineData("DND", "NRNO", 4, 1)>
    Public Sub FieldsFollowThePickedStatus(ByVal status As String, ByVal modes As String, ByVal disabled As Integer, ByVal required As Integer)
        Dim html As String = Pick(status).Html
        Dim shown As String = ""
        For Each field As String In {"hvBExpiryDate", "hvExpirytime", "hvAlterNo", "hvNotes1"}
            ' The value is captured only when it follows the id inside the same tag; a field that
            ' is not found adds nothing, so shown gets shorter and fails the comparison.
            shown &= Regex.Match(html, "id=""" & field & """[^>]*value=""(\w*)""").Groups(1).Value
        Next
        Assert.Equal(modes, shown)
        Assert.Equal(disabled, Regex.Matches(html, "disabled=""disabled""").Count)
        Assert.Equal(required, Regex.Matches(html, "class=""marker"" style=""color:black;""").Count)
    End Sub

    <Fact>
    Public Sub SaveWithExpiryNotesAndAlternateNumberShowsThemOnStatus()
        ' This sets an expiry of 20 January next year at 10:30, which the status page shows as
        ' time first, then day/month/year in brackets, "10:30 (20/01/2026)" for a 2025 run.
        Dim html As String = Submit("OUT", "20", "01", NextYear, "10", "30", "555 0100", "Travelling").Html
        Assert.Contains("Welcome Dana", html)
        Assert.Contains(">Out of office<", html)
        Assert.Contains("Expires:", html)
        Assert.Contains("10:30 (20/01/" & NextYear & ")", html)
        Assert.Contains(">555 0100<", html)
        Assert.Contains(">Travelling<", html)
    End Sub

    <Fact>
    Public Sub SaveWithNoExpiryShowsNone()
        ' With every field empty, the saved status shows no expiry row and no notes row.
        Dim html As String = Submit("MTG", "", "", "", "", "", "", "").Html
        Assert.Contains(">In a meeting<", html)
        Assert.DoesNotContain("RowExpiryDate", html)
        Assert.DoesNotContain("RowNotes", html)
    End Sub

    <Theory>
    <InlineData("2020", "2299", "The expiry date and time cannot be less than the current date and time.")>
    <InlineData("", "12a", "Alternate number is incorrect. Please re-enter a number.")>
    <InlineData("2020", "12a", "The expiry date and time cannot be less than the current date and time.<br><br>Alternate number is incorrect.")>
    Public Sub PastExpiryOrBadAlternateNumberShowsItsMessageAndSavesNothing(ByVal year As String, ByVal alternate As String, ByVal message As String)
        ' A blank year becomes next year, so in the second case only the alternate number can
        ' fail; when both checks fail, the messages are joined by two line breaks.
        Dim dana As Site = Submit("MTG", "01", "01", If(year = "", NextYear, year), "10", "00", alternate, "Not saved")
        Assert.Contains(message, dana.Html)
        ' The notes text "Not saved" is missing from a fresh load of Status.aspx only if nothing
        ' was stored.
        Assert.DoesNotContain("Not saved", dana.Get("Status.aspx"))
    End Sub

    <Theory>
    <InlineData("01", "abcd")>
    <InlineData("13", "")>
    Public Sub DateThatIsNoRealDateShowsTheInvalidDateMessage(ByVal month As String, ByVal year As String)
        ' Month 13 and year "abcd" make no date, and the page answers with the same message as a
        ' date in the past.
        Dim html As String = Submit("MTG", "01", month, If(year = "", NextYear, year), "10", "00", "", "").Html
        Assert.Contains("The expiry date and time cannot be less than the current date and time.", html)
    End Sub

    <Fact>
    Public Sub TodayWithoutATimeIsAcceptedAsExpiry()
        ' Day and month are sent unpadded, for example "5" and "3"; with hour and minute empty,
        ' today still counts as not before now.
        Dim html As String = Submit("MTG", Date.Today.Day.ToString(), Date.Today.Month.ToString(), Date.Today.Year.ToString(), "", "", "", "Until tonight").Html
        Assert.Contains("Welcome Dana", html)
        Assert.Contains(">Until tonight<", html)
    End Sub

    <Fact>
    Public Sub RefreshShowsTheColleaguesChangedStatus()
        ' The status is first reset to available, so the check below sees a change whatever an
        ' earlier test saved for C009.
        Submit("AVL", "", "", "", "", "", "", "")
        Dim anna As Site = Site.SignIn("anna", "anna-pass")
        Assert.Contains(">Available<", anna.Get("Status.aspx?cRef=C009"))
        ' The ampersand in the notes must come back HTML-encoded as "R&amp;D after" on the other
        ' user's page.
        Submit("MTG", "", "", "", "", "", "", "R&D after")
        ' A refresh postback on the already-loaded page, with no new Get, must pick up the change.
        anna.PostBack("btnRefresh", "Refresh")
        Assert.Contains("Dana's Status", anna.Html)
        Assert.Contains(">In a meeting<", anna.Html)
        Assert.Contains(">R&amp;D after<", anna.Html)
    End Sub

End Class
