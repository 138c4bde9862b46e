Imports System.Runtime.InteropServices

Namespace FORMAuthentication

''' <summary>
''' Checks a user's domain credentials against a directory and lists domain controllers through the
''' Windows network API. A successful check stores the user's directory path and cn in the fields
''' below.
''' </summary>
Public Class LDAP_AUTH

    ''' <summary>
    ''' IsAuthenticated fills this field and _Filterattr from its search result.
    ''' </summary>
    Private _Path As String
    Private _Filterattr As String
    ''' <summary>
    ''' Flag passed to NetServerEnum as ServerType so that only domain controllers are listed.
    ''' </summary>
    Private Const SV_TYPE_DOMAIN_CTRL As Integer = &H8
    Declare Unicode Function NetServerEnum Lib "Netapi32.dll" (ByVal Servername As Integer, ByVal level As Integer, ByRef buffer As Integer, ByVal PrefMaxLen As Integer, ByRef EntriesRead As Integer, ByRef TotalEntries As Integer, ByVal ServerType As Integer, ByVal DomainName As String, ByRef ResumeHandle As Integer) As Integer
    Declare Function NetApiBufferFree Lib "Netapi32.dll" (ByVal lpBuffer As Integer) As Integer


    ''' <summary>
    ''' Returns True only when binding with these credentials and finding the account by
    ''' SAMAccountName both succeed. Any exception, including a rejected password, is caught and
    ''' gives False. DomainCtrl is the directory path to bind to.
    ''' </summary>
    Public Function IsAuthenticated(ByVal DomainCtrl As String, ByVal domain As String, ByVal username As String, ByVal pass As String) As Boolean

        Dim domainAndUsername As String
        Dim entry As System.DirectoryServices.DirectoryEntry

        domainAndUsername = domain & "\" & username
        entry = New System.DirectoryServices.DirectoryEntry(DomainCtrl, domainAndUsername, pass)

        Try
            'Bind to the native AdsObject to force authentication.
            Dim obj As Object = entry.NativeObject
            Dim search As System.DirectoryServices.DirectorySearcher = New System.DirectoryServices.DirectorySearcher(entry)

            ' The name is escaped so characters such as * or ( cannot change the filter. For
            ' example, a*b becomes a\2ab.
            search.Filter = ("(SAMAccountName=" + (EscapeLdapFilter(username) + ")"))
            search.PropertiesToLoad.Add("cn")
            Dim result As System.DirectoryServices.SearchResult = search.FindOne

            If (result Is Nothing) Then
                IsAuthenticated = False
                Return IsAuthenticated
            End If

            'Update the new path to the user in the directory
            _Path = result.Path
            ' An entry with no cn value makes this index throw, and the Catch turns that into
            ' False.
            _Filterattr = CType(result.Properties("cn")(0), String)
        Catch
            IsAuthenticated = False
            Return IsAuthenticated
        End Try

        IsAuthenticated = True
    End Function

    Private Shared Function EscapeLdapFilter(ByVal value As String) As String
        If value Is Nothing Then Return Nothing
        ' Backslash is replaced first, because replacing it later would double the backslashes
        ' that the other escapes add.
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(Chr(0), "\00")
    End Function

    ''' <summary>
    ''' Returns the name of the last server NetServerEnum lists. It returns the string NULL when the
    ''' call fails, lists nothing or throws, and login tests for that string.
    ''' </summary>
    Public Function GetDomainCtrl() As String
        Dim bufptr As Integer
        Dim entriesread, totalentries As Integer
        Dim ptr As IntPtr
        Dim buf As SERVER_INFO_101
        Dim i As Integer
        Dim status As Integer
        Dim prefmaxlen, level As Integer
        Dim domainctrl As String

        Try
            domainctrl = "NULL"
            ' A length of -1 lets NetServerEnum allocate as much buffer as it needs. Level 101
            ' makes it fill SERVER_INFO_101 records.
            prefmaxlen = -1
            level = 101
            status = NetServerEnum(0, level, bufptr, prefmaxlen, entriesread, totalentries, SV_TYPE_DOMAIN_CTRL, Nothing, 0)
            If (status = 0) Then
                ' The start address is kept because bufptr moves through the records, and the
                ' buffer must be freed from its start.
                Dim bufstart As Integer = bufptr
                For i = 0 To entriesread - 1
                    ptr = New IntPtr(bufptr)
                    buf = CType(Marshal.PtrToStructure(ptr, GetType(SERVER_INFO_101)), SERVER_INFO_101)
                    bufptr = bufptr + Len(buf)
                    domainctrl = (buf.Name)
                Next
                NetApiBufferFree(bufstart)
                Return domainctrl
            Else
                GetDomainCtrl = "NULL"
            End If

        Catch ex As Exception
            GetDomainCtrl = "NULL"
        End Try
    End Function

End Class
End Namespace
