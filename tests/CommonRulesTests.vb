Imports System.IO
Imports Xunit

''' <summary>Logging, translation and the caption lengths that every page rests on.</summary>
Public Class CommonRulesTests

    ''' <summary>
    ''' Both shared fields are set to -1 first so that a change can be seen. The test starts the
    ''' thread with a fresh client and polls every 50 ms, for up to 5000 ms, until LogCtrl leaves
    ''' -1. It expects the client to give level 3 and control 1.
    ''' </summary>
    <Fact>
    Public Sub LogLevelThreadReadsLevelAndControlFromTheClient()
        LogLevelThread.LogLevel = -1
        LogLevelThread.LogCtrl = -1
        Dim thread As New LogLevelThread(New PSCMWebClientClass())
        thread.StartThread()
        Dim waited As Integer = 0
        While LogLevelThread.LogCtrl = -1 And waited < 5000
            Threading.Thread.Sleep(50)
            waited += 50
        End While
        ' The thread is stopped before the asserts, so it is stopped even when polling timed out;
        ' the asserts then fail on the remaining -1.
        thread.StopThread()
        Assert.Equal(3, LogLevelThread.LogLevel)
        Assert.Equal(1, LogLevelThread.LogCtrl)
    End Sub

    ''' <summary>
    ''' The cases read this way. Control 0 under level 5 writes an Exception entry but not an Error
    ''' entry. Control 1 under level 3 writes Info but not Verbose. Control 2 writes nothing, even
    ''' for Exception. LogWrite returns True in every case.
    ''' </summary>
    <Theory>
    <InlineData(0, 5, PSCM.PSCMLogLevels.Exception, True)>
    <InlineData(0, 5, PSCM.PSCMLogLevels.Error, False)>
    <InlineData(1, 3, PSCM.PSCMLogLevels.Info, True)>
    <InlineData(1, 3, PSCM.PSCMLogLevels.Verbose, False)>
    <InlineData(2, 5, PSCM.PSCMLogLevels.Exception, False)>
    Public Sub LogWritePassesOnlyWhatControlAndLevelLetThrough(ByVal control As Integer, ByVal level As Integer, ByVal entryLevel As PSCM.PSCMLogLevels, ByVal written As Boolean)
        LogLevelThread.LogCtrl = control
        LogLevelThread.LogLevel = level
        ' A fresh GUID makes the message unique, so entries from earlier cases or runs in
        ' presence.log cannot match it.
        Dim message As String = "log rule " & Guid.NewGuid().ToString()
        Assert.True(New PSCMWebClientClass().LogWrite(entryLevel, 1, StringConst.MID_STATUS, message))
        Dim log As String = Path.Combine(Environment.GetEnvironmentVariable("PRESENCEWEB_STUBS"), "presence.log")
        ' AndAlso keeps ReadAllText from running when the log file does not exist, and a missing
        ' file counts as not written.
        Assert.Equal(written, File.Exists(log) AndAlso File.ReadAllText(log).Contains(message))
    End Sub

    <Fact>
    Public Sub TranslateTakesCaptionsFromTheLanguageFileAndKeepsTheRest()
        Dim login As String = StringConst.LOGIN
        Try
            ' Translate is expected to set LOGIN from the language file while NOTES stays
            ' "Notes:". Only LOGIN is put back, so later tests see its original caption.
            StringConst.Translate()
            Assert.Equal("Anmelden", StringConst.LOGIN)
            Assert.Equal("Notes:", StringConst.NOTES)
        Finally
            StringConst.LOGIN = login
        End Try
    End Sub

    <Fact>
    Public Sub CheckStringLengthsShortensOnlyCaptionsOverTheirLimit()
        ' All four captions are saved before they are changed, so the Finally block restores them
        ' whatever CheckStringLengths does.
        Dim userId As String = StringConst.USER_ID, myStatus As String = StringConst.MY_STATUS_CAPTION
        Dim logout As String = StringConst.LOGOUT, searchStatus As Object = StringConst.SEARCH_STATUS
        Try
            StringConst.USER_ID = "Benutzerkennung des Kontos:"
            StringConst.MY_STATUS_CAPTION = "Exactly twenty-three ch"
            StringConst.LOGOUT = "Twenty-four characters.."
            StringConst.SEARCH_STATUS = "Anwesenheit:x"
            ' These are worked results. The 23-character caption is kept. The 24-character LOGOUT
            ' becomes its first 20 characters plus "...". The 13-character SEARCH_STATUS becomes 8
            ' characters plus "...". The 27-character USER_ID becomes its first 15 characters,
            ' "...", and its closing colon.
            StringConst.CheckStringLengths()
            Assert.Equal("Benutzerkennung...:", StringConst.USER_ID)
            Assert.Equal("Exactly twenty-three ch", StringConst.MY_STATUS_CAPTION)
            Assert.Equal("Twenty-four characte...", StringConst.LOGOUT)
            Assert.Equal("Anwesenh...", StringConst.SEARCH_STATUS)
        Finally
            StringConst.USER_ID = userId : StringConst.MY_STATUS_CAPTION = myStatus
            StringConst.LOGOUT = logout : StringConst.SEARCH_STATUS = searchStatus
        End Try
    End Sub

End Class
