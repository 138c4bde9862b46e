' Wraps a PSCM.PSCMClientClass instance so a web page can read and set contact presence status and
' search contacts. Every public call forwards to that component and turns its negative integer
' returns into Nothing, False or an empty result. Raw results are reshaped for display: dates
' become padded strings, DND flags become "NO"/"Yes", and status image constants are chosen from
' status, DND and alternate number. Each method sets the shared DebugCode checkpoint before its
' risky steps, so any LogWrite call reports the last step reached. LogWrite also depends on the
' instance existing, so nothing is logged if construction failed.
Imports System.Web
Imports PSCM
Imports PSCM.PSCMReturnCodes


Public Class PSCMWebClientClass

    ''' <summary>
    ''' Created once in New; every other method, including LogWrite, needs it to be non-Nothing to
    ''' do any work.
    ''' </summary>
    Dim PSCMobj As PSCM.PSCMClientClass
    Dim PSCMreturn As PSCM.PSCMReturnCodes
    Dim PSCMTypes As PSCM.PSCMPropertyTypes
    Public Exception_Msg As String
    ''' <summary>
    ''' Width used to lay out status names, written by GetStatuses: it never goes below 23 and grows
    ''' to the longest display name returned.
    ''' </summary>
    Public MaxStatusLength As Integer

    ''' <summary>
    ''' If creating the component throws, PSCMobj stays Nothing. LogWrite then returns False without
    ''' logging, and the methods that check PSCMobj return early.
    ''' </summary>
    Public Sub New()
        Try
            ' DebugCode is a checkpoint number passed to every log entry; 21 and 22 bracket the
            ' component construction.
            DebugCode = 21
            If PSCMobj Is Nothing Then

                PSCMobj = New PSCM.PSCMClientClass
            End If

            DebugCode = 22
        Catch ex As Exception
            LogWrite(PSCMLogLevels.Exception, DebugCode, MID_PSCM_MODULE, ex.Message)
        End Try
    End Sub

    Public Function GetLogLevel() As Integer
        Dim Log_Level As String
        ' The level comes back as a string and is converted with CType. A non-numeric value throws
        ' InvalidCastException, which is not caught here.
        PSCMobj.GetConfigurationProperty(PSCMConfigProperties.PSCMConfigLoglevel, Log_Level)
        Return CType(Log_Level, Integer)
    End Function

    Public Function GetLogControl() As Integer
        Dim Log_Ctrl As Integer
        ' Reads the log control flag stored for the web application entry rather than a global
        ' setting.
        PSCMobj.GetClientAppLogControl(PSCMClientApplications.PSCMWebApp, Log_Ctrl)
        Return Log_Ctrl
    End Function

    Public Function GetDefaultDomain() As String
        Dim DomainString As String
        PSCMobj.GetConfigurationProperty(PSCMConfigProperties.PSCMConfigDefaultDomain, DomainString)
        Return DomainString
    End Function

    ''' <summary>
    ''' Returns Nothing when the component is missing, the lookup returns a negative code, or any
    ''' step throws. Otherwise the lookup's raw values are converted into display strings on a new
    ''' PSCMContactAttribute.
    ''' </summary>
    Public Function GetContactStatus(ByVal contactref As String) As PSCMContactAttribute
        Dim objContact As New PSCMContactAttribute
        Dim StatusTds, Expirytds As Date
        Dim DTnow As Date
        Dim retVal As Integer
        Dim DateFormatType As Boolean
        Try
            DebugCode = 23
            If Not PSCMobj Is Nothing Then


                ' The reference is trimmed for the lookup but stored untrimmed in ContactRef
                ' further down. The name, status, notes, DND and alternate number fields of
                ' objContact are passed directly as the lookup's output slots.
                retVal = PSCMobj.LookupContactStatus(contactref.Trim, objContact.Extension, _
                    objContact.firstname, objContact.lastname, _
                    StatusTds, objContact.PresenceStatus, objContact.Notes, objContact.DND, _
                    Expirytds, objContact.AlternateNumber)
                DebugCode = 24
                If retVal < 0 Then
                    LogWrite(PSCMLogLevels.ComponentErrorInfo, DebugCode, MID_PSCM_MODULE, "Failure return by LookupContactStatus Contact Reference = " & contactref)
                    Exit Function
                End If
                If retVal >= 0 Then

                    ' Read from configuration on every call, so a format change takes effect
                    ' without recreating this object.
                    DateFormatType = IsDayfirst()
                    DebugCode = 25
                    objContact.ContactRef = contactref
                    objContact.fullname = objContact.firstname & " " & objContact.lastname
                    objContact.IsExpired = False
                    objContact.ExpiresToday = False
                    If DateFormatType = True Then
                        ' Date format is dd/mm/yy
                        objContact.EventDate = PadTwoDigits(StatusTds.Day) & "/" & PadTwoDigits(StatusTds.Month) & "/" & PadTwoDigits(StatusTds.Year)
                        objContact.ExpiryDate = PadTwoDigits(Expirytds.Day) & "/" & PadTwoDigits(Expirytds.Month) & "/" & PadTwoDigits(Expirytds.Year)
                    Else
                        ' Date format is mm/dd/yy
                        objContact.EventDate = PadTwoDigits(StatusTds.Month) & "/" & PadTwoDigits(StatusTds.Day) & "/" & PadTwoDigits(StatusTds.Year)
                        objContact.ExpiryDate = PadTwoDigits(Expirytds.Month) & "/" & PadTwoDigits(Expirytds.Day) & "/" & PadTwoDigits(Expirytds.Year)
                    End If

                    ' A status time of exactly 00:00 is shown as no time, so a midnight event
                    ' looks the same as a date-only event.
                    If StatusTds.Hour = 0 And StatusTds.Minute = 0 Then
                        objContact.EventTime = ""
                    Else
                        objContact.EventTime = PadTwoDigits(StatusTds.Hour) & ":" & PadTwoDigits(StatusTds.Minute)
                    End If

                    ' This date literal is treated as "no expiry set": the date text is cleared
                    ' and the expiry flags keep the False values set above.
                    If Expirytds = #12/30/1899# Then
                        objContact.ExpiryDate = ""
                    Else

                        DTnow = Now()

                        ' Both flags can be true at once. An expiry of today at 09:00 checked at
                        ' 14:00 is expired and expires today. A date-only expiry stored as 00:00
                        ' today also counts as expired for the whole of today.
                        If Expirytds < DTnow Then
                            objContact.IsExpired = True
                        End If

                        If Expirytds.Year = DTnow.Year And Expirytds.Month = DTnow.Month And Expirytds.Day = DTnow.Day Then
                            objContact.ExpiresToday = True
                        End If


                        ' The split day, month and year parts use the same padding, so the year is
                        ' four digits here as well.
                        objContact.ExpiryDay = PadTwoDigits(Expirytds.Day)
                        objContact.ExpiryMonth = PadTwoDigits(Expirytds.Month)
                        objContact.ExpiryYear = PadTwoDigits(Expirytds.Year)

                        If Expirytds.Hour = 0 And Expirytds.Minute = 0 Then
                            objContact.ExpiryTime = ""
                            objContact.ExpiryHr = ""
                            objContact.ExpiryMin = ""
                        Else
                            objContact.ExpiryTime = PadTwoDigits(Expirytds.Hour) & ":" & PadTwoDigits(Expirytds.Minute)
                            objContact.ExpiryHr = PadTwoDigits(Expirytds.Hour)
                            objContact.ExpiryMin = PadTwoDigits(Expirytds.Minute)
                        End If
                    End If

                    ' Checked after the date formatting so that an unset status date overrides the
                    ' text built above.
                    If StatusTds = #12/30/1899# Then
                        objContact.EventDate = ""
                        objContact.EventTime = ""

                    End If


                    ' Only the exact string "78" maps to "NO"; every other value, including an
                    ' empty one, becomes "Yes".
                    If objContact.DND = "78" Then
                        objContact.DND = "NO"
                    Else
                        objContact.DND = "Yes"
                    End If
                    LogWrite(PSCMLogLevels.ComponentStatusDebug, DebugCode, MID_PSCM_MODULE, "Fill PSCMContactAttribute First Name " & objContact.firstname & "Last Name " & objContact.lastname & " Event Date " & objContact.EventDate.ToString & " Expiry Date " & objContact.ExpiryDate.ToString & " Presence Status " & objContact.PresenceStatus)
                    Return objContact
                End If

            End If
        Catch ex As Exception
            LogWrite(PSCMLogLevels.Exception, DebugCode, MID_PSCM_MODULE, ex.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Adds a leading zero only for 0 to 9: 7 gives "07", 12 gives "12", and a negative value is
    ''' returned unpadded.
    ''' </summary>
    Private Function PadTwoDigits(ByVal val As Integer) As String
        If val >= 0 And val <= 9 Then
            Return "0" + val.ToString
        Else
            Return val.ToString
        End If
        
    End Function
    ''' <summary>
    ''' Walks the status reasons by index from 0 until GetNextStatusReason returns a negative code.
    ''' It returns the collected list, or Nothing if the component is missing or an exception is
    ''' thrown.
    ''' </summary>
    Public Function GetStatuses(ByVal Length As Integer) As PSCMStatusAttributeList
        ' Reset on every call, so the width reflects only the statuses returned by this call. For
        ' example, names of length 10 and 30 leave it at 30.
        MaxStatusLength = 23
        Try
            Dim retVal, ComponentStatus As Integer
            Dim counter As Integer
            Dim statusListObj As PSCMStatusAttributeList
            DebugCode = 26
            If Not PSCMobj Is Nothing Then

                statusListObj = New PSCMStatusAttributeList
                counter = 0

                Dim go_on As Boolean = True

                Do
                    Dim statusObj As New PSCMStatusAttribute

                    DebugCode = 27
                    ' The index is advanced before the result is checked, so a failed attributes
                    ' lookup skips that entry and still moves on to the next index.
                    retVal = PSCMobj.GetNextStatusReason(counter, statusObj.StatusRef, statusObj.DisplaySeq, _
                                    statusObj.Priority, statusObj.DisplayName)
                    counter = counter + 1

                    If retVal >= 0 Then
                        If statusObj.DisplayName.Length > MaxStatusLength Then
                            MaxStatusLength = statusObj.DisplayName.Length
                        End If

                        DebugCode = 28

                        ' A second call fills the per-status behaviour flags. A status is added to
                        ' the list only when both this call and the enumeration call succeed.
                        ComponentStatus = PSCMobj.GetStatusAttributes(statusObj.StatusRef, statusObj.bDND, _
                                statusObj.bAllowFFT, statusObj.bExpiryDate, statusObj.bExpiryTime, statusObj.bDefaultContactNo)

                        If ComponentStatus >= 0 Then


                            LogWrite(PSCMLogLevels.ComponentStatusDebug, DebugCode, MID_PSCM_MODULE, "PSCMWebClientClass.GetStatuses Status Ref " & statusObj.StatusRef & "Status Name " & statusObj.DisplayName)

                            statusListObj.Add(statusObj)
                        Else
                            LogWrite(PSCMLogLevels.ComponentErrorInfo, DebugCode, MID_PSCM_MODULE, "PSCMWebClientClass.GetStatuses Status Ref " & statusObj.StatusRef & "Status Name " & statusObj.DisplayName)
                        End If
                    Else
                        ' A negative return from the enumeration is the only way this loop ends.
                        ' The entry is logged with whatever fields the failed call left.
                        LogWrite(PSCMLogLevels.ComponentErrorInfo, DebugCode, MID_PSCM_MODULE, "PSCMWebClientClass.GetStatuses Status Ref " & statusObj.StatusRef & "Status Name " & statusObj.DisplayName)
                        go_on = False
                    End If

                Loop While go_on = True
                DebugCode = 29
                Return statusListObj
            End If
        Catch ex As Exception
            LogWrite(PSCMLogLevels.Exception, DebugCode, MID_PSCM_MODULE, "PSCMWebClientClass.GetStatuses Exception " & ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Decides whether dates are shown day first. It returns True when configuration cannot be read
    ''' or an exception is thrown, so day-first is the fallback.
    ''' </summary>
    Public Function IsDayfirst() As Boolean
        Dim retVal As Integer
        Dim strDateFormat As String

        Try

            ' Preset value that remains in place if the configuration call does not overwrite it.
            strDateFormat = "dd/mm/yyyy"

            DebugCode = 30

            retVal = PSCMobj.GetConfigurationProperty(PSCMConfigProperties.PSCMConfigDateFormat, strDateFormat)
            LogWrite(PSCMLogLevels.ComponentStatusDebug, DebugCode, MID_PSCM_MODULE, "PSCMWebClientClass.IsDayfirst return" & retVal.ToString)

            If retVal >= 0 Then

                Dim DateArray As String()

                ' The format is split on hyphens and only the first part is compared with "dd".
                ' "dd-mm-yyyy" gives True and "mm-dd-yyyy" gives False. A value with no hyphen
                ' stays whole in element 0, so it gives True only when it is exactly "dd".
                DateArray = strDateFormat.Split("-"c)

                If DateArray(0) = "dd" Then
                    Return True
                Else
                    Return False
                End If
            Else
                DebugCode = 31
                Return True
            End If
        Catch ex As Exception
            LogWrite(PSCMLogLevels.Exception, DebugCode, MID_PSCM_MODULE, "PSCMWebClientClass.IsDayfirst Exception " & ex.Message)
            Return True
        End Try
    End Function

    ''' <summary>
    ''' All string arguments are trimmed before the call, so passing Nothing for any of them throws.
    ''' That exception is logged and the function falls through to its default of False.
    ''' </summary>
    Public Function SetStatus(ByVal contactRefParm As String, ByVal eventTdsParm As Date, _
                        ByVal statusRefParm As String, ByVal statusInfoParm As String, _
                        ByVal ExpiryTdsParm As Date, ByVal alternateNoParm As String) As Boolean
        Dim retVal As Integer

        Try
            If PSCMobj Is Nothing Then
                Return False
            End If
            DebugCode = 32
            retVal = PSCMobj.SetContactStatus(contactRefParm.Trim, eventTdsParm, _
                        statusRefParm.Trim, statusInfoParm.Trim, ExpiryTdsParm, alternateNoParm.Trim)

            If retVal >= 0 Then
                LogWrite(PSCMLogLevels.ComponentInfoDebug, DebugCode, MID_PSCM_MODULE, "PSCMWebClientClass.SetStatus")
                Return True
            Else
                LogWrite(PSCMLogLevels.ComponentErrorInfo, DebugCode, MID_PSCM_MODULE, "PSCMWebClientClass.SetStatus: Component Return fail contact reference =" & contactRefParm)
                Return False
            End If
        Catch ex As Exception
            LogWrite(PSCMLogLevels.Exception, DebugCode, MID_PSCM_MODULE, "PSCMWebClientClass.SetStatus Exception " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Paged search by user value. startIndex and prevIndex are ByRef and carry the paging position
    ''' between calls: moveNext 1 continues from startIndex, 0 repeats the page at prevIndex, and -1
    ''' steps back one page size from prevIndex, clamped at 0.
    ''' </summary>
    Public Function SearchByUser(ByVal contactRefParm As String, ByVal searchValueParm As String, _
            ByRef startIndex As Integer, ByRef prevIndex As Integer, Optional ByVal maxNoRecords As Integer = 5, _
            Optional ByVal moveNext As Integer = 1) As PSCMSearchContactList


        Try

            Dim j, retVal As Integer
            Dim SearchListObj As PSCMSearchContactList
            Dim SearchObj As PSCMSearchContact
            If PSCMobj Is Nothing Then
                Exit Function
            End If

            DebugCode = 39
            ' Example with prevIndex 10, startIndex 15 and page size 5: moving back sets
            ' startIndex to 5, and the lines below then fetch indices 5 to 9 and leave prevIndex 5
            ' and startIndex 10.
            If moveNext = -1 Then
                startIndex = prevIndex - maxNoRecords
                If startIndex < 0 Then
                    startIndex = 0
                End If
            ElseIf moveNext = 0 Then
                startIndex = prevIndex
            End If

            SearchListObj = New PSCMSearchContactList
            ' j starts one below the first index because the loop increments it before use.
            ' prevIndex records this page's start so the next call can repeat or step back.
            j = startIndex - 1
            prevIndex = startIndex
            startIndex = startIndex + maxNoRecords
            Do
                j = j + 1

                DebugCode = 40
                SearchObj = New PSCMSearchContact

                ' Unlike the other overload, this one passes the trimmed search value and the
                ' contact reference in this order. It also does not fetch DND or alternate number,
                ' so only two images are possible here.
                retVal = PSCMobj.GetNextUserContact(j, searchValueParm.Trim, contactRefParm, _
                        SearchObj.ContactRef, SearchObj.ContactDN, SearchObj.Contactfirstname, _
                        SearchObj.Contactlastname, SearchObj.ContactStatus)

                If retVal < 0 Then
                    LogWrite(PSCMLogLevels.ComponentErrorInfo, DebugCode, MID_PSCM_MODULE, "PSCMWebClientClass.SearchByUser: index=" & j.ToString & " Component Return=" & retVal.ToString())
                    ' When the component runs out of records, startIndex is put back to this
                    ' page's start. A following "next" request then starts from this page again
                    ' instead of skipping ahead.
                    startIndex = prevIndex
                    Exit Do
                End If
                ' The fetch at index startIndex is made only to test whether records remain; that
                ' record is not added. Example: with start 10 and size 5, records 10 to 14 are
                ' added and the loop stops when j reaches 15.
                If j = startIndex Then
                    Exit Do
                End If

                LogWrite(PSCMLogLevels.ComponentInfoTrace, DebugCode, MID_PSCM_MODULE, "PSCMWebClientClass.SearchByUser  Contact Ref= " & SearchObj.ContactRef)
                ' Compares case-insensitively, so "available" and "AVAILABLE" also get the on-hook
                ' image.
                If String.Compare(SearchObj.ContactStatus, "Available", True) = 0 Then
                    SearchObj.StatusImage = ON_HOOK_IMG
                Else
                    SearchObj.StatusImage = PRESENCE_SET_IMG
                End If

                SearchListObj.Add(SearchObj)
            Loop
            DebugCode = 41
            Return SearchListObj

        Catch ex As Exception
            LogWrite(PSCMLogLevels.Exception, DebugCode, MID_PSCM_MODULE, "PSCMWebClientClass.SearchByUser Exception " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Collects every contact whose names start with the given first and last name, using a
    ''' three-level index i, j, k. Each hit is completed with DND and alternate number from a status
    ''' lookup before its image is chosen.
    ''' </summary>
    Public Function SearchByNameStart(ByVal contactRefParm As String, ByVal searchFNParm As String, _
                                ByVal searchLNParm As String) As PSCMSearchContactList
        Dim loopCount, i, j, k, retVal As Integer
        Dim SearchListObj As PSCMSearchContactList
        Dim SearchObj As PSCMSearchContact
        Dim Extension As String
        Dim EventTds As DateTime

        Try
            If PSCMobj Is Nothing Then Exit Function

            DebugCode = 42
            SearchListObj = New PSCMSearchContactList
            ' The code here only increments these indices from -1, so each Loop While ends only
            ' when GetNextNameStartContact writes -1 back into the matching index.
            i = -1
            j = -1
            k = -1
            DebugCode = 43
            loopCount = 0
            Do
                i = i + 1
                Do
                    j = j + 1
                    Do
                        k = k + 1
                        loopCount = loopCount + 1
                        SearchObj = New PSCMSearchContact
                        ' Trimmed search text is placed in the result object's name fields and
                        ' passed from there into the component call.
                        SearchObj.Contactfirstname = searchFNParm.Trim
                        SearchObj.Contactlastname = searchLNParm.Trim
                        retVal = PSCMobj.GetNextNameStartContact(i, j, k, SearchObj.Contactfirstname, _
                                SearchObj.Contactlastname, contactRefParm, SearchObj.ContactRef, SearchObj.ContactDN, _
                                SearchObj.ContactDomainUser, SearchObj.ContactStatus)
                        If retVal >= 0 Then
                            Extension = Nothing
                            EventTds = Nothing
                            ' Extension and EventTds act as scratch targets for the lookup outputs
                            ' that are not needed; only DND and AlternateNO are kept. This
                            ' lookup's return value replaces retVal but is not checked.
                            retVal = PSCMobj.LookupContactStatus(SearchObj.ContactRef.Trim, Extension, Extension, Extension, _
                                        EventTds, Extension, Extension, SearchObj.DND, _
                                        EventTds, SearchObj.AlternateNO)

                            ' The image depends on DND and AlternateNO, so it must be chosen after
                            ' the lookup above. This search adds entries without passing them
                            ' through AdjustStringLength.
                            SearchObj.StatusImage = GetStatusImage(SearchObj)
                            SearchListObj.Add(SearchObj)
                            LogWrite(PSCMLogLevels.ComponentInfoDebug, DebugCode, MID_PSCM_MODULE, "PSCMWebClientClass.SearchByNameStart Contact Ref= " & SearchObj.ContactRef)
                        Else
                            LogWrite(PSCMLogLevels.ComponentErrorInfo, DebugCode, MID_PSCM_MODULE, "PSCMWebClientClass.SearchByNameStart: index i=" & i.ToString & " j=" & j.ToString & " k=" & k.ToString & " Component Return=" & retVal.ToString)
                        End If
                    Loop While k <> -1
                Loop While j <> -1
            Loop While i <> -1
            DebugCode = 44
            Return SearchListObj
        Catch ex As Exception
            LogWrite(PSCMLogLevels.Exception, DebugCode, MID_PSCM_MODULE, "PSCMWebClientClass.SearchByNameStart Exception " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Collects contacts whose directory number starts with the search value, using a two-level
    ''' index i, j that this code only increments. Each loop ends only when GetNextDNStartContact
    ''' writes -1 into its index.
    ''' </summary>
    Public Function SearchByDNStart(ByVal contactRefParm As String, ByVal searchValueParm As String) As PSCMSearchContactList
        Dim i, j, retVal As Integer
        Dim SearchListObj As PSCMSearchContactList
        Dim SearchObj As PSCMSearchContact
        Dim Extension As String
        Dim Statustds As DateTime

        Try
            If PSCMobj Is Nothing Then Exit Function

            DebugCode = 33
            SearchListObj = New PSCMSearchContactList
            i = -1
            j = -1
            DebugCode = 34
            Do
                i = i + 1
                Do
                    j = j + 1
                    SearchObj = New PSCMSearchContact
                    ' The trimmed search value goes in through ContactDN, the same field that is
                    ' shortened for display after the lookup.
                    SearchObj.ContactDN = searchValueParm.Trim
                    retVal = PSCMobj.GetNextDNStartContact(i, j, SearchObj.ContactDN, contactRefParm, _
                         SearchObj.ContactRef, SearchObj.ContactDomainUser, SearchObj.Contactfirstname, _
                         SearchObj.Contactlastname, SearchObj.ContactStatus)

                    If retVal >= 0 Then

                        Extension = Nothing
                        Statustds = Nothing
                        ' Same scratch-variable pattern as the name search: only DND and
                        ' AlternateNO are kept for GetStatusImage.
                        retVal = PSCMobj.LookupContactStatus(SearchObj.ContactRef.Trim, Extension, Extension, Extension, _
                                    Statustds, Extension, Extension, SearchObj.DND, _
                                    Statustds, SearchObj.AlternateNO)

                        SearchObj.StatusImage = GetStatusImage(SearchObj)

                        ' Each display field is passed through AdjustStringLength with 29, after
                        ' the image is chosen so the status comparison uses the full text.
                        SearchObj.Contactfirstname = AdjustStringLength(SearchObj.Contactfirstname, 29)
                        SearchObj.Contactlastname = AdjustStringLength(SearchObj.Contactlastname, 29)
                        SearchObj.ContactStatus = AdjustStringLength(SearchObj.ContactStatus, 29)
                        SearchObj.ContactDomainUser = AdjustStringLength(SearchObj.ContactDomainUser, 29)
                        SearchObj.ContactDN = AdjustStringLength(SearchObj.ContactDN, 29)
                        SearchListObj.Add(SearchObj)
                        LogWrite(PSCMLogLevels.ComponentInfoDebug, DebugCode, MID_PSCM_MODULE, "PSCMWebClientClass.SearchByDNStart Contact DN= " & SearchObj.ContactDN)
                    Else
                        LogWrite(PSCMLogLevels.ComponentErrorInfo, DebugCode, MID_PSCM_MODULE, "PSCMWebClientClass.SearchByDNStart : index i=" & i.ToString & " j=" & j.ToString & " Component Return=" & retVal.ToString)
                    End If

                Loop While j <> -1
            Loop While i <> -1
            DebugCode = 35
            Return SearchListObj
        Catch ex As Exception
            LogWrite(PSCMLogLevels.Exception, DebugCode, MID_PSCM_MODULE, "PSCMWebClientClass.SearchByDNStart Exception " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same two-level enumeration and per-hit processing as SearchByDNStart, but the search value
    ''' goes in through ContactStatus and GetNextStatusStartContact.
    ''' </summary>
    Public Function SearchByStatusStart(ByVal contactRefParm As String, ByVal searchValueParm As String) As PSCMSearchContactList
        Dim i, j, retVal As Integer
        Dim SearchListObj As PSCMSearchContactList
        Dim SearchObj As PSCMSearchContact
        Dim Extension As String
        Dim Statustds As DateTime

        Try
            If PSCMobj Is Nothing Then Exit Function

            DebugCode = 36
            SearchListObj = New PSCMSearchContactList
            i = -1
            j = -1
            DebugCode = 37
            Do
                i = i + 1
                Do
                    j = j + 1
                    SearchObj = New PSCMSearchContact
                    SearchObj.ContactStatus = searchValueParm.Trim
                    retVal = PSCMobj.GetNextStatusStartContact(i, j, SearchObj.ContactStatus, contactRefParm, _
                         SearchObj.ContactRef, SearchObj.ContactDN, SearchObj.ContactDomainUser, SearchObj.Contactfirstname, _
                         SearchObj.Contactlastname)

                    If retVal >= 0 Then

                        Extension = Nothing
                        Statustds = Nothing
                        retVal = PSCMobj.LookupContactStatus(SearchObj.ContactRef.Trim, Extension, Extension, Extension, _
                                    Statustds, Extension, Extension, SearchObj.DND, _
                                    Statustds, SearchObj.AlternateNO)

                        SearchObj.StatusImage = GetStatusImage(SearchObj)

                        SearchObj.Contactfirstname = AdjustStringLength(SearchObj.Contactfirstname, 29)
                        SearchObj.Contactlastname = AdjustStringLength(SearchObj.Contactlastname, 29)
                        ' Run after GetStatusImage so that the case-insensitive "Available" test
                        ' sees the untrimmed status.
                        SearchObj.ContactStatus = AdjustStringLength(SearchObj.ContactStatus, 29)
                        SearchObj.ContactDomainUser = AdjustStringLength(SearchObj.ContactDomainUser, 29)
                        SearchObj.ContactDN = AdjustStringLength(SearchObj.ContactDN, 29)

                        SearchListObj.Add(SearchObj)
                        LogWrite(PSCMLogLevels.ComponentInfoDebug, DebugCode, MID_PSCM_MODULE, "PSCMWebClientClass.SearchByStatusStart Contact Status= " & SearchObj.ContactStatus)
                    Else
                        LogWrite(PSCMLogLevels.ComponentErrorInfo, DebugCode, MID_PSCM_MODULE, "PSCMWebClientClass.SearchByStatusStart : index i=" & i.ToString & " j=" & j.ToString & " Component Return=" & retVal.ToString)
                    End If

                Loop While j <> -1
            Loop While i <> -1
            DebugCode = 38
            Return SearchListObj
        Catch ex As Exception
            LogWrite(PSCMLogLevels.Exception, DebugCode, MID_PSCM_MODULE, "PSCMWebClientClass.SearchByStatusStart Exception " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Non-paged overload: fetches user matches from index 0 upward until GetNextUserContact
    ''' returns a negative code, then returns everything collected. It returns Nothing if the
    ''' component is missing or an exception is thrown.
    ''' </summary>
    Public Function SearchByUser(ByVal contactRefParm As String, ByVal searchValueParm As String) As PSCMSearchContactList
        Try
            Dim j, retVal As Integer
            Dim SearchListObj As PSCMSearchContactList
            Dim SearchObj As PSCMSearchContact
            Dim Extension As String
            Dim EventTds As DateTime

            If PSCMobj Is Nothing Then Exit Function
            SearchListObj = New PSCMSearchContactList
            j = -1
            Do
                j = j + 1
                SearchObj = New PSCMSearchContact
                SearchObj.ContactDomainUser = searchValueParm.Trim
                retVal = PSCMobj.GetNextUserContact(j, SearchObj.ContactDomainUser, contactRefParm, _
                    SearchObj.ContactRef, SearchObj.ContactDN, SearchObj.Contactfirstname, _
                    SearchObj.Contactlastname, SearchObj.ContactStatus)

                If retVal >= 0 Then
                    Extension = Nothing
                    EventTds = Nothing
                    ' The result of this lookup is ignored; if it fails, DND and AlternateNO keep
                    ' whatever values the call left in them.
                    PSCMobj.LookupContactStatus(SearchObj.ContactRef.Trim, Extension, Extension, Extension, _
                                EventTds, Extension, Extension, SearchObj.DND, _
                                EventTds, SearchObj.AlternateNO)

                    SearchObj.StatusImage = GetStatusImage(SearchObj)
                    SearchObj.Contactfirstname = AdjustStringLength(SearchObj.Contactfirstname, 29)
                    SearchObj.Contactlastname = AdjustStringLength(SearchObj.Contactlastname, 29)
                    SearchObj.ContactStatus = AdjustStringLength(SearchObj.ContactStatus, 29)
                    SearchObj.ContactDomainUser = AdjustStringLength(SearchObj.ContactDomainUser, 29)
                    SearchObj.ContactDN = AdjustStringLength(SearchObj.ContactDN, 29)
                    SearchListObj.Add(SearchObj)
                    LogWrite(PSCMLogLevels.ComponentInfoDebug, DebugCode, MID_PSCM_MODULE, "PSCMWebClientClass.SearchByUserStart Windows login= " & SearchObj.ContactDomainUser)
                Else
                    ' A negative return is both logged here and the condition that ends the loop,
                    ' so every full search writes one error-level entry.
                    LogWrite(PSCMLogLevels.ComponentErrorInfo, DebugCode, MID_PSCM_MODULE, "PSCMWebClientClass.SearchByUserStart : index i=" & j.ToString & " Component Return=" & retVal.ToString)
                End If

            Loop While retVal >= 0
            Return SearchListObj
        Catch ex As Exception
            LogWrite(PSCMLogLevels.Exception, DebugCode, MID_PSCM_MODULE, "PSCMWebClientClass.SearchByUserStart Exception " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Same as the DN and status prefix searches but matches on the user value through
    ''' GetNextUserStartContact. The loops end only when the component writes -1 into i or j.
    ''' </summary>
    Public Function SearchByUserStart(ByVal contactRefParm As String, ByVal searchValueParm As String) As PSCMSearchContactList
        Dim i, j, retVal As Integer
        Dim SearchListObj As PSCMSearchContactList
        Dim SearchObj As PSCMSearchContact
        Dim Extension As String
        Dim StatusTds As DateTime

        Try
            If PSCMobj Is Nothing Then Exit Function

            DebugCode = 45
            SearchListObj = New PSCMSearchContactList
            i = -1
            j = -1
            DebugCode = 46
            Do
                i = i + 1
                Do
                    j = j + 1
                    SearchObj = New PSCMSearchContact
                    SearchObj.ContactDomainUser = searchValueParm.Trim
                    retVal = PSCMobj.GetNextUserStartContact(i, j, SearchObj.ContactDomainUser, contactRefParm, _
                         SearchObj.ContactRef, SearchObj.ContactDN, SearchObj.Contactfirstname, _
                         SearchObj.Contactlastname, SearchObj.ContactStatus)

                    If retVal >= 0 Then

                        Extension = Nothing
                        StatusTds = Nothing
                        retVal = PSCMobj.LookupContactStatus(SearchObj.ContactRef.Trim, Extension, Extension, Extension, _
                                    StatusTds, Extension, Extension, SearchObj.DND, _
                                    StatusTds, SearchObj.AlternateNO)

                        SearchObj.StatusImage = GetStatusImage(SearchObj)

                        SearchObj.Contactfirstname = AdjustStringLength(SearchObj.Contactfirstname, 29)
                        SearchObj.Contactlastname = AdjustStringLength(SearchObj.Contactlastname, 29)
                        SearchObj.ContactStatus = AdjustStringLength(SearchObj.ContactStatus, 29)
                        SearchObj.ContactDomainUser = AdjustStringLength(SearchObj.ContactDomainUser, 29)
                        SearchObj.ContactDN = AdjustStringLength(SearchObj.ContactDN, 29)
                        SearchListObj.Add(SearchObj)
                        LogWrite(PSCMLogLevels.ComponentInfoDebug, DebugCode, MID_PSCM_MODULE, "PSCMWebClientClass.SearchByUserStart Windows login= " & SearchObj.ContactDomainUser)
                    Else
                        LogWrite(PSCMLogLevels.ComponentErrorInfo, DebugCode, MID_PSCM_MODULE, "PSCMWebClientClass.SearchByUserStart : index i=" & i.ToString & " j=" & j.ToString & " Component Return=" & retVal.ToString)
                    End If

                Loop While j <> -1
            Loop While i <> -1

            DebugCode = 47
            Return SearchListObj
        Catch ex As Exception
            LogWrite(PSCMLogLevels.Exception, DebugCode, MID_PSCM_MODULE, "PSCMWebClientClass.SearchByUserStart Exception " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Picks the list icon from status, DND and alternate number. Any status other than "Available"
    ''' (case-insensitive) gets a presence image. The DND image is used when DND is anything other
    ''' than "78", and the alternate-number image when AlternateNO is non-empty. An exception
    ''' returns Nothing.
    ''' </summary>
    Private Function GetStatusImage(ByVal SearchObj As PSCMSearchContact) As String
        Try
            ' A VB string compared with Nothing also equals the empty string, so this branch is
            ' taken only for a non-empty alternate number.
            If SearchObj.AlternateNO <> Nothing Then
                ' Example: status "Busy", AlternateNO "2001" and DND "78" fail this test but pass
                ' the next one, giving PRESENCE_ALT_NO_IMG.
                If String.Compare(SearchObj.ContactStatus, "Available", True) <> 0 And SearchObj.AlternateNO.Length > 0 And SearchObj.DND <> "78" Then
                    Return PRESENCE_DND_ALT_NO_IMG
                ElseIf String.Compare(SearchObj.ContactStatus, "Available", True) <> 0 And SearchObj.AlternateNO.Length > 0 Then
                    Return PRESENCE_ALT_NO_IMG
                ElseIf String.Compare(SearchObj.ContactStatus, "Available", True) <> 0 And SearchObj.DND <> "78" Then
                    Return PRESENCE_DND_IMG
                ElseIf String.Compare(SearchObj.ContactStatus, "Available", True) <> 0 Then
                    Return PRESENCE_SET_IMG
                Else
                    Return ON_HOOK_IMG
                End If
            Else
                If String.Compare(SearchObj.ContactStatus, "Available", True) <> 0 And SearchObj.DND <> "78" Then
                    Return PRESENCE_DND_IMG
                ElseIf String.Compare(SearchObj.ContactStatus, "Available", True) <> 0 Then
                    Return PRESENCE_SET_IMG
                Else
                    Return ON_HOOK_IMG
                End If
            End If

        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Forwards a message to the component's log when the shared LogLevelThread settings allow it.
    ''' It returns True when nothing is written because of filtering, and False only when the
    ''' component is missing or the write throws.
    ''' </summary>
    Public Function LogWrite(ByVal logLevel As PSCMLogLevels, ByVal debugCodeParm As Integer, _
                                    ByVal ModuleIDParm As String, ByVal msgStr As String) As Boolean
        Try
            If PSCMobj Is Nothing Then
                Return False
            End If

            ' LogCtrl 0 passes only Exception-level entries. LogCtrl 1 passes entries whose level
            ' is at or below LogLevel. Any other value writes nothing.
            If LogLevelThread.LogCtrl = 0 Then

                If logLevel = PSCMLogLevels.Exception Then
                    ' Asc sends the character code of the module ID's first character. An empty
                    ' module ID throws there, and the catch turns that into False.
                    PSCMobj.LogEvent(logLevel, debugCodeParm, PSCMClientApplications.PSCMWebApp, Asc(ModuleIDParm), msgStr)

                End If
            ElseIf logLevel <= LogLevelThread.LogLevel And LogLevelThread.LogCtrl = 1 Then
                PSCMobj.LogEvent(logLevel, debugCodeParm, PSCMClientApplications.PSCMWebApp, Asc(ModuleIDParm), msgStr)
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
