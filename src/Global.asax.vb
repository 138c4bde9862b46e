Imports System
Imports System.ComponentModel
Imports System.EventArgs
Imports System.Web
Imports System.Web.Security
Imports System.Web.SessionState

Public Class [Global]
    Inherits System.Web.HttpApplication

    Public Shared DebugCode As Integer
    Public Shared HelpPage As String
    Dim MyPSCMObj As PSCMWebClientClass
    Shared objLogLevel As LogLevelThread

#Region " Component Designer Generated Code "

    'Required by the Component Designer.
    Private components As System.ComponentModel.IContainer

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'NOTE: The following procedure is required by the Component Designer.
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

#End Region

    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim authMode As String
            Dim strConfigFilePath As String

            strConfigFilePath = Context.Request.MapPath("Web.config")
            authMode = CommonDefs.GetConfigurationSectionAttribute("authentication", "mode", strConfigFilePath)
            Application.Add("AuthMode", authMode)

            HelpPage = ""
            DebugCode = 1

            MyPSCMObj = New PSCMWebClientClass()
            objLogLevel = New LogLevelThread(MyPSCMObj)
            Application.Add("PSCMobj", MyPSCMObj)

            objLogLevel.StartThread()

            Try
                StringConst.Translate()
            Catch myEx As Exception
                MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.pscmLogLowLevelError, DebugCode, StringConst.MID_GLOBAL_FILE, myEx.ToString)
            End Try

            StringConst.CheckStringLengths()

            DebugCode = 2
            MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.pscmLogNotice, DebugCode, StringConst.MID_GLOBAL_FILE, "Application Start: Successfully create PSCM Cleint")
        Catch ex As Exception
            If Not MyPSCMObj Is Nothing Then MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.Exception, DebugCode, StringConst.MID_GLOBAL_FILE, ex.ToString)
            Throw
        End Try

    End Sub

    Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)

        ' Fires when the session is started

    End Sub

    Sub Application_BeginRequest(ByVal sender As Object, ByVal e As EventArgs)

        ' Fires at the beginning of each request

    End Sub

    Sub Application_AuthenticateRequest(ByVal sender As Object, ByVal e As EventArgs)
        If Not Application.Item("AuthMode") Is Nothing And _
           String.Compare(Application.Item("AuthMode"), "Forms", True) = 0 Then
            'get the forms authentication cookie from the cookies collection
            Dim strCookieName As String = FormsAuthentication.FormsCookieName
            Dim AuthenticationCookie As System.Web.HttpCookie = Context.Request.Cookies(strCookieName)

            'if there is no forms authentication cookie, then abort the program
            'the forms authentication module will redirect to the login page
            If AuthenticationCookie Is Nothing Then
                Exit Sub
            End If

            'Extract forms authentication information from the cookie
            'cookie value is stored securely, properties are inaccessible
            Dim AuthenticationTicket As FormsAuthenticationTicket = Nothing
            Try
                'decrypt and retrieve the forms authentication ticket from the cookie
                AuthenticationTicket = FormsAuthentication.Decrypt(AuthenticationCookie.Value)
            Catch
                Exit Sub
            End Try

            'make sure a valid forms authentication ticket was retrieved before proceeding
            If AuthenticationTicket Is Nothing Then Exit Sub

            'construct a custom identity object using the data in the authentication ticket
            Dim arrRoles() As String = AuthenticationTicket.UserData.Split(New Char() {"|"c})

            Dim Identity As New System.Security.Principal.GenericIdentity(AuthenticationTicket.Name, "LDAP_AUTH")
            Dim principal As New System.Security.Principal.GenericPrincipal(Identity, arrRoles)
            'assigning the custom principal (identity and its data) to the context 
            Context.User = principal
        End If
    End Sub

    Sub Application_Error(ByVal sender As Object, _
       ByVal e As EventArgs)

        Dim ex As Exception = Server.GetLastError

        If ex.GetType Is GetType(System.Web.HttpUnhandledException) Then

            Server.Transfer("EMessage.aspx")

        End If
    End Sub

    Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)
        Dim PSCMobject As PSCMWebClientClass = Application.Item("PSCMobj")
        If (Not (PSCMobject Is Nothing)) Then PSCMobject.LogWrite(PSCM.PSCMLogLevels.pscmLogNotice, [Global].DebugCode, StringConst.MID_GLOBAL_FILE, "Session_End: UserName=" & CType(Session.Item("userName"), String))
        ' Fires when the session ends

    End Sub

    Sub Application_End(ByVal sender As Object, ByVal e As EventArgs)

        objLogLevel.StopThread()
        MyPSCMObj = Nothing
        ' Fires when the application ends

    End Sub

End Class
