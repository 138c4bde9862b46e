' Stand-in for the directory sign-in (System.DirectoryServices), written for this project because
' Mono's own DirectoryEntry.NativeObject is not implemented. It checks credentials against the
' user list directory.xml (domain, login, password, cn) in the folder that the PRESENCEWEB_STUBS
' environment variable names.
Imports System.Collections.Specialized
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml

Namespace System.DirectoryServices

    Public Class DirectoryEntry
        Private ReadOnly entryPath, userName, userPassword As String

        Public Sub New(ByVal path As String, ByVal username As String, ByVal password As String)
            entryPath = path
            Me.userName = username
            userPassword = password
        End Sub

        ' The domain of an "LDAP://domain" path.
        Friend ReadOnly Property Domain As String
            Get
                Return entryPath.Substring(entryPath.IndexOf("//") + 2)
            End Get
        End Property

        ' The directory user of that domain whose login equals login, ignoring case, or Nothing.
        Friend Function FindUser(ByVal login As String) As XmlElement
            Dim doc As New XmlDocument
            doc.Load(Path.Combine(Environment.GetEnvironmentVariable("PRESENCEWEB_STUBS"), "directory.xml"))
            For Each user As XmlElement In doc.SelectNodes("/directory/user")
                If String.Equals(user.GetAttribute("domain"), Domain, StringComparison.OrdinalIgnoreCase) AndAlso
                   String.Equals(user.GetAttribute("login"), login, StringComparison.OrdinalIgnoreCase) Then Return user
            Next
            Return Nothing
        End Function

        ' Binding checks the credentials and throws, as a failed bind does, where they are refused.
        Public ReadOnly Property NativeObject As Object
            Get
                Dim parts As String() = userName.Split("\"c)
                Dim user As XmlElement = Nothing
                If entryPath.StartsWith("LDAP://", StringComparison.OrdinalIgnoreCase) AndAlso parts.Length = 2 AndAlso
                   String.Equals(parts(0), Domain, StringComparison.OrdinalIgnoreCase) Then user = FindUser(parts(1))
                If user Is Nothing OrElse user.GetAttribute("password") <> userPassword Then
                    Throw New COMException("Logon failure: unknown user name or bad password.", &H8007052E)
                End If
                Return Me
            End Get
        End Property
    End Class

    Public Class DirectorySearcher
        Private ReadOnly searchRoot As DirectoryEntry
        Public Property Filter As String
        Public ReadOnly Property PropertiesToLoad As New StringCollection

        Public Sub New(ByVal entry As DirectoryEntry)
            searchRoot = entry
        End Sub

        ' Reads a (SAMAccountName=value) filter, undoing its escapes; Nothing where no user matches.
        Public Function FindOne() As SearchResult
            Dim value As String = Filter.Substring(Filter.IndexOf("="c) + 1).TrimEnd(")"c)
            value = value.Replace("\28", "(").Replace("\29", ")").Replace("\2a", "*").Replace("\00", Chr(0)).Replace("\5c", "\")
            Dim user As XmlElement = searchRoot.FindUser(value)
            If user Is Nothing Then Return Nothing
            Dim result As New SearchResult
            result.Path = "LDAP://" & searchRoot.Domain & "/CN=" & user.GetAttribute("cn")
            result.Properties("cn") = New Object() {user.GetAttribute("cn")}
            Return result
        End Function
    End Class

    Public Class SearchResult
        Public Property Path As String
        Public ReadOnly Property Properties As New Collections.Generic.Dictionary(Of String, Object())(StringComparer.OrdinalIgnoreCase)
    End Class

End Namespace
