Imports PSCM

''' <summary>
''' Sets up the status search page on first load only and sends the visitor to login or logout when
''' the console session is missing. Postbacks skip every check.
''' </summary>
Public Class FindPage
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents btnUser As System.Web.UI.WebControls.Button
    Protected WithEvents tbContactName As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnContactName As System.Web.UI.WebControls.Button
    Protected WithEvents tbStatus As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnStatus As System.Web.UI.WebControls.Button
    Protected WithEvents tbDirectoryNo As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnDirectoryNo As System.Web.UI.WebControls.Button

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object
    Private PSCMobj As PSCMWebClientClass
    Private statuslist As PSCMStatusAttributeList
    Protected WithEvents tbUser As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlStatus As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents ddlMaxRecords As System.Web.UI.HtmlControls.HtmlSelect

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Redirect to logout/login if not authenticated/logged in

        If Not IsPostBack Then
            ' Flags for use in Finally block
            ' IsLogin  - False forwards to the login page
            ' DoLogout - True forwards to the logout page
            Dim DoLogout As Boolean
            ' IsLogin stays True on every path that finds the user logged in. Only a missing
            ' session name clears it.
            Dim IsLogin As Boolean = True
            DoLogout = False

            ' The Finally block runs even when an exception is being rethrown, so a redirect
            ' decided before the failure still happens.
            Try

                ' Set the Help page in Global
                [Global].HelpPage = StringConst.HELP_FIND_STATUS

                ' Get an instance of PSCMWebClient object from Application state
                PSCMobj = CType(Application("PSCMobj"), PSCMWebClientClass)
                PSCMobj.LogWrite(PSCMLogLevels.LT_DEVELOPER1, [Global].DebugCode, StringConst.MID_FINDPAGE, "FindPage.Page_Load Start")

                ' Check the authentication mode
                If Not Application("AuthMode") Is Nothing And String.Compare(CStr(Application("AuthMode")), "Forms", True) = 0 Then

                    ' Forms Authentication - not authenticated and OpsConsole not logged in
                    If Session("userName") = "" And Not User.Identity.IsAuthenticated Then

                        ' In VB a missing session key compares equal to "", so an absent or empty
                        ' userName counts as not logged in. Having neither a session name nor a
                        ' forms ticket goes to login.
                        IsLogin = False ' Will forward to login page
                        DoLogout = False
                        PSCMobj.LogWrite(PSCMLogLevels.LT_DEVELOPER3, [Global].DebugCode, StringConst.MID_FINDPAGE, "FindPage.Page_Load: Session.Item(userName)=Nothing, " & _
                        "IsAuthenticated=False, IsLogin=False, AuthMode=" & CStr(Application("AuthMode")))

                        ' Authenticated, but OpsConsole not logged in
                    ElseIf Session("userName") = "" And User.Identity.IsAuthenticated Then

                        ' A valid forms ticket without a session name goes to logout, not login.
                        IsLogin = False
                        DoLogout = True ' Will forward to logout page
                        PSCMobj.LogWrite(PSCMLogLevels.LT_DEVELOPER3, [Global].DebugCode, StringConst.MID_FINDPAGE, "FindPage.Page_Load: Session.Item(userName)=Nothing, " & _
                              "IsAuthenticated=True, AuthUser=" & User.Identity.Name & ", DoLogout=True, AuthMode=" & CStr(Application("AuthMode")))
                    End If

                    ' Windows Authentication - OpsConsole not logged in
                ElseIf Session("userName") = "" Then

                    ' Any AuthMode other than "Forms" (compared ignoring case), including none at
                    ' all, is handled here. The server is relied on to have authenticated the
                    ' user, so only logout is offered.
                    IsLogin = False
                    DoLogout = True ' Will forward to logout page
                    PSCMobj.LogWrite(PSCMLogLevels.LT_DEVELOPER3, [Global].DebugCode, StringConst.MID_FINDPAGE, "FindPage.Page_Load: Session.Item(userName)=Nothing, " & _
                      "IsAuthenticated=True, AuthUser=" & User.Identity.Name & ", DoLogout=True, AuthMode=" & CStr(Application("AuthMode")))
                End If

                ' Check if we are logged in with OpsConsole Windows
                If IsLogin Then
                    ' We are loggedin

                    statuslist = PSCMobj.GetStatuses(PSCMResultType.ST_PRESENCE)
                    ' When GetStatuses returns Nothing, the drop-down is left unbound and empty.
                    If Not statuslist Is Nothing Then
                        ' The blank entry is added first so the list starts with no status chosen.
                        ' statuslist itself is not changed.
                        Dim blankstatus As New PSCMStatusAttribute
                        blankstatus.DisplayName = ""
                        Dim statuslist1 As New PSCMStatusAttributeList
                        statuslist1.Add(blankstatus)
                        Dim i As Integer
                        For i = 0 To statuslist.Count - 1
                            statuslist1.Add(statuslist.Item(i))
                        Next
                        ddlStatus.DataSource = statuslist1
                        ' The text and the value are both DisplayName, so the posted value is the
                        ' display name.
                        ddlStatus.DataTextField = "DisplayName"
                        ddlStatus.DataValueField = "DisplayName"
                        ddlStatus.DataBind()
                    End If
                End If

            Catch lexc As Exception
                ' Errors from logging are swallowed so they cannot hide the original exception.
                Try
                    ' Exception_Msg lives on the shared application object. EMessage reads it to
                    ' name the failing page.
                    If Not PSCMobj Is Nothing Then
                        ' Set entry point
                        PSCMobj.Exception_Msg = "FindPage"
                        PSCMobj.LogWrite(PSCMLogLevels.LT_ERROR, [Global].DebugCode, StringConst.MID_FINDPAGE, _
                          "FindPage.Page_Load Exception " + lexc.Message)
                    End If
                Catch oexc As Exception
                End Try
                ' Rethrowing keeps the original stack trace.
                Throw
            Finally
                ' DoLogout is checked first because both logout cases also clear IsLogin.
                If DoLogout Then
                    ' Forward to logout page
                    Server.Transfer("logout.aspx")
                ElseIf Not IsLogin Then
                    ' User is not logged in
                    ' We need to forward to login page
                    Server.Transfer("login.aspx")
                End If
            End Try
        End If ' IsPostBack

    End Sub

    Private Sub btnDirectoryNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDirectoryNo.Click

    End Sub

    Private Sub btnContactName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContactName.Click

    End Sub

    Private Sub btnStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStatus.Click

    End Sub

    Private Sub btnUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUser.Click

    End Sub
End Class
