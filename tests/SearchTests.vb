Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Threading.Tasks
Imports PresenceWeb
Imports Xunit

''' <summary>Find Status and its results on the started site, and the searches behind them in-process.</summary>
Public Class SearchTests

    ' A result row as Rows gives it: image|first name@link's cRef|last name@link's cRef|login|extension|status.
    Private Shared ReadOnly Expected As New Dictionary(Of String, String) From {
        {"C002", "images/PresenceSet.gif|Ben@C002|Carter@C002|ben|2101|In a meeting"},
        {"C003", "images/PresenceAlternateNo.gif|Ben@C003|Carter@C003|ben|2102|Out of office"},
        {"C004", "images/PresenceDND.gif|Ben@C004|Carter@C004|ben|2103|Do not disturb"},
        {"C005", "images/PresenceAlternateNo.gif|Ben@C005|Carter@C005|ben|2104|Working from home, reacha..."},
        {"C005 uncut", "images/PresenceAlternateNo.gif|Ben@C005|Carter@C005|ben|2104|Working from home, reachable on mobile"},
        {"C006", "images/OnHook.gif|Ben@C006|Carter@C006|ben|2105|Available"},
        {"C007", "images/OnHook.gif|Ben@C007|Carter@C007|ben|2106|Available"},
        {"C008", "images/PresenceSet.gif|Ben@C008|Carter@C008|ben|2107|In a meeting"},
        {"C010", "images/PresenceDND.gif|Maximiliana-Alexandrina-J...@C010|Featherstonehaugh-Cholmon...@C010|max|2301|Do not disturb"}}

    ''' <summary>
    ''' Opens FindPage and sends what its search form sends for a button: Currentbtn naming it, the
    ''' fields (empty unless given) and none of the server form's hidden fields.
    ''' </summary>
    Private Shared Function Search(ByVal browser As Site, ByVal button As String, ByVal ParamArray fields As String()) As String
        ' FindPage is fetched first, as a browser would, and its HTML is then dropped so that Post
        ' adds none of its hidden fields. Fields given later override the empty defaults and the
        ' page size of 5, because Post writes the pairs in order into one dictionary.
        browser.Get("FindPage.aspx")
        browser.Html = Nothing
        Return browser.Post("SearchResults.aspx", {"Currentbtn", button, "tbDirectoryNo", "", "tbContactFN", "", "tbContactLN", "",
            "ddlStatus", "", "tbUser", "", "ddlMaxRecords", "5"}.Concat(fields).ToArray())
    End Function

    ''' <summary>
    ''' Only rows whose first cell opens with an img are taken, so the header row with its
    ''' &amp;nbsp; cell is skipped. Each img cell is reduced to its src. A Status.aspx?cRef=X link
    ''' with text T becomes "T@X", and the cells are joined with "|".
    ''' </summary>
    Private Shared Function Rows(ByVal html As String) As String()
        Return Regex.Matches(html, "<tr>\s*<td><img.*?</tr>", RegexOptions.Singleline).Cast(Of Match)().Select(
            Function(row) String.Join("|", Regex.Matches(row.Value, "<td>(.*?)</td>").Cast(Of Match)().Select(
                Function(cell) Regex.Replace(Regex.Replace(cell.Groups(1).Value, "<img src='([^']*)'[^>]*>", "$1"),
                    "<a href=""Status\.aspx\?cRef=([^""]*)"">([^<]*)</a>", "$2@$1")))).ToArray()
    End Function

    ''' <summary>
    ''' The status list must start with an empty option followed by the five statuses in order. The
    ''' form must post to SearchResults.aspx with Currentbtn as its first hidden input. Each field
    ''' and button must name frmSearch in its form attribute.
    ''' </summary>
    <Fact>
    Public Sub FindPageListsTheStatusesAfterABlankOneAndSendsItsFieldsToSearchResults()
        Dim html As String = Site.SignIn("ben", "ben-pass").Get("FindPage.aspx")
        Dim statusList As String = Regex.Match(html, "<select name=""ddlStatus"".*?</select>", RegexOptions.Singleline).Value
        Assert.Equal({"", "Available", "In a meeting", "Out of office", "Do not disturb", "Working from home, reachable on mobile"},
            Regex.Matches(statusList, "<option value=""([^""]*)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value))
        Assert.Matches("<form id=""frmSearch"" method=""post"" action=""SearchResults.aspx"">\s*<input type=""hidden"" id=""Currentbtn""", html)
        For Each name As String In {"tbDirectoryNo", "btnDirectoryNo", "tbContactFN", "tbContactLN", "btnContactName", "ddlStatus",
                                    "btnStatus", "tbUser", "btnUser", "ddlMaxRecords"}
            Assert.Matches("name=""" & name & """[^>]* form=""frmSearch""", html)
        Next
    End Sub

    ''' <summary>
    ''' Each of the four buttons must carry the translated caption "Suchen" as its value.
    ''' </summary>
    <Fact>
    Public Sub FindButtonsShowTheTranslatedFindCaption()
        Dim html As String = Site.SignIn("ben", "ben-pass").Get("FindPage.aspx")
        For Each name As String In {"btnDirectoryNo", "btnContactName", "btnStatus", "btnUser"}
            Assert.Matches("name=""" & name & """ value=""Suchen""", html)
        Next
    End Sub

    ' The name search leaves out the cut to 29 characters that the other searches make.
    <Theory>
    <InlineData("btnDirectoryNo", "tbDirectoryNo", "210", "ddlMaxRecords", "20", "C002 C003 C004 C005 C006 C007 C008")>
    <InlineData("btnContactName", "tbContactFN", "be", "tbContactLN", "car", "C002 C003 C004 C005 uncut C006 C007 C008")>
    <InlineData("btnStatus", "ddlStatus", "Do not disturb", "ddlMaxRecords", "20", "C004 C010")>
    <InlineData("btnUser", "tbUser", "BEN", "ddlMaxRecords", "20", "C002 C003 C004 C005 C006 C007 C008")>
    Public Sub EachSearchShowsTheContactsItsStartMatches(ByVal button As String, ByVal field As String, ByVal value As String,
                                                        ByVal field2 As String, ByVal value2 As String, ByVal refs As String)
        ' The extra "ddlMaxRecords" "20" pair comes last, so it overrides the page size of 5 and
        ' any field2 value, and every match fits on one page. Only the name search on "be" and
        ' "car" shows C005's status in full. The status search finds just C004 and C010.
        Dim html As String = Search(Site.SignIn("ben", "ben-pass"), button, field, value, field2, value2, "ddlMaxRecords", "20")
        ' The split happens only at spaces not followed by "uncut". "C004 C005 uncut C006"
        ' therefore gives the keys C004, "C005 uncut" and C006.
        Assert.Equal(Regex.Split(refs, " (?!uncut)").Select(Function(r) Expected(r)), Rows(html))
        ' The header row must be present even though Rows skips it.
        Assert.Contains("<td>&nbsp;</td><td>First name</td><td>Last name</td><td>Windows login</td><td>Extension</td><td>Status</td>", html)
    End Sub

    ''' <summary>
    ''' An empty field gives the heading "Search all" and the first 5 of 10 records at the default
    ''' page size. A start that matches nothing gives "No matching records". The name search's
    ''' heading for "Zed" keeps a space after it, where the empty last name follows.
    ''' </summary>
    <Theory>
    <InlineData("btnDirectoryNo", "tbDirectoryNo", "", "Search all", "[ 1 - 5 of 10 ]")>
    <InlineData("btnContactName", "tbContactFN", "", "Search all", "[ 1 - 5 of 10 ]")>
    <InlineData("btnStatus", "ddlStatus", "", "Search all", "[ 1 - 5 of 10 ]")>
    <InlineData("btnUser", "tbUser", "", "Search all", "[ 1 - 5 of 10 ]")>
    <InlineData("btnDirectoryNo", "tbDirectoryNo", "9", "Search for ""9""", "No matching records")>
    <InlineData("btnContactName", "tbContactFN", "Zed", "Search for ""Zed """, "No matching records")>
    <InlineData("btnUser", "tbUser", "zz", "Search for ""zz""", "No matching records")>
    Public Sub AnEmptyFieldSearchesAllAndAStartThatMatchesNothingSaysSo(ByVal button As String, ByVal field As String,
                                                                       ByVal value As String, ByVal heading As String, ByVal result As String)
        Dim html As String = Search(Site.SignIn("ben", "ben-pass"), button, field, value)
        Assert.Contains("<span id=""LbSearchBy"">" & heading & "</span>", html)
        Assert.Contains(result, html)
        ' A range heading means a full first page of 5 rows; "No matching records" means none.
        Assert.Equal(If(result.StartsWith("["), 5, 0), Rows(html).Length)
    End Sub

    ''' <summary>
    ''' The user search for "ben" has 7 matches. The first page has no Prev button. Next shows
    ''' records 6 and 7 and no Next button. Prev returns to 1 - 5. A page size of 10 then shows all
    ''' 7 and no Next button. PostBack posts each page to SearchResults.aspx along with its hidden
    ''' fields.
    ''' </summary>
    <Fact>
    Public Sub NextPrevAndAnotherPageSizeMoveThroughTheResults()
        Dim browser As Site = Site.SignIn("ben", "ben-pass")
        Search(browser, "btnUser", "tbUser", "ben")
        Assert.Contains("[ 1 - 5 of 7 ]", browser.Html)
        Assert.DoesNotContain("name=""btnPrev""", browser.Html)
        browser.PostBack("btnNext", "Next")
        Assert.Contains("[ 6 - 7 of 7 ]", browser.Html)
        Assert.Equal({Expected("C007"), Expected("C008")}, Rows(browser.Html))
        Assert.DoesNotContain("name=""btnNext""", browser.Html)
        browser.PostBack("btnPrev", "Prev")
        Assert.Contains("[ 1 - 5 of 7 ]", browser.Html)
        Assert.Equal(Expected("C002"), Rows(browser.Html)(0))
        ' Naming the drop-down in __EVENTTARGET makes the postback read as its change event rather
        ' than a button press.
        browser.PostBack("ddlMaxRecords", "10", "__EVENTTARGET", "ddlMaxRecords")
        Assert.Contains("[ 1 - 7 of 7 ]", browser.Html)
        Assert.Equal(7, Rows(browser.Html).Length)
        Assert.DoesNotContain("name=""btnNext""", browser.Html)
    End Sub

    <Fact>
    Public Sub AResultOpensThatColleaguesStatus()
        Dim browser As Site = Site.SignIn("ben", "ben-pass")
        Search(browser, "btnUser", "tbUser", "max")
        ' The match value is the relative link itself, which Get resolves against Root. The
        ' colleague's page must show the full 30-character first name, not the one cut in the
        ' results.
        browser.Get(Regex.Match(browser.Html, "Status\.aspx\?cRef=C010").Value)
        Assert.Contains("Maximiliana-Alexandrina-Josefa", browser.Html)
        Assert.Contains("Do not disturb", browser.Html)
    End Sub

    ''' <summary>
    ''' The ContactRef values are joined in list order with spaces; an empty list gives "".
    ''' </summary>
    Private Shared Function Refs(ByVal list As PSCMSearchContactList) As String
        Return String.Join(" ", list.Cast(Of PSCMSearchContact)().Select(Function(c) c.ContactRef))
    End Function

    <Fact>
    Public Sub PagedSearchByUserGoesForwardBackAndShowsTheSamePageAgain()
        Dim client As New PSCMWebClientClass
        Dim start, prev As Integer
        ' start and prev change between calls, as the final assert shows. The first call from 0
        ' gives five records. Next gives the last two. -1 goes back to the first page. 0 repeats
        ' the page from prev and leaves start 5 and prev 0.
        Assert.Equal("C002 C003 C004 C005 C006", Refs(client.SearchByUser("", "ben", start, prev, 5, 1)))
        Assert.Equal("C007 C008", Refs(client.SearchByUser("", "ben", start, prev, 5, 1)))
        Assert.Equal("C002 C003 C004 C005 C006", Refs(client.SearchByUser("", "ben", start, prev, 5, -1)))
        Assert.Equal("C002 C003 C004 C005 C006", Refs(client.SearchByUser("", "ben", start, prev, 5, 0)))
        Assert.Equal({5, 0}, {start, prev})
    End Sub

    ' The record after a page is fetched but not shown; when that fetch fails the next start stays
    ' at the page's own start. Back never starts below 0, and moveNext 0 starts from prevIndex.
    <Theory>
    <InlineData(0, 0, 6, 1, "C002 C003 C004 C005 C006 C007", 6, 0)>
    <InlineData(0, 0, 7, 1, "C002 C003 C004 C005 C006 C007 C008", 0, 0)>
    <InlineData(5, 5, 5, 1, "C007 C008", 5, 5)>
    <InlineData(9, 3, 5, -1, "C002 C003 C004 C005 C006", 5, 0)>
    <InlineData(9, 3, 2, 0, "C005 C006", 5, 3)>
    Public Sub PagedSearchByUserLooksAheadOneRecord(ByVal start As Integer, ByVal prev As Integer, ByVal max As Integer,
                                                   ByVal moveNext As Integer, ByVal refsShown As String, ByVal nextStart As Integer, ByVal nextPrev As Integer)
        ' These are traces of the cases. With max 6 from 0, six records show and start becomes 6,
        ' because a seventh exists. With max 7, all seven show; no eighth exists, so start stays
        ' 0. From start 9 and prev 3 with max 2 and moveNext 0, records 4 and 5 show, start
        ' becomes 5 and prev stays 3.
        Assert.Equal(refsShown, Refs(New PSCMWebClientClass().SearchByUser("", "ben", start, prev, max, moveNext)))
        Assert.Equal({nextStart, nextPrev}, {start, prev})
    End Sub

    ''' <summary>
    ''' A status other than available maps like this. DND "82" with an alternate number gives
    ''' PresenceDNDAlternateNo. "78" with one gives PresenceAlternateNo. "82" with an empty number
    ''' gives PresenceDND. "78" with Nothing gives PresenceSet. "available" in either letter case
    ''' gives OnHook whatever DND and the number hold.
    ''' </summary>
    <Theory>
    <InlineData("In a meeting", "82", "2299", "images/PresenceDNDAlternateNo.gif")>
    <InlineData("In a meeting", "78", "2299", "images/PresenceAlternateNo.gif")>
    <InlineData("In a meeting", "82", "", "images/PresenceDND.gif")>
    <InlineData("In a meeting", "78", Nothing, "images/PresenceSet.gif")>
    <InlineData("AVAILABLE", "82", "2299", "images/OnHook.gif")>
    <InlineData("available", "82", "", "images/OnHook.gif")>
    Public Sub GetStatusImageChoosesByAlternateNumberDoNotDisturbAndAvailable(ByVal status As String, ByVal dnd As String,
                                                                            ByVal alternate As String, ByVal image As String)
        Dim contact As New PSCMSearchContact With {.ContactStatus = status, .DND = dnd, .AlternateNO = alternate}
        ' GetStatusImage is a private instance method. Without NonPublic and Instance, GetMethod
        ' returns Nothing and Invoke throws a NullReferenceException.
        Dim getStatusImage As MethodInfo = GetType(PSCMWebClientClass).GetMethod("GetStatusImage", BindingFlags.NonPublic Or BindingFlags.Instance)
        Assert.Equal(image, getStatusImage.Invoke(New PSCMWebClientClass, {contact}))
    End Sub

    <Theory>
    <InlineData("Working from home, reachable", "Working from home, reachable")>
    <InlineData("Working from home, reachable ", "Working from home, reacha...")>
    <InlineData("Maximiliana-Alexandrina-Josefa", "Maximiliana-Alexandrina-J...")>
    <InlineData("", "")>
    <InlineData(Nothing, Nothing)>
    Public Sub ResultsCutTextOf29CharactersOrMore(ByVal text As String, ByVal shown As String)
        ' At 29 characters or more, the text becomes its first 25 characters plus "...". 28
        ' characters pass unchanged, and so do "" and Nothing.
        Assert.Equal(shown, StringConst.AdjustStringLength(text, 29))
    End Sub

    ' The loops end only when the presence client sets every index to -1 past the last match.
    <Theory>
    <InlineData("DN", "23", "C010")>
    <InlineData("DN", "9", "")>
    <InlineData("Status", "In a meeting", "C002 C008")>
    <InlineData("Status", "Retired", "")>
    <InlineData("User", "an", "C001")>
    <InlineData("User", "q", "")>
    <InlineData("Name", "Dana|Ev", "C009")>
    <InlineData("Name", "|Zed", "")>
    Public Sub StartSearchesEndAfterTheirLastMatch(ByVal kind As String, ByVal start As String, ByVal refsFound As String)
        ' The search runs on a task with a 10-second wait, so a loop that never ends fails the
        ' test instead of hanging the run. For the name case, "first|last" is split, and "|Zed"
        ' gives an empty first name.
        Dim client As New PSCMWebClientClass
        Dim search As Task(Of PSCMSearchContactList) = Task.Run(
            Function()
                Select Case kind
                    Case "DN" : Return client.SearchByDNStart("", start)
                    Case "Status" : Return client.SearchByStatusStart("", start)
                    Case "User" : Return client.SearchByUserStart("", start)
                    Case Else : Return client.SearchByNameStart("", start.Split("|"c)(0), start.Split("|"c)(1))
                End Select
            End Function)
        Assert.True(search.Wait(TimeSpan.FromSeconds(10)), "the search did not end")
        Assert.Equal(refsFound, Refs(search.Result))
    End Sub

End Class
