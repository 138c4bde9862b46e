' Stand-in for the presence server's client library, which the site used as a COM component.
' It reads contacts, status reasons and configuration from presence.xml in the folder that the
' PRESENCEWEB_STUBS environment variable names, keeps them in memory for the life of the process
' (a status change lasts until restart, or until a client is made for another folder), and writes
' each LogEvent as a line of presence.log there.
' Calls answer 0 or more on success and less than 0 on failure.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports System.Xml

Namespace PSCM

    ''' <summary>Lower is more severe: LogWrite passes a level at or below the configured one.</summary>
    Public Enum PSCMLogLevels
        Exception = 0
        [Error] = 1
        PSCMError = 1
        DebugError = 1
        LT_ERROR = 1
        log_error = 1
        pscmLogLowLevelError = 1
        ComponentErrorInfo = 2
        DebugWarn = 2
        PSCMWarn = 2
        pscmLogNotice = 3
        Info = 3
        log_info = 3
        DebugInfo = 3
        PSCMSysInfo = 3
        ComponentInfoDebug = 4
        ComponentStatusDebug = 4
        DebugDetail = 4
        PSCMDetail = 4
        PSCMDebug = 4
        log_detailed = 4
        LT_DEVELOPER1 = 4
        ComponentInfoTrace = 5
        DebugFine = 5
        Trace = 5
        Verbose = 5
        log_comdata = 5
        LT_DEVELOPER3 = 5
    End Enum

    Public Enum PSCMReturnCodes
        PSCM_OK = 0
        PSCM_FAIL = -1
    End Enum

    Public Enum PSCMPropertyTypes
        PSCMPropertyString = 0
    End Enum

    Public Enum PSCMConfigProperties
        PSCMConfigLoglevel = 1
        PSCMConfigDefaultDomain = 2
        PSCMConfigDateFormat = 3
    End Enum

    Public Enum PSCMClientApplications
        PSCMWebApp = 1
    End Enum

    Public Enum PSCMResultType
        ST_PRESENCE = 1
    End Enum

    Public Class PSCMClientClass

        Private Class Contact
            Public Ref, Extension, FirstName, LastName, Login, StatusRef, Notes, AlternateNo As String
            Public StatusTime, Expiry As Date
        End Class

        Private Class StatusReason
            Public Ref, Name As String
            Public Seq, Priority As Integer
            ' DND, free-form text, expiry date, expiry time, alternate number; Nothing when the
            ' data holds no attributes for the reason.
            Public Flags As Byte()
        End Class

        Private Shared ReadOnly Lock As New Object
        Private Shared Folder As String
        Private Shared Config As Dictionary(Of String, String)
        Private Shared Contacts As List(Of Contact)
        Private Shared Reasons As List(Of StatusReason)

        Public Sub New()
            SyncLock Lock
                If Contacts Is Nothing OrElse Folder <> Environment.GetEnvironmentVariable("PRESENCEWEB_STUBS") Then Load()
            End SyncLock
        End Sub

        Private Shared Sub Load()
            Dim dataFolder As String = Environment.GetEnvironmentVariable("PRESENCEWEB_STUBS")
            If String.IsNullOrEmpty(dataFolder) Then Throw New InvalidOperationException("PRESENCEWEB_STUBS is not set")
            Dim doc As New XmlDocument
            doc.Load(Path.Combine(dataFolder, "presence.xml"))

            Config = New Dictionary(Of String, String)
            For Each attr As XmlAttribute In doc.SelectSingleNode("/presence/config").Attributes
                Config(attr.Name) = attr.Value
            Next
            Reasons = New List(Of StatusReason)
            For Each node As XmlElement In doc.SelectNodes("/presence/status")
                Dim reason As New StatusReason With {.Ref = node.GetAttribute("ref"), .Name = node.GetAttribute("name"),
                    .Seq = CInt(node.GetAttribute("seq")), .Priority = CInt(node.GetAttribute("priority"))}
                If node.HasAttribute("flags") Then reason.Flags = Text.Encoding.ASCII.GetBytes(node.GetAttribute("flags"))
                Reasons.Add(reason)
            Next
            Reasons.Sort(Function(a, b) a.Seq.CompareTo(b.Seq))
            Contacts = New List(Of Contact)
            For Each node As XmlElement In doc.SelectNodes("/presence/contact")
                Contacts.Add(New Contact With {.Ref = node.GetAttribute("ref"), .Extension = node.GetAttribute("extension"),
                    .FirstName = node.GetAttribute("first"), .LastName = node.GetAttribute("last"),
                    .Login = node.GetAttribute("login"), .StatusRef = node.GetAttribute("status"),
                    .Notes = node.GetAttribute("notes"), .AlternateNo = node.GetAttribute("alternate"),
                    .StatusTime = ReadDate(node.GetAttribute("statusTime")), .Expiry = ReadDate(node.GetAttribute("expiry"))})
            Next
            Folder = dataFolder
        End Sub

        ' An absent time is the OLE Automation zero date, 30 Dec 1899.
        Private Shared Function ReadDate(ByVal text As String) As Date
            If text = "" Then Return Date.FromOADate(0)
            Return Date.ParseExact(text, "yyyy-MM-dd'T'HH:mm", CultureInfo.InvariantCulture)
        End Function

        ' A date crosses OLE Automation as a double, so 1 Jan 0001 comes back as 30 Dec 1899.
        Private Shared Function ThroughOle(ByVal value As Date) As Date
            Return Date.FromOADate(value.ToOADate())
        End Function

        Private Shared Function FindContact(ByVal contactRef As String) As Contact
            Return Contacts.Find(Function(c) c.Ref = contactRef)
        End Function

        Private Shared Function FindReason(ByVal statusRef As String) As StatusReason
            Return Reasons.Find(Function(r) r.Ref = statusRef)
        End Function

        Private Shared Function ReasonName(ByVal c As Contact) As String
            Dim reason As StatusReason = FindReason(c.StatusRef)
            If reason Is Nothing Then Return ""
            Return reason.Name
        End Function

        Private Shared Function StartsWith(ByVal value As String, ByVal start As String) As Boolean
            Return value.StartsWith(If(start, ""), StringComparison.OrdinalIgnoreCase)
        End Function

        ' The index-th contact (from 0) that the test accepts, or Nothing past the last one.
        Private Shared Function Match(ByVal index As Integer, ByVal test As Predicate(Of Contact)) As Contact
            SyncLock Lock
                Dim found As List(Of Contact) = Contacts.FindAll(test)
                If index < 0 OrElse index >= found.Count Then Return Nothing
                Return found(index)
            End SyncLock
        End Function

        Public Function GetConfigurationProperty(ByVal configProperty As PSCMConfigProperties, ByRef value As String) As Integer
            Dim name As String = Nothing
            Select Case configProperty
                Case PSCMConfigProperties.PSCMConfigLoglevel : name = "logLevel"
                Case PSCMConfigProperties.PSCMConfigDefaultDomain : name = "defaultDomain"
                Case PSCMConfigProperties.PSCMConfigDateFormat : name = "dateFormat"
            End Select
            If name Is Nothing OrElse Not Config.ContainsKey(name) Then Return PSCMReturnCodes.PSCM_FAIL
            value = Config(name)
            Return PSCMReturnCodes.PSCM_OK
        End Function

        Public Function GetClientAppLogControl(ByVal application As PSCMClientApplications, ByRef logControl As Integer) As Integer
            logControl = CInt(Config("logControl"))
            Return PSCMReturnCodes.PSCM_OK
        End Function

        Public Function LookupContactStatus(ByVal contactRef As String, ByRef extension As String, ByRef firstName As String,
                ByRef lastName As String, ByRef statusTime As Date, ByRef statusName As String, ByRef notes As String,
                ByRef dnd As String, ByRef expiry As Date, ByRef alternateNo As String) As Integer
            SyncLock Lock
                Dim c As Contact = FindContact(contactRef)
                If c Is Nothing Then Return PSCMReturnCodes.PSCM_FAIL
                Dim reason As StatusReason = FindReason(c.StatusRef)
                extension = c.Extension
                firstName = c.FirstName
                lastName = c.LastName
                statusTime = c.StatusTime
                statusName = ReasonName(c)
                notes = c.Notes
                dnd = If(reason Is Nothing OrElse reason.Flags Is Nothing, "", CStr(reason.Flags(0)))
                expiry = c.Expiry
                alternateNo = c.AlternateNo
                Return PSCMReturnCodes.PSCM_OK
            End SyncLock
        End Function

        Public Function GetNextStatusReason(ByVal index As Integer, ByRef statusRef As String, ByRef displaySeq As Integer,
                ByRef priority As Integer, ByRef displayName As String) As Integer
            If index < 0 OrElse index >= Reasons.Count Then Return PSCMReturnCodes.PSCM_FAIL
            Dim reason As StatusReason = Reasons(index)
            statusRef = reason.Ref
            displaySeq = reason.Seq
            priority = reason.Priority
            displayName = reason.Name
            Return PSCMReturnCodes.PSCM_OK
        End Function

        Public Function GetStatusAttributes(ByVal statusRef As String, ByRef bDND As Byte, ByRef bAllowFFT As Byte,
                ByRef bExpiryDate As Byte, ByRef bExpiryTime As Byte, ByRef bDefaultContactNo As Byte) As Integer
            Dim reason As StatusReason = FindReason(statusRef)
            If reason Is Nothing OrElse reason.Flags Is Nothing Then Return PSCMReturnCodes.PSCM_FAIL
            bDND = reason.Flags(0)
            bAllowFFT = reason.Flags(1)
            bExpiryDate = reason.Flags(2)
            bExpiryTime = reason.Flags(3)
            bDefaultContactNo = reason.Flags(4)
            Return PSCMReturnCodes.PSCM_OK
        End Function

        Public Function SetContactStatus(ByVal contactRef As String, ByVal eventTime As Date, ByVal statusRef As String,
                ByVal notes As String, ByVal expiry As Date, ByVal alternateNo As String) As Integer
            SyncLock Lock
                Dim c As Contact = FindContact(contactRef)
                If c Is Nothing OrElse FindReason(statusRef) Is Nothing Then Return PSCMReturnCodes.PSCM_FAIL
                c.StatusRef = statusRef
                c.StatusTime = ThroughOle(eventTime)
                c.Notes = notes
                c.Expiry = ThroughOle(expiry)
                c.AlternateNo = alternateNo
                Return PSCMReturnCodes.PSCM_OK
            End SyncLock
        End Function

        ' Writes the contact's values into the caller's fields, the searched one included.
        Private Shared Function Fill(ByVal c As Contact, ByRef contactRef As String, ByRef extension As String, ByRef login As String,
                ByRef firstName As String, ByRef lastName As String, ByRef statusName As String) As Integer
            contactRef = c.Ref
            extension = c.Extension
            login = c.Login
            firstName = c.FirstName
            lastName = c.LastName
            statusName = ReasonName(c)
            Return PSCMReturnCodes.PSCM_OK
        End Function

        ' The index-th contact whose Windows login equals login, ignoring case.
        Public Function GetNextUserContact(ByVal index As Integer, ByVal login As String, ByVal callerRef As String,
                ByRef contactRef As String, ByRef extension As String, ByRef firstName As String,
                ByRef lastName As String, ByRef statusName As String) As Integer
            Dim c As Contact = Match(index, Function(x) String.Equals(x.Login, login, StringComparison.OrdinalIgnoreCase))
            If c Is Nothing Then Return PSCMReturnCodes.PSCM_FAIL
            Return Fill(c, contactRef, extension, login, firstName, lastName, statusName)
        End Function

        ' The *Start searches count their matches in the innermost index; past the last match
        ' every index is set to -1, which ends the callers' nested loops.
        Public Function GetNextUserStartContact(ByRef i As Integer, ByRef j As Integer, ByRef login As String,
                ByVal callerRef As String, ByRef contactRef As String, ByRef extension As String,
                ByRef firstName As String, ByRef lastName As String, ByRef statusName As String) As Integer
            Dim start As String = login
            Dim c As Contact = Match(j, Function(x) StartsWith(x.Login, start))
            If c Is Nothing Then
                i = -1 : j = -1
                Return PSCMReturnCodes.PSCM_FAIL
            End If
            Return Fill(c, contactRef, extension, login, firstName, lastName, statusName)
        End Function

        Public Function GetNextDNStartContact(ByRef i As Integer, ByRef j As Integer, ByRef extension As String,
                ByVal callerRef As String, ByRef contactRef As String, ByRef login As String,
                ByRef firstName As String, ByRef lastName As String, ByRef statusName As String) As Integer
            Dim start As String = extension
            Dim c As Contact = Match(j, Function(x) StartsWith(x.Extension, start))
            If c Is Nothing Then
                i = -1 : j = -1
                Return PSCMReturnCodes.PSCM_FAIL
            End If
            Return Fill(c, contactRef, extension, login, firstName, lastName, statusName)
        End Function

        Public Function GetNextStatusStartContact(ByRef i As Integer, ByRef j As Integer, ByRef statusName As String,
                ByVal callerRef As String, ByRef contactRef As String, ByRef extension As String, ByRef login As String,
                ByRef firstName As String, ByRef lastName As String) As Integer
            Dim start As String = statusName
            Dim c As Contact = Match(j, Function(x) StartsWith(ReasonName(x), start))
            If c Is Nothing Then
                i = -1 : j = -1
                Return PSCMReturnCodes.PSCM_FAIL
            End If
            Return Fill(c, contactRef, extension, login, firstName, lastName, statusName)
        End Function

        Public Function GetNextNameStartContact(ByRef i As Integer, ByRef j As Integer, ByRef k As Integer,
                ByRef firstName As String, ByRef lastName As String, ByVal callerRef As String, ByRef contactRef As String,
                ByRef extension As String, ByRef login As String, ByRef statusName As String) As Integer
            Dim firstStart As String = firstName
            Dim lastStart As String = lastName
            Dim c As Contact = Match(k, Function(x) StartsWith(x.FirstName, firstStart) AndAlso StartsWith(x.LastName, lastStart))
            If c Is Nothing Then
                i = -1 : j = -1 : k = -1
                Return PSCMReturnCodes.PSCM_FAIL
            End If
            Return Fill(c, contactRef, extension, login, firstName, lastName, statusName)
        End Function

        Public Function LogEvent(ByVal level As PSCMLogLevels, ByVal debugCode As Integer, ByVal application As PSCMClientApplications,
                ByVal moduleId As Integer, ByVal text As String) As Integer
            SyncLock Lock
                File.AppendAllText(Path.Combine(Folder, "presence.log"), String.Join(vbTab, Now.ToString("yyyy-MM-dd HH:mm:ss"),
                    CInt(level).ToString, application.ToString, ChrW(moduleId), debugCode.ToString, text) & Environment.NewLine)
            End SyncLock
            Return PSCMReturnCodes.PSCM_OK
        End Function

    End Class

End Namespace
