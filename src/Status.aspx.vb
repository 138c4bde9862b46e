Option Explicit On

Imports System.Web.UI.WebControls
Imports System.Drawing

''' <summary>
''' Code-behind for a page that shows the phone presence status of either the signed-in contact or a
''' colleague. On the first request, Page_Load checks the login state and chooses which contact
''' reference to use: one posted from the menu, one from a search-result link, or the one already in
''' session. It then fetches that contact's status through the client object kept in Application
''' state and hands it to SetValues, which fills the labels and shows or hides table rows. A Finally
''' block sends users without a login to login.aspx or logout.aspx. Page_Load stores the colleague's
''' reference as "colleagueRef" in session, and btnRefresh_Click reads it back on postback to
''' refetch and redraw that colleague's status.
''' </summary>
Public Class Status
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Filled per page instance from Application("PSCMobj"). It is only set inside Page_Load's
    ''' non-postback branch, so postback handlers must fetch it again themselves.
    ''' </summary>
    Private PSCMobj As PSCMWebClientClass


#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' All work happens on the first request only; on postback this handler does nothing, and the
    ''' refresh button handles the request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim DoLogout As Boolean
        Dim IsLogin As Boolean = True
        Dim ContAttr As PSCMContactAttribute

        Dim IsMypage As Boolean = True
        If Not Page.IsPostBack Then
            btnRefresh.Text = StringConst.REFRESH
            RowExpired.Visible = False
            DoLogout = False

            Try
                ' The DebugCode values 451 to 454 mark how far loading got, so the error log in
                ' the Catch block reports the last stage reached.
                [Global].DebugCode = 451

                PSCMobj = CType(Application.Item("PSCMobj"), PSCMWebClientClass)
                PSCMobj.LogWrite(PSCM.PSCMLogLevels.Trace, [Global].DebugCode,
                    StringConst.MID_STATUS, "Status.Page_Load Start")
                ' VB's And evaluates both operands. A missing AuthMode becomes Nothing, which
                ' compares unequal to "Forms", so the code falls through to the ElseIf.
                If Not Application.Item("AuthMode") Is Nothing And
                        String.Compare(CType(Application.Item("AuthMode"), String), "Forms", True) = 0 Then
                    ' A missing session value compares equal to "". Under Forms mode, no session
                    ' user and no authenticated identity means going to login. An authenticated
                    ' identity without a session user means logging out. A session user leaves
                    ' IsLogin True.
                    If (Session.Item("userName") = "") And
                            User.Identity.IsAuthenticated = False Then
                        IsLogin = False
                        DoLogout = False
                        PSCMobj.LogWrite(PSCM.PSCMLogLevels.Info, [Global].DebugCode, StringConst.MID_STATUS,
                            "Status.Page_Load: Session.Item(userName)=Nothing, IsAuthenticated=False, " &
                            "IsLogin=False, AuthMode=" & CType(Application.Item("AuthMode"), String))
                    ElseIf (Session.Item("userName") = "") And
                        User.Identity.IsAuthenticated = True Then
                        IsLogin = False
                        DoLogout = True
                        PSCMobj.LogWrite(PSCM.PSCMLogLevels.Info, [Global].DebugCode, StringConst.MID_STATUS,
                            "Status.Page_Load: Session.Item(userName)=Nothing, IsAuthenticated=True, " &
                            "AuthUser=" & User.Identity.Name & ", DoLogout=True, AuthMode=" &
                            CType(Application.Item("AuthMode"), String))
                    End If
                ElseIf Session.Item("userName") = "" Then
                    IsLogin = False
                    DoLogout = True
                    PSCMobj.LogWrite(PSCM.PSCMLogLevels.Info, [Global].DebugCode, StringConst.MID_STATUS,
                        "Status.Page_Load: Session.Item(userName)=Nothing, IsAuthenticated=True, " &
                        "AuthUser=" & User.Identity.Name & ", DoLogout=True, AuthMode=" &
                        CType(Application.Item("AuthMode"), String))
                End If

                If IsLogin Then
                    [Global].DebugCode = 452

                    ' Choosing the contact: a menu post overwrites contactRef in session and shows
                    ' the user's own page. A query-string cRef shows a colleague unless it equals
                    ' the session contactRef, in which case IsMypage stays True. With neither and
                    ' no contactRef in session, the user is sent to login.
                    If Not Request.Form("hvCRef") Is Nothing Then       'called from menu
                        IsMypage = True
                        Session.Add("contactRef", Request.Form("hvCRef"))
                    ElseIf Not Request.QueryString("cRef") Is Nothing Then      'from search results , called by anchor tags in search results
                        If Request.QueryString("cRef") <> Session.Item("contactRef") Then
                            'anchor on colleague's name but cRef is my cRef (it is possible!) 
                            'ignore anchor if that happens
                            IsMypage = False
                        End If
                    ElseIf Session.Item("contactRef") Is Nothing Then
                        IsLogin = False
                        ' Return still runs the Finally block. With IsLogin False and DoLogout
                        ' False, that transfers to login.aspx.
                        Return
                    End If

                    [Global].DebugCode = 453
                    LbUserName.Text = ""
                    If IsMypage Then
                        lbPage.Text = StringConst.MY_STATUS_HEADER
                        imgPage.Src = "images/PhoneStatus_Icon.gif"
                        ' On the own-status path the reference always comes from session, even
                        ' when a matching cRef arrived in the query string.
                        ContAttr = PSCMobj.GetContactStatus(Session.Item("contactRef"))
                        [Global].HelpPage = StringConst.HELP_MY_STATUS
                    Else
                        lbPage.Text = StringConst.COLLEAGUE_STATUS
                        imgPage.Src = "images/Person_Icon.gif"
                        ContAttr = PSCMobj.GetContactStatus(Request.QueryString("cRef"))
                        ' Saved so that btnRefresh_Click can refetch this colleague on postback.
                        Session.Add("colleagueRef", Request.QueryString("cRef"))
                        [Global].HelpPage = StringConst.HELP_MY_STATUS
                    End If

                    [Global].DebugCode = 454
                    ' If the client returns no status, the whole status table is hidden rather
                    ' than showing empty labels.
                    If Not ContAttr Is Nothing Then
                        SetValues(IsMypage, ContAttr)
                    Else
                        tableStatusInfo.Visible = False
                    End If
                End If

                PSCMobj.LogWrite(PSCM.PSCMLogLevels.Trace, [Global].DebugCode,
                    StringConst.MID_STATUS, "Status.Page_Load End")
            Catch exc As System.Exception
                Try
                    If Not PSCMobj Is Nothing Then
                        PSCMobj.Exception_Msg = "Status"
                        PSCMobj.LogWrite(PSCM.PSCMLogLevels.Error, [Global].DebugCode, StringConst.MID_STATUS,
                            "Status.Page_Load Exception " & exc.Message)
                    End If
                Catch exc2 As System.Exception

                End Try
                ' Rethrows the original exception after the best-effort log, whose own failures
                ' are swallowed. The Finally block still runs before the exception leaves.
                Throw
            Finally
                ' DoLogout takes precedence. Both flags stay at their success values when the user
                ' is logged in, so no transfer happens.
                If DoLogout Then
                    Server.Transfer("logout.aspx")
                ElseIf Not IsLogin Then
                    Server.Transfer("login.aspx")
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Fills the page from one status record. IsMypage chooses the greeting, the do-not-disturb
    ''' layout and whether the refresh row is shown. boldFont and endFont carry over from the
    ''' expiry-row logic to the expiry label built further down.
    ''' </summary>
    Private Sub SetValues(ByVal IsMypage As Boolean, ByVal contattr As PSCMContactAttribute)
        Dim boldFont As String = ""
        Dim endFont As String = ""
        If IsMypage Then
            LbUserName.Text = StringConst.WELCOME & " " & Server.HtmlEncode(contattr.firstname)
            LbStatusOf.Text = StringConst.YOUR & " " & StringConst.PRESENT_STATUS
            LbDNDCaption.Text = StringConst.DO_NOT_DISTURB & ":"
            ' The DND check ignores case. On the own page the raw value is shown beside its
            ' caption; otherwise the row is hidden.
            If contattr.DND.ToLower = "yes" Then
                LbDND.Text = contattr.DND
            Else
                RowDnD.Visible = False
            End If

            RefreshRow.Visible = False
        Else
            LbUserName.Text = Server.HtmlEncode(contattr.firstname) & "'s " & StringConst.STATUS
            LbStatusOf.Text = Server.HtmlEncode(contattr.firstname) & "'s " & StringConst.PRESENT_STATUS
            RefreshRow.Visible = True
            ' For a colleague, DND appears only as an uppercase red caption. The value cell is
            ' hidden, and the caption cell spans both columns to fill the row.
            If contattr.DND.ToLower = "yes" Then
                LbDNDCaption.Text = StringConst.DO_NOT_DISTURB.ToUpper & " " & StringConst.IS_SET.ToUpper
            Else
                LbDNDCaption.Text = ""
                LbDNDCaption.Enabled = False
                RowDnD.Visible = False
            End If
            LbDND.Visible = False
            LbDNDCaption.ForeColor = Color.Red
            td2ofDND.Visible = False
            td1ofDND.ColSpan = 2
        End If

        LbFullname.Text = Server.HtmlEncode(contattr.fullname)
        LbExtension.Text = Server.HtmlEncode(contattr.Extension)
        LbPresenceStatus.Text = Server.HtmlEncode(contattr.PresenceStatus)

        ' An "Available" status, in any case, hides every detail row. Otherwise each row is hidden
        ' only when its fields are empty.
        If contattr.PresenceStatus.ToLower = "available" Then
            RowAddAttr.Visible = False
            RowExpiryDate.Visible = False
            RowExpiryTime.Visible = False
            RowAlternateNo.Visible = False
            RowNotes.Visible = False
            RowCreated.Visible = False
        Else
            If contattr.ExpiryDate = "" And contattr.ExpiryTime = "" Then
                RowExpiryDate.Visible = False
            ElseIf contattr.IsExpired = True Then
                ' Label and cell text are not encoded here, so the tags make the "expired" caption
                ' bold. The same tags are reused below to wrap the expiry value.
                boldFont = "<b>"
                endFont = "</b>"
                ColExpiryDate.InnerHtml = boldFont & StringConst.EXPIRED & endFont
            ElseIf contattr.IsExpired = False Then
                ColExpiryDate.InnerText = StringConst.EXPIRES
            End If

            ' The expiry time has no row of its own; it is merged into LbExpiryDate below.
            RowExpiryTime.Visible = False

            If contattr.AlternateNumber = "" Then
                RowAlternateNo.Visible = False
            End If

            If contattr.Notes = "" Then
                RowNotes.Visible = False
            End If

            If contattr.EventDate = "" And contattr.EventTime = "" Then
                RowCreated.Visible = False
            End If
        End If

        [Global].DebugCode = 455

        ' Builds the expiry text from whichever parts are present. For example, with time "17:30",
        ' a date set and ExpiresToday False, the result is "17:30", a space, then the date inside
        ' OPENING_BRACE and CLOSING_BRACE. If the status has expired, the whole text is wrapped in
        ' <b>…</b>. When both parts are empty, only the font tags (or nothing) remain.
        LbExpiryDate.Text = boldFont
        If Not contattr.ExpiryTime = "" And Not contattr.ExpiryDate = "" Then
            If contattr.ExpiresToday = True Then
                LbExpiryDate.Text = LbExpiryDate.Text & contattr.ExpiryTime
            Else
                LbExpiryDate.Text = LbExpiryDate.Text & contattr.ExpiryTime & " " & StringConst.OPENING_BRACE & contattr.ExpiryDate & StringConst.CLOSING_BRACE
            End If
        ElseIf Not contattr.ExpiryTime = "" And contattr.ExpiryDate = "" Then
            LbExpiryDate.Text = LbExpiryDate.Text & contattr.ExpiryTime
        ElseIf contattr.ExpiryTime = "" And Not contattr.ExpiryDate = "" Then
            LbExpiryDate.Text = LbExpiryDate.Text & contattr.ExpiryDate
        End If
        LbExpiryDate.Text = LbExpiryDate.Text & endFont

        LbAlternateNumber.Text = Server.HtmlEncode(contattr.AlternateNumber)
        LbNotes.Text = Server.HtmlEncode(contattr.Notes)
        LbCreatedTime.Text = contattr.EventTime & " " & StringConst.OPENING_BRACE & contattr.EventDate & StringConst.CLOSING_BRACE
    End Sub

    ''' <summary>
    ''' Runs on postback, when Page_Load has skipped its work, so PSCMobj must be fetched again. It
    ''' reuses "colleagueRef" from session, and the refresh row is only made visible on the
    ''' colleague view.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles btnRefresh.Click
        Dim refreshContAttr As PSCMContactAttribute

        Try
            [Global].DebugCode = 456

            If PSCMobj Is Nothing Then
                PSCMobj = CType(Application.Item("PSCMobj"), PSCMWebClientClass)
            End If

            PSCMobj.LogWrite(PSCM.PSCMLogLevels.Verbose, [Global].DebugCode, StringConst.MID_STATUS,
                "Status.btnRefresh_Click Start")

            [Global].DebugCode = 457

            refreshContAttr = PSCMobj.GetContactStatus(Session.Item("colleagueRef"))
            If Not refreshContAttr Is Nothing Then
                ' Always redrawn as a colleague view, because refresh is offered only for
                ' colleagues.
                SetValues(False, refreshContAttr)
            Else
                tableStatusInfo.Visible = False
            End If

            [Global].DebugCode = 459
            PSCMobj.LogWrite(PSCM.PSCMLogLevels.Verbose, [Global].DebugCode, StringConst.MID_STATUS,
                "Status.btnRefresh_Click End")
        Catch exc As System.Exception
            Try
                If Not PSCMobj Is Nothing Then
                    PSCMobj.Exception_Msg = "Status"
                    PSCMobj.LogWrite(PSCM.PSCMLogLevels.Error, [Global].DebugCode, StringConst.MID_STATUS,
                        "Status.btnRefresh_Click Exception " & exc.Message)
                End If
            Catch exc2 As System.Exception

            End Try
            ' Unlike Page_Load, there is no redirect here; the exception simply propagates after
            ' logging.
            Throw
        End Try
    End Sub
End Class
