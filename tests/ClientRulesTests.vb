Imports System.IO
Imports System.Reflection
Imports PresenceWeb
Imports Xunit

''' <summary>The rules of the presence client class and the change-status page, in-process on the stand-in's data.</summary>
Public Class ClientRulesTests

    ''' <summary>
    ''' Runs body with a client on a copy of the stand-in's data in another folder, with the date format and the contacts
    ''' given; the stand-in reloads on the folder's change, and again on the way back.
    ''' </summary>
    Private Shared Sub WithData(ByVal dateFormat As String, ByVal contacts As String, ByVal body As Action(Of PSCMWebClientClass))
        ' The current data folder is kept so that the Finally block can restore it.
        Dim stubs As String = Environment.GetEnvironmentVariable("PRESENCEWEB_STUBS")
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        ' Every "dd-mm-yyyy" in the copied file becomes the format under test, and the extra
        ' contacts go in just before the closing tag, after the existing ones.
        File.WriteAllText(Path.Combine(folder, "presence.xml"), File.ReadAllText(Path.Combine(stubs, "presence.xml")) _
            .Replace("dd-mm-yyyy", dateFormat).Replace("</presence>", contacts & "</presence>"))
        Try
            Environment.SetEnvironmentVariable("PRESENCEWEB_STUBS", folder)
            body(New PSCMWebClientClass)
        Finally
            Environment.SetEnvironmentVariable("PRESENCEWEB_STUBS", stubs)
            Dim reloaded As New PSCMWebClientClass
            Directory.Delete(folder, True)
        End Try
    End Sub

    ''' <summary>
    ''' The same contact C002 is shown in both orders; only the day/month order changes, while the
    ''' times and the hour/minute split of 14:00 stay the same.
    ''' </summary>
    <Theory>
    <InlineData("dd-mm-yyyy", "14/12/2026", "10/01/2031")>
    <InlineData("mm-dd-yyyy", "12/14/2026", "01/10/2031")>
    Public Sub DatesFollowTheConfiguredOrder(ByVal dateFormat As String, ByVal eventDate As String, ByVal expiryDate As String)
        WithData(dateFormat, "",
            Sub(client)
                Dim contact As PSCMContactAttribute = client.GetContactStatus("C002")
                Assert.Equal(dateFormat = "dd-mm-yyyy", client.IsDayfirst())
                Assert.Equal({eventDate, "08:15", expiryDate, "14:00", "14", "00"},
                    {contact.EventDate, contact.EventTime, contact.ExpiryDate, contact.ExpiryTime, contact.ExpiryHr, contact.ExpiryMin})
            End Sub)
    End Sub

    ''' <summary>
    ''' This runs on the default data in day-first order. C007 has no times, C004 has only a status
    ''' date, and C008 expires at midnight. An expiry time that is not set is Nothing, while a
    ''' midnight expiry gives an empty string.
    ''' </summary>
    <Theory>
    <InlineData("C007", "", "", "", Nothing)>
    <InlineData("C004", "15/12/2026", "", "", Nothing)>
    <InlineData("C008", "11/12/2026", "13:20", "01/02/2031", "")>
    Public Sub UnsetTimesAreEmptyAndMidnightHasNoTime(ByVal contactRef As String, ByVal eventDate As String, ByVal eventTime As String,
            ByVal expiryDate As String, ByVal expiryTime As String)
        Dim contact As PSCMContactAttribute = New PSCMWebClientClass().GetContactStatus(contactRef)
        Assert.Equal({eventDate, eventTime, expiryDate, expiryTime}, {contact.EventDate, contact.EventTime, contact.ExpiryDate, contact.ExpiryTime})
    End Sub

    <Theory>
    <InlineData(1, True, True)>
    <InlineData(23 * 60 + 59, False, True)>
    <InlineData(-23 * 60 - 59, True, False)>
    <InlineData(36 * 60, False, False)>
    Public Sub ExpiryBeforeNowHasExpiredAndOnTodayExpiresToday(ByVal minutesFromMidnight As Integer, ByVal expired As Boolean, ByVal today As Boolean)
        ' Expiry is written to the minute from today's midnight: 1 gives 00:01 today, 1439 gives
        ' 23:59 today, -1439 gives 00:01 yesterday, and 2160 gives noon tomorrow.
        Dim expiry As String = Date.Today.AddMinutes(minutesFromMidnight).ToString("yyyy-MM-dd'T'HH:mm")
        WithData("dd-mm-yyyy", "<contact ref=""T1"" status=""MTG"" expiry=""" & expiry & """ />",
            Sub(client)
                Dim contact As PSCMContactAttribute = client.GetContactStatus("T1")
                Assert.Equal({expired, today}, {contact.IsExpired, contact.ExpiresToday})
            End Sub)
    End Sub

    <Theory>
    <InlineData("C001", "NO")>
    <InlineData("C004", "Yes")>
    <InlineData("T1", "Yes")>
    Public Sub DoNotDisturbIsNoOnlyForTheNotUsedFlag(ByVal contactRef As String, ByVal dnd As String)
        ' T1 is added with status OLD; the expected "NO" and "Yes" differ in case, and
        ' Assert.Equal compares them exactly.
        WithData("dd-mm-yyyy", "<contact ref=""T1"" status=""OLD"" />",
            Sub(client) Assert.Equal(dnd, client.GetContactStatus(contactRef).DND))
    End Sub

    <Fact>
    Public Sub GetStatusesSkipsAStatusWithoutAttributesAndMeasuresTheLongestName()
        Dim client As New PSCMWebClientClass
        ' The refs come back in this order, and a status without attributes is left out, so its
        ' name has no index and GetItemIndex gives -1.
        Dim statuses As PSCMStatusAttributeList = client.GetStatuses(65)
        Assert.Equal({"AVL", "MTG", "OUT", "DND", "HOM"}, statuses.Cast(Of PSCMStatusAttribute).Select(Function(s) s.StatusRef))
        ' MaxStatusLength is the character count of the longest status name, which is 38 here.
        Assert.Equal("Working from home, reachable on mobile".Length, client.MaxStatusLength)
        Assert.Equal(-1, statuses.GetItemIndex("Retired reason"))
    End Sub

    <Theory>
    <InlineData("2299", True)>
    <InlineData("+1 (555) 0100", True)>
    <InlineData("", True)>
    <InlineData("12a", False)>
    <InlineData("555/0100", False)>
    Public Sub AlternateNumberTakesDigitsAndDialCharactersOnly(ByVal number As String, ByVal valid As Boolean)
        ' Reflection reaches the page's non-public instance method, so this test breaks if
        ' IsValidExtension is renamed, made Shared or given other parameters.
        Dim check As MethodInfo = GetType(ChangeStatus).GetMethod("IsValidExtension", BindingFlags.Instance Or BindingFlags.NonPublic)
        ' An empty number passes, and so do spaces, brackets and a leading plus, while a letter or
        ' a slash fails.
        Assert.Equal(valid, check.Invoke(New ChangeStatus, {number}))
    End Sub

End Class
