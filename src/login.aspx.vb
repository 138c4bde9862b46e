Imports System.Security.Principal
Imports System.Web
Imports System.Web.Security
Imports System.Runtime.InteropServices

''' <summary>
''' Login page for Forms mode. It checks a domain user through LDAP_AUTH and issues the forms ticket
''' cookie.
''' </summary>
Public Class login
    Inherits System.Web.UI.Page

    Dim MyPSCMObj As PSCMWebClientClass

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents tbUserID As System.Web.UI.WebControls.TextBox
    Protected WithEvents tbPassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSubmit As System.Web.UI.WebControls.Button
    Protected WithEvents lbIvalid As System.Web.UI.WebControls.Label
    Protected WithEvents UserValidator As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents tbDomainName As System.Web.UI.WebControls.TextBox
    Protected WithEvents domainValidator As System.Web.UI.HtmlControls.HtmlInputText

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Filled from the LoginInfo cookie on each request. A missing key leaves an empty string.
    ''' </summary>
    Private cookieServerDomain As String = ""
    Private cookieUserDomain As String = ""
    Private cookieUserName As String = ""

    ''' <summary>
    ''' Public domain choices rebuilt on every request, since each request gets a new page instance.
    ''' DomainStr2 stays empty when there is only one distinct domain.
    ''' </summary>
    Public DomainStr1 As String = ""
    Public DomainStr2 As String = ""


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The shared PSCM object comes from application state. Later steps and the Catch
            ' logging rely on it.
            If MyPSCMObj Is Nothing Then MyPSCMObj = Application.Item("PSCMobj")
            lbIvalid.Visible = False
            If Not IsPostBack Then
                ' Shows the form only when AuthMode is Forms, compared ignoring case. Any other
                ' mode is passed to default.aspx.
                If Not Application.Item("AuthMode") Is Nothing And _
                  String.Compare(Application.Item("AuthMode"), "Forms", True) = 0 Then
                    btnSubmit.Text = StringConst.LOGIN
                    SetDomainValue()
                Else
                    Server.Transfer("default.aspx")
                End If
            Else
                ' A postback keeps the text boxes in view state, so only the domain strings need
                ' rebuilding.
                SetDomainStrs()
            End If

        Catch ex As Exception
            MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.pscmLogLowLevelError, [Global].DebugCode, StringConst.MID_LOGIN, ex.Message)
        End Try
    End Sub
    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        Dim IsLogin As Boolean = False
        Try
            ' NULL is the value GetDomainCtrl gives when no domain controller was found.
            If (Not (Application.Item("DomainCtrl") = "NULL")) Then
                Dim myldapAuth As New PresenceWeb.FORMAuthentication.LDAP_AUTH
                Dim domainName As String
                Dim userName As String
                ' Splits on either slash, so CORP\jsmith gives domain CORP and user jsmith. In
                ' a/b/c only a and b are used.
                Dim UsernameSTR() As String = tbUserID.Text.Split("\/".ToCharArray)
                If UsernameSTR.Length > 1 Then
                    domainName = UsernameSTR(0).ToString
                    userName = UsernameSTR(1).ToString
                Else
                    userName = tbUserID.Text
                End If
                ' A typed domain overrides one taken from the user ID. If neither is given, the
                ' user is refused.
                If tbDomainName.Text.Length > 0 Then domainName = tbDomainName.Text
                If domainName Is Nothing Then
                    lbIvalid.Text = StringConst.INVALID_CREDENTIALS ' Unknown User Name and Password or insufficient privilege
                    lbIvalid.Visible = True
                    Exit Sub
                End If
                ' DebugCode marks how far the login got, and each LogWrite call reports it: 1200
                ' before the check, 1201 on failure, 1202 after.
                [Global].DebugCode = 1200
                If myldapAuth.IsAuthenticated(StringConst.LDAP + MyPSCMObj.GetDefaultDomain, domainName, userName, tbPassword.Text) Then
                    Dim myTicket As System.Web.Security.FormsAuthenticationTicket
                    Dim strEncrypt As String = ""
                    Dim myCookie As HttpCookie
                    ' The ticket is version 1 and not persistent, and it expires after
                    ' Session.Timeout minutes. strEncrypt is still empty here, so the user data is
                    ' empty.
                    myTicket = New System.Web.Security.FormsAuthenticationTicket(1, userName, System.DateTime.Now, System.DateTime.Now.AddMinutes(Session.Timeout), False, strEncrypt)
                    strEncrypt = FormsAuthentication.Encrypt(myTicket)
                    myCookie = New HttpCookie(System.Web.Security.FormsAuthentication.FormsCookieName, strEncrypt)
                    Response.Cookies.Add(myCookie)
                    IsLogin = True
                    ' Remembers the typed ID and domain, plus the server's default domain, for a
                    ' year so that SetDomainValue can prefill the next visit.
                    Dim mycookie2 As HttpCookie = New HttpCookie("LoginInfo")
                    mycookie2.Expires = Now.AddYears(1)
                    mycookie2.Values.Item("uName") = tbUserID.Text
                    mycookie2.Values.Item("uDomain") = tbDomainName.Text
                    mycookie2.Values.Item("sDomain") = MyPSCMObj.GetDefaultDomain
                    Response.Cookies.Add(mycookie2)
                    MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.pscmLogNotice, [Global].DebugCode, StringConst.MID_LOGIN, userName & "- Login successfully")
                Else
                    [Global].DebugCode = 1201
                    lbIvalid.Visible = True
                    lbIvalid.Text = StringConst.INVALID_CREDENTIALS ' Unknown User Name and Password or insufficient privilege
                    MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.pscmLogNotice, [Global].DebugCode, StringConst.MID_LOGIN, userName & "- Login Failed")
                End If
            Else
                lbIvalid.Text = StringConst.DOMAIN_CTRL_PROBLEM ' Problem connecting to Domain Controller
                lbIvalid.Visible = True
            End If
            [Global].DebugCode = 1202
        Catch ex As Exception
            MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.pscmLogLowLevelError, [Global].DebugCode, StringConst.MID_LOGIN, ex.Message)
        Finally
            ' The redirect sits in Finally so it runs after logging, and only when a ticket cookie
            ' was added.
            If IsLogin = True Then
                Response.Redirect("default.aspx")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Fills the ID box from the cookie and picks the domain choices. For example, with default
    ''' CORP and cookie domain SALES, a matching sDomain gives DomainStr1 SALES, DomainStr2 CORP and
    ''' box SALES. A differing sDomain gives DomainStr1 CORP, DomainStr2 SALES and box CORP.
    ''' </summary>
    Private Sub SetDomainValue()
        Dim DefaultDomain As String
        Dim cookie As HttpCookie = New HttpCookie("LoginInfo")

        If Not Request.Cookies.Get("LoginInfo") Is Nothing Then
            cookie = Request.Cookies.Get("LoginInfo")
            If cookie.HasKeys Then
                cookieUserName = cookie.Values.Item("uName")
                cookieUserDomain = cookie.Values.Item("uDomain")
                cookieServerDomain = cookie.Values.Item("sDomain")
            End If

        End If
        DefaultDomain = MyPSCMObj.GetDefaultDomain
        If cookieUserName <> "" Then
            tbUserID.Text = cookieUserName
        End If
        If cookieUserDomain = "" Then
            DomainStr1 = DefaultDomain
            tbDomainName.Text = DefaultDomain
        Else
            ' When the cookie was written under the current default domain, the user's own domain
            ' is offered first. Otherwise the default comes first.
            If cookieServerDomain = DefaultDomain Then
                If DefaultDomain = cookieUserDomain Then
                    DomainStr1 = cookieUserDomain
                    tbDomainName.Text = cookieUserDomain
                Else
                    DomainStr1 = cookieUserDomain
                    DomainStr2 = DefaultDomain
                    tbDomainName.Text = cookieUserDomain
                End If
            Else
                If DefaultDomain = cookieUserDomain Then
                    DomainStr1 = cookieUserDomain
                    tbDomainName.Text = cookieUserDomain
                Else
                    DomainStr1 = DefaultDomain
                    DomainStr2 = cookieUserDomain
                    tbDomainName.Text = DefaultDomain
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the same decision as SetDomainValue but leaves the text boxes as the postback set
    ''' them.
    ''' </summary>
    Private Sub SetDomainStrs()
        Dim DefaultDomain As String
        Dim cookie As HttpCookie = New HttpCookie("LoginInfo")
        If Not Request.Cookies.Get("LoginInfo") Is Nothing Then
            cookie = Request.Cookies.Get("LoginInfo")
            If cookie.HasKeys Then
                cookieUserName = cookie.Values.Item("uName")
                cookieUserDomain = cookie.Values.Item("uDomain")
                cookieServerDomain = cookie.Values.Item("sDomain")
            End If

        End If
        DefaultDomain = MyPSCMObj.GetDefaultDomain
        If cookieUserDomain = "" Then
            DomainStr1 = DefaultDomain
        Else
            If cookieServerDomain = DefaultDomain Then
                If DefaultDomain = cookieUserDomain Then
                    DomainStr1 = cookieUserDomain
                Else
                    DomainStr1 = cookieUserDomain
                    DomainStr2 = DefaultDomain
                End If
            Else
                If DefaultDomain = cookieUserDomain Then
                    DomainStr1 = cookieUserDomain
                Else
                    DomainStr1 = DefaultDomain
                    DomainStr2 = cookieUserDomain
                End If
            End If
        End If
    End Sub

End Class
