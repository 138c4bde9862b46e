Public Class ChangeStatus
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    'NOTE: The following procedure is required by the Web Form Designer
    'Do not modify it using the code editor.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region "Local Variables"

    Private MyPSCMObj As PSCMWebClientClass
    'statuslist (PSCMStatusAttributeList) contains all statuses that can be chosen
    'by the user by switching channels. it is subset of mystatuslist as it contains 
    'only statuses that can be set by drop down.
    Dim statuslist As PSCMStatusAttributeList

#End Region


#Region " Web Controls "
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents tbAltenateNo As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlStatus As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtNotes As System.Web.UI.HtmlControls.HtmlTextArea
    Protected WithEvents RfvExpiryDate As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RfvExpiryTime As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RfvAltenateNo As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RfvNotes As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents tbExpiryDayMonth As System.Web.UI.WebControls.TextBox
    Protected WithEvents tbExpiryMonthDay As System.Web.UI.WebControls.TextBox
    Protected WithEvents tbExpiryYear As System.Web.UI.WebControls.TextBox
    Protected WithEvents lbDateFormat As System.Web.UI.WebControls.Label
    Protected WithEvents hvDateFormat As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hvBExpiryDate As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Revexpirytime As System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents lbEmptydate As System.Web.UI.WebControls.Label
    Protected WithEvents lbIvalidDate As System.Web.UI.WebControls.Label
    Protected WithEvents hvExpirytime As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hvAlterNo As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hvNotes1 As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LbSubmitError As System.Web.UI.WebControls.Label
    Protected WithEvents lbReqExpiryDate As System.Web.UI.WebControls.Label
    Protected WithEvents lbReqExpiryTime As System.Web.UI.WebControls.Label
    Protected WithEvents lbreqAlternateNo As System.Web.UI.WebControls.Label
    Protected WithEvents lbReqNotes As System.Web.UI.WebControls.Label
    Protected WithEvents Emptytime As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Invalidtime As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Emptydate As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents AlterNo As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Notes As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents tbExpiryTimeMin As System.Web.UI.WebControls.TextBox
    Protected WithEvents tbExpiryTimeHr As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSubmit As System.Web.UI.WebControls.Button

#End Region


#Region "Page Load Event Handler"
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here

        'it checks in Session.Item("userName") for activity of the user i.e whether the user has 
        'logged in or not and in case of forms authentication checks for IsAuthenticated.
        'It checks each request if the User is logged in or not.If the user has not logged in
        'user is redirected to Login Page. Other wise a checks for valid object of MyPSCMObj is

        'made and if MyPSCMObj is nothing then a call is made to  method initialiseSession to re-create the 
        'MyPSCMObj object. If MyPSCMObj object is valid then second request checks for 
        'Session.Item("contactRef") (which is contact ref of logged in user) is made to be valid,
        'if it is not valid then a recall is made to initialiseSession method to re-assign it.
        'Contact status and subconnectionstatus(if user has connections with other clients) 
        'popupated in the dropdown

        'GoForward is used to decide whether the user is to be transferred to Login Page 
        'or the page is to be processed.

        If Not IsPostBack Then
            ' The button caption is set only on the first request. On postbacks the control keeps
            ' it through view state.
            btnSubmit.Text = StringConst.SUBMIT
            Dim DoLogout As Boolean
            Dim GoForward As Boolean = True
            DoLogout = False
            LbSubmitError.Visible = False
            LbSubmitError.Text = ""
            Try

                [Global].HelpPage = StringConst.HELP_CHANGE_STATUS
                [Global].DebugCode = 601

                ' The PSCM object is shared at application level. It is fetched again on every
                ' request because page fields do not survive between requests.
                MyPSCMObj = CType(Application.Item("PSCMobj"), PSCMWebClientClass)
                MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.PSCMDebug, [Global].DebugCode, StringConst.MID_CHANGE_STATUS, "ChangeStatus.Page_Load Start")

                ' In case of Forms Authentication this probes if the User has really logged in or not.
                ' Session.Item("userName")=nothing happens when the session expires or the user closes the browse and its session
                ' has died at the server.
                ' IsAuthenticated=False happens when the user hits the Logout button of OUR app. When OUR app happily logged the
                ' user out, there is no need to do HttpContext.Current.SignOut(), in fact once we do SignOut() then the session
                ' is finished at the server and we loose all session default objects stored in Session.Items()
                If Not Application.Item("AuthMode") Is Nothing And _
                            String.Compare(CStr(Application.Item("AuthMode")), "Forms", True) = 0 Then
                    ' Session.Item returns Nothing when the key is missing, and in VB comparing
                    ' Nothing with "" is True. An expired session is therefore treated the same as
                    ' an empty user name.
                    If Session.Item("userName") = "" And Not (User.Identity.IsAuthenticated) Then
                        ' first time user logs in, this compares true. But later on this here will compare true in case of
                        ' user closes browser without logging out. In this situation of User.Identity.IsAuthenticated = False
                        ' go ahead and login
                        GoForward = False
                        DoLogout = False
                        MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.PSCMWarn, [Global].DebugCode, StringConst.MID_CHANGE_STATUS, "ChangeStatus.Page_Load Session.Item(userName)=Nothing, IsAuthenticated=False, IsLogin=False, AuthMode=" & CStr(Application.Item("AuthMode")))
                    ElseIf Session.Item("userName") = "" And (User.Identity.IsAuthenticated) Then
                        ' User clicked on Signout button of this app on this page
                        ' Note: this works in both Forms and Integrated Windows authentication. Unlike above
                        GoForward = False
                        DoLogout = True
                        MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.PSCMWarn, [Global].DebugCode, StringConst.MID_CHANGE_STATUS, "ChangeStatus.Page_Load: Session.Item(userName)=Nothing, IsAuthenticated=True, AuthUser=" & User.Identity.Name & ", DoLogout=True, AuthMode=" & CStr(Application.Item("AuthMode")))
                    End If
                ElseIf Session.Item("userName") = "" Then
                    ' Windows Integrated Authentication mode.
                    ' When the application, during Login, OWS finds that the Contact is not validated, it sends a Redirect to this
                    ' page passing validate=N as extra variable. Note that ContactRef will be valid in this case. 
                    ' OWS sees validate=N and redirects to PresenceWeb.ChangeStatus (this page)
                    ' for the PresenceWeb objects to be created before PresenceWeb.Login validates the Contact via VALIN.
                    ' This IS the second cycle of the application object for Windows Integrated authentication, so
                    ' no PSCMobj yet exists and session("userName") is nothing coz no one did any validation either. But ContactRef
                    ' on the OWS.Login page still has a valid value. Do not mistake this for a session getting logged out condition.
                    ' That condition is when the user resumes browsing again after the session has killed. In that case also
                    ' session("userName") will become nothing but since MyPSCMObj will be nothing and Not validateReq OWS will
                    ' show the login screen. Here there is no mention of ContactRef in the extra variables' list.
                    ' Hence AuthMode should be checked against "Windows" if it is compared against "Forms" above.
                    GoForward = False
                    DoLogout = True
                    MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.PSCMWarn, [Global].DebugCode, StringConst.MID_CHANGE_STATUS, "ChangeStatus.Page_Load: Session.Item(userName)=Nothing, IsAuthenticated=True, AuthUser=" & User.Identity.Name & ", DoLogout=True, AuthMode=" & CStr(Application.Item("AuthMode")))
                End If

                ' Session.Item("userName") is only set during DoLogin so that implies validateReq = Y and session is alive.
                ' Thus a check is automatically done for MyPSCMObj and Session.Item("contactRef")
                If GoForward = True Then

                    Dim ContactStatObj As PSCMContactAttribute 'copy of the status object at the time of login

                    [Global].DebugCode = 602

                    ContactStatObj = MyPSCMObj.GetContactStatus(CStr(Session.Item("contactRef")))
                    statuslist = MyPSCMObj.GetStatuses(65)

                    ' The format defaults to month first unless IsDayfirst. The hidden field
                    ' carries "m" or "d" to the browser and back, so the submit handler can read
                    ' the boxes in the same order.
                    hvDateFormat.Value = "m"
                    lbDateFormat.Text = "(mm/dd/yyyy)"
                    If MyPSCMObj.IsDayfirst = True Then
                        hvDateFormat.Value = "d"
                        lbDateFormat.Text = "(dd/mm/yyyy)"
                    End If

                    MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.PSCMSysInfo, [Global].DebugCode, StringConst.MID_CHANGE_STATUS, "ChangeStatus.Page_Load Dateformat is " & lbDateFormat.Text)

                    [Global].DebugCode = 603

                    If statuslist Is Nothing Then
                    Else
                        Dim myStatusObj As PSCMStatusAttribute
                        Dim MyStatusLength As System.Web.UI.WebControls.Unit
                        MyStatusLength = New System.Web.UI.WebControls.Unit()

                        'if length of status is between 23 to 75 then width of the row will be more than 150 pixels and less
                        'than max width so no scrollbar will get generated
                        If MyPSCMObj.MaxStatusLength > 23 And MyPSCMObj.MaxStatusLength <= 75 Then
                            ' The width is 6.5 pixels per character of the longest status. For
                            ' example, 40 characters gives 260 px and 75 gives 487.5 px, hence the
                            ' 488 px cap above that. At 23 characters or fewer the width is left
                            ' unchanged.
                            ddlStatus.Width = System.Web.UI.WebControls.Unit.Pixel(6.5 * MyPSCMObj.MaxStatusLength)
                            'if length of status is more than 75, width of the row will be less than the max width
                            'this will generate scrollbar for viewing full text
                        ElseIf MyPSCMObj.MaxStatusLength > 75 Then
                            ddlStatus.Width = System.Web.UI.WebControls.Unit.Pixel(488)
                        End If
                        ddlStatus.DataSource = statuslist
                        ddlStatus.DataTextField = "DisplayName"
                        ddlStatus.DataValueField = "StatusRef"
                        ddlStatus.DataBind()
                        [Global].DebugCode = 604

                        If ContactStatObj Is Nothing Then

                        Else
                            'referencing of checked status is done through object of status list, 
                            'index of an item in the list is obtained through method GetItemIndex of list
                            'SelectedIndex property of DropDownList is set as return from method GetItemIndex
                            'Status object is obtained from List through a call to GetItem property of the list 
                            'which accepts status code of a status and returns status object.
                            'status code is the value of item currently seleted in the dropdown.

                            ddlStatus.SelectedIndex = statuslist.GetItemIndex(ContactStatObj.PresenceStatus)
                            ' The selected status is looked up by the dropdown value just chosen
                            ' from the contact's current PresenceStatus. The contact's saved
                            ' expiry, number and notes are then copied onto it, so SetControls
                            ' shows them.
                            myStatusObj = statuslist.GetItem(ddlStatus.SelectedValue)
                            myStatusObj.AlternateNumber = ContactStatObj.AlternateNumber
                            myStatusObj.ExpiryDate = ContactStatObj.ExpiryDate
                            myStatusObj.ExpiryDay = ContactStatObj.ExpiryDay
                            myStatusObj.ExpiryMonth = ContactStatObj.ExpiryMonth
                            myStatusObj.ExpiryYear = ContactStatObj.ExpiryYear
                            myStatusObj.ExpiryHr = ContactStatObj.ExpiryHr
                            myStatusObj.ExpiryMin = ContactStatObj.ExpiryMin
                            myStatusObj.ExpiryTime = ContactStatObj.ExpiryTime
                            myStatusObj.Notes = ContactStatObj.Notes
                            myStatusObj.EventDate = ContactStatObj.EventDate
                            myStatusObj.EventTime = ContactStatObj.EventTime
                            SetControls(myStatusObj)
                        End If
                    End If
                    ' Session("List") is what the status change handler reads on postbacks. It is
                    ' stored even when GetStatuses returned Nothing.
                    Session.Add("List", statuslist)

                End If
                MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.PSCMDebug, [Global].DebugCode, StringConst.MID_CHANGE_STATUS, "ChangeStatus.Page_Load End")

            Catch ex As Exception
                Try
                    If Not MyPSCMObj Is Nothing Then
                        MyPSCMObj.Exception_Msg = "ChangeStatus"
                        MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.PSCMError, [Global].DebugCode, StringConst.MID_CHANGE_STATUS, "ChangeStatus.Page_Load Exception " & ex.Message)
                    End If
                Catch myEx As Exception
                Finally
                End Try
                Throw

            Finally
                'if doLogout = True then only it is SignOut at server, clean up HttpContext.Current
                'and transfer page flow to logout.aspx which gracefully disposes of user preferences object,
                're-initialize Application objects
                If DoLogout Then
                    'it's an app logout. Go to server root logon page (remember GoForward was set false)
                    Server.Transfer("logout.aspx")

                ElseIf GoForward = False Then
                    'try again to select a valid client and connection
                    'login.asxp will then get called again
                    Server.Transfer("login.aspx")
                End If
            End Try
        End If
    End Sub

#End Region


#Region "SetControls Method"
    ''' <summary>
    ''' SetControls enables, fills and colours the expiry date, expiry time, alternate number and
    ''' notes fields for one status. Each field is driven by its flag: 78 empties and disables the
    ''' field, 82 enables and fills it, and any other value also enables and fills it. The hidden
    ''' fields carry the mode to the page as N, R or O, and only the R branches colour the matching
    ''' marker text black.
    ''' </summary>
    Public Sub SetControls(ByVal StatusObjParm As PSCMStatusAttribute)
        'depending upon the value of bExpiryTime/bExpiryDate/bDefaultContactNo/bAllowFFT
        'chosen status object's attributes are set 
        'there are three values of bExpiryTime/bExpiryDate/bDefaultContactNo/bAllowFFT
        'these are 78,82,79.
        'expirytime/expirydate/defaultnumber/freeformattext fields are either invisible(78),
        'visible but non-editable(82) or visible and editable(79/up for grabs)

        'if expired date is either invisible(78) or visible but non-editable (82)
        If StatusObjParm.bExpiryDate = 78 Then
            tbExpiryDayMonth.Enabled = False
            tbExpiryMonthDay.Enabled = False
            tbExpiryYear.Enabled = False
            tbExpiryDayMonth.Text = ""
            tbExpiryMonthDay.Text = ""
            tbExpiryYear.Text = ""
            hvBExpiryDate.Value = "N"
            tbExpiryDayMonth.BackColor = Drawing.Color.LightGray
            tbExpiryMonthDay.BackColor = Drawing.Color.LightGray
            tbExpiryYear.BackColor = Drawing.Color.LightGray
            Emptydate.Style.Add("color", "white")
        ElseIf StatusObjParm.bExpiryDate = 82 Then
            tbExpiryDayMonth.Enabled = True
            tbExpiryMonthDay.Enabled = True
            tbExpiryYear.Enabled = True

            hvBExpiryDate.Value = "R"
            tbExpiryDayMonth.BackColor = Drawing.Color.White
            tbExpiryMonthDay.BackColor = Drawing.Color.White
            tbExpiryYear.BackColor = Drawing.Color.White
            'if status does not contain expiry date then current date is set to current status
            If StatusObjParm.ExpiryMonth Is Nothing Then
                If hvDateFormat.Value = "m" Then
                    tbExpiryDayMonth.Text = PadTwoDigits(Now.Month)
                    tbExpiryMonthDay.Text = PadTwoDigits(Now.Day)
                Else
                    tbExpiryDayMonth.Text = PadTwoDigits(Now.Day)
                    tbExpiryMonthDay.Text = PadTwoDigits(Now.Month)
                End If
                tbExpiryYear.Text = Now.Year.ToString
            Else
                'setting different fields of expiry dates to status' equivalent fields
                If hvDateFormat.Value = "m" Then
                    tbExpiryDayMonth.Text = StatusObjParm.ExpiryMonth
                    tbExpiryMonthDay.Text = StatusObjParm.ExpiryDay

                Else
                    tbExpiryDayMonth.Text = StatusObjParm.ExpiryDay
                    tbExpiryMonthDay.Text = StatusObjParm.ExpiryMonth
                End If
                tbExpiryYear.Text = StatusObjParm.ExpiryYear
            End If
            Emptydate.Style.Add("color", "black")
        Else
            tbExpiryDayMonth.Enabled = True
            tbExpiryMonthDay.Enabled = True
            tbExpiryYear.Enabled = True

            tbExpiryDayMonth.BackColor = Drawing.Color.White
            tbExpiryMonthDay.BackColor = Drawing.Color.White
            tbExpiryYear.BackColor = Drawing.Color.White
            hvBExpiryDate.Value = "O"
            If hvDateFormat.Value = "m" Then
                tbExpiryDayMonth.Text = StatusObjParm.ExpiryMonth
                tbExpiryMonthDay.Text = StatusObjParm.ExpiryDay
            Else
                tbExpiryDayMonth.Text = StatusObjParm.ExpiryDay
                tbExpiryMonthDay.Text = StatusObjParm.ExpiryMonth
            End If
            tbExpiryYear.Text = StatusObjParm.ExpiryYear
            Emptydate.Style.Add("color", "white")
        End If

        'if expired time is invisible or visible but non-editable
        If StatusObjParm.bExpiryTime = 78 Then
            tbExpiryTimeHr.Enabled = False
            tbExpiryTimeHr.Text = ""
            tbExpiryTimeMin.Enabled = False
            tbExpiryTimeMin.Text = ""
            hvExpirytime.Value = "N"
            tbExpiryTimeHr.BackColor = System.Drawing.Color.LightGray
            tbExpiryTimeMin.BackColor = System.Drawing.Color.LightGray
            Emptytime.Style.Add("color", "white")
            'if expirytime is up for grabs or visible and editable
        ElseIf StatusObjParm.bExpiryTime = 82 Then
            tbExpiryTimeHr.Enabled = True
            tbExpiryTimeMin.Enabled = True
            ' With no stored expiry time, the current hour and minute are pre-filled. An empty
            ' stored time shows 00:00, and any other value shows the stored hour and minute.
            If StatusObjParm.ExpiryTime Is Nothing Then
                tbExpiryTimeHr.Text = PadTwoDigits(Now.Hour)
                tbExpiryTimeMin.Text = PadTwoDigits(Now.Minute)
            Else
                If StatusObjParm.ExpiryTime = "" Then
                    tbExpiryTimeHr.Text = "00"
                    tbExpiryTimeMin.Text = "00"
                Else
                    tbExpiryTimeHr.Text = StatusObjParm.ExpiryHr
                    tbExpiryTimeMin.Text = StatusObjParm.ExpiryMin
                End If
            End If


            tbExpiryTimeHr.BackColor = Drawing.Color.White
            tbExpiryTimeMin.BackColor = Drawing.Color.White
            hvExpirytime.Value = "R"
            Emptytime.Style.Add("color", "black")
        Else
            tbExpiryTimeHr.Enabled = True
            tbExpiryTimeMin.Enabled = True
            tbExpiryTimeHr.Text = StatusObjParm.ExpiryHr
            tbExpiryTimeMin.Text = StatusObjParm.ExpiryMin
            tbExpiryTimeHr.BackColor = Drawing.Color.White
            tbExpiryTimeMin.BackColor = Drawing.Color.White
            hvExpirytime.Value = "O"
            Emptytime.Style.Add("color", "white")
        End If

        'if alternate number is invisible or visible but non-editable
        If StatusObjParm.bDefaultContactNo = 78 Then
            tbAltenateNo.Enabled = False
            tbAltenateNo.Text = ""
            hvAlterNo.Value = "N"
            tbAltenateNo.BackColor = System.Drawing.Color.LightGray
            AlterNo.Style.Add("color", "white")
        ElseIf StatusObjParm.bDefaultContactNo = 82 Then
            tbAltenateNo.Enabled = True
            tbAltenateNo.Text = StatusObjParm.AlternateNumber
            hvAlterNo.Value = "R"
            tbAltenateNo.BackColor = Drawing.Color.White
            AlterNo.Style.Add("color", "black")
        Else
            tbAltenateNo.Enabled = True
            tbAltenateNo.Text = StatusObjParm.AlternateNumber
            hvAlterNo.Value = "O"
            tbAltenateNo.BackColor = Drawing.Color.White
            AlterNo.Style.Add("color", "white")
        End If

        'if notes is invisible, visible but non-editable
        If StatusObjParm.bAllowFFT = 78 Then
            txtNotes.Disabled = True
            txtNotes.Value = ""
            hvNotes1.Value = "N"
            txtNotes.Style.Add("BACKGROUND-COLOR", "lightgrey")
            Notes.Style.Add("color", "white")
        ElseIf StatusObjParm.bAllowFFT = 82 Then
            txtNotes.Disabled = False
            txtNotes.Style.Add("BACKGROUND-COLOR", "white")
            txtNotes.Value = StatusObjParm.Notes
            hvNotes1.Value = "R"
            Notes.Style.Add("color", "black")
        Else
            txtNotes.Disabled = False
            txtNotes.Style.Add("BACKGROUND-COLOR", "white")
            txtNotes.Value = StatusObjParm.Notes
            hvNotes1.Value = "O"
            Notes.Style.Add("color", "white")
        End If
    End Sub
#End Region


#Region "ddlStatus_SelectedIndexChanged Event Handler"
    '  If value of bExpiryTime/bExpiryDate/bDefaultContactNo/bAllowFFT bits
    '  is up for grabs(79) then user can set the status for the corresponding attribute(s)
    '  On index change a call is made to GetItem(SubconnectionStatusRef, PresenceStatus) of
    '  list, it returns subconnection status object ,whose properties are used to set values of
    'corresponding attributes.

    Private Sub ddlStatus_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlStatus.SelectedIndexChanged
        'bExpiryDate--values could be 0,1,2 corresponding to 78,79,82
        'setting up of client object through a call to set_ClientRef is avoided as user is 
        'doing this thing from inside the client organisation.

        LbSubmitError.Visible = False
        LbSubmitError.Text = ""

        'a copy of status list at the time of login is maintained as mylist
        'this contains status in form of subconnectionstatus object.
        'the calling statement in case of pscmobj approach would be GetStatus(PresenceStatus)
        If Not statuslist Is Nothing Then
            SetControls(statuslist.GetItem(ddlStatus.SelectedValue))
        Else
            ' statuslist is set only in the first-request branch of Page_Load. Each request gets a
            ' new page instance, so on a postback the list must come back from Session("List").
            statuslist = CType(Session.Item("List"), PSCMStatusAttributeList)
            SetControls(statuslist.GetItem(ddlStatus.SelectedValue))
        End If
    End Sub
#End Region


#Region "PadTwoDigits Method"
    ''' <summary>
    ''' PadTwoDigits pads 0 to 9 to two digits; for example 5 gives "05" and 12 gives "12". Negative
    ''' values are not padded.
    ''' </summary>
    Private Function PadTwoDigits(ByVal val As Integer) As String
        If val >= 0 And val <= 9 Then
            Return ("0" & val.ToString)
        Else
            Return (val.ToString)
        End If
    End Function

#End Region

    ''' <summary>
    ''' btnSubmit_Click builds the expiry date from the boxes and checks it together with the
    ''' alternate number. It calls SetStatus only when the date is not in the past and the extension
    ''' is valid, then moves to Status.aspx on success or shows an error.
    ''' </summary>
    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        Dim Submitdone As Boolean
        Dim GoForward As Boolean = True
        Dim ValidExt As Boolean
        Try
            ' ValidExt is worked out before anything else, so the Finally can report an invalid
            ' extension even when the date check already stopped the save.
            ValidExt = IsValidExtension(tbAltenateNo.Text)
            LbSubmitError.Visible = False
            LbSubmitError.Text = ""

            Dim Expirydate As DateTime
            'setting up a dataobject of type presence attribute
            'select changed status from the dropdown and set
            [Global].DebugCode = 605
            Dim Pyear, Pmonth, Pday, xHr, xMin As Integer

            Pyear = 1
            Pmonth = 1
            Pday = 1
            xHr = 0
            xMin = 0

            ' MyPSCMObj is fetched again here because the field set in Page_Load belongs to an
            ' earlier page instance.
            MyPSCMObj = CType(Application.Item("PSCMobj"), PSCMWebClientClass)
            MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.PSCMDetail, [Global].DebugCode, StringConst.MID_CHANGE_STATUS, "ChangeStatus.OnSubmit Start")
            If tbExpiryYear.Enabled = True Or tbExpiryTimeHr.Enabled = True Then
                ' The date starts from today whenever the date or time boxes are enabled. A time
                ' typed without a date therefore means that time today, not on 1/1/0001.
                Pyear = Now.Year
                Pmonth = Now.Month
                Pday = Now.Day
            End If

            [Global].DebugCode = 606
            GoForward = False
            If tbExpiryTimeHr.Text.Length > 0 Then
                xHr = CInt(tbExpiryTimeHr.Text)
            End If
            If tbExpiryTimeMin.Text.Length > 0 Then
                xMin = CInt(tbExpiryTimeMin.Text)
            End If
            ' The typed date is read only when the year box is enabled and the first date box is
            ' not empty. Otherwise the date stays at today's date or at 1/1/0001 from above.
            If tbExpiryYear.Enabled = True And Not tbExpiryDayMonth.Text.Length = 0 Then
                If tbExpiryYear.Text.Length = 4 Then
                    Pyear = CInt(tbExpiryYear.Text)
                ElseIf tbExpiryYear.Text.Length = 2 Then
                    ' Short years are expanded: "7" gives 2007 and "25" gives 2025. A year of 3 or
                    ' 5 or more digits falls back to the current year.
                    Pyear = CInt("20" & tbExpiryYear.Text)
                ElseIf tbExpiryYear.Text.Length = 1 Then
                    Pyear = CInt("200" & tbExpiryYear.Text)
                Else
                    Pyear = Now.Year
                End If
                ' The meaning of the two date boxes depends on hvDateFormat. In "m" mode
                ' tbExpiryDayMonth holds the month; in "d" mode it holds the day. SetControls
                ' fills them the same way.
                If hvDateFormat.Value = "m" Then
                    Pmonth = CInt(tbExpiryDayMonth.Text)
                    Pday = CInt(tbExpiryMonthDay.Text)
                Else
                    Pmonth = CInt(tbExpiryMonthDay.Text)
                    Pday = CInt(tbExpiryDayMonth.Text)
                End If
            End If
            Dim fStatusInvalidDateTime As Boolean = True
            ' When all five date and time boxes are empty, the date is forced to 1/1/0001 00:00
            ' and the past-date check is switched off. That value is what SetStatus receives in
            ' that case.
            If tbExpiryYear.Text.Length = 0 And tbExpiryDayMonth.Text.Length = 0 And tbExpiryMonthDay.Text.Length = 0 And _
               tbExpiryTimeHr.Text.Length = 0 And tbExpiryTimeMin.Text.Length = 0 Then
                fStatusInvalidDateTime = False
                Pyear = 1
                Pmonth = 1
                Pday = 1
            End If
            ' New Date throws when the parts do not form a real date and time, for example month
            ' 13, 31/02 or hour 25. CInt above also throws on non-numeric text. GoForward is still
            ' False then, so the Catch logs without rethrowing and the Finally shows the invalid
            ' date message.
            Expirydate = New Date(Pyear, Pmonth, Pday, xHr, xMin, 0)
            GoForward = True

            [Global].DebugCode = 607
            ' The past check only applies when something was typed. For example, with only the
            ' time boxes enabled, 09:30 entered and the clock at 10:00, the expiry is today 09:30,
            ' which is in the past, so nothing is saved. A date without a time is checked against
            ' today's date, so today itself is accepted.
            If Expirydate < If(tbExpiryTimeHr.Text.Length = 0 And tbExpiryTimeMin.Text.Length = 0, Today, Now()) And fStatusInvalidDateTime Then
                GoForward = False
            ElseIf ValidExt Then
                [Global].DebugCode = 608 'changestatus changed to setstatus

                'calls SetStatus method of MyPSCMObj
                Submitdone = MyPSCMObj.SetStatus(CStr(Session.Item("contactRef")), Now, ddlStatus.SelectedValue, txtNotes.InnerText, Expirydate, tbAltenateNo.Text)
                'Session.Item("contactRef") contains the reference of logged in contact

                MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.PSCMSysInfo, [Global].DebugCode, StringConst.MID_CHANGE_STATUS, "ChangeStatus.OnSubmit SetStatus return=" & Submitdone.ToString)

                [Global].DebugCode = 609
                MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.PSCMDetail, [Global].DebugCode, StringConst.MID_CHANGE_STATUS, "ChangeStatus.OnSubmit End")
            End If
        Catch ex As Exception
            Try
                If Not (MyPSCMObj Is Nothing) Then
                    MyPSCMObj.Exception_Msg = "ChangeStatus"
                    MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.PSCMError, [Global].DebugCode, StringConst.MID_CHANGE_STATUS, "ChangeStatus.OnSubmit Exception " & ex.Message)
                End If
            Catch myEx As Exception
            Finally
            End Try
            If GoForward Then Throw

        Finally
            ' The outcome is chosen here from Submitdone, GoForward and ValidExt. A bad date gives
            ' ENTER_VALIDDATE and a bad extension gives ENTER_VALIDEXT; with both bad, both
            ' messages are shown. If both pass but SetStatus returns False, CHANGE_STATUS_ERROR is
            ' shown.
            If Submitdone Then
                Server.Transfer("Status.aspx")
            Else
                LbSubmitError.Visible = True
                If Not GoForward And ValidExt Then
                    LbSubmitError.Text = StringConst.ENTER_VALIDDATE
                ElseIf GoForward And Not ValidExt Then
                    LbSubmitError.Text = StringConst.ENTER_VALIDEXT
                ElseIf Not GoForward And Not ValidExt Then
                    LbSubmitError.Text = StringConst.ENTER_VALIDDATE & "<br><br>" & StringConst.ENTER_VALIDEXT
                Else
                    LbSubmitError.Text = StringConst.CHANGE_STATUS_ERROR
                End If

            End If
        End Try
    End Sub

    ''' <summary>
    ''' IsValidExtension accepts digits plus # * . + - space ( and ). For example "+1 (555) 0100"
    ''' passes and "12a" fails. An empty string fails IsNumeric, but the loop has nothing to check,
    ''' so it is accepted.
    ''' </summary>
    Private Function IsValidExtension(ByVal ext As String) As Boolean
        Dim myexist As Boolean = False
        ' In order to prevent SQL Insertion attacks, the contact's extension
        ' is validated here. Caution: In case server side validation gets out

        ' A validation exception should result in an Contact being unable
        ' to set any FFT (thus preventing any evil thoughts)
        Dim extChar As Char() = {"#"c, "*"c, "."c, "+"c, "-"c, " "c, "("c, ")"c}
        Try
            ' A string that IsNumeric accepts as a whole is accepted without checking each
            ' character.
            If IsNumeric(ext) Then
                myexist = True
                Exit Try
            End If
            For i As Integer = 0 To ext.Length - 1 Step 1
                If (Not (IsNumeric(ext.Chars(i)))) Then
                    Dim myextExist As Boolean = False
                    For myCount As Integer = 0 To extChar.Length - 1 Step 1
                        If ext.Chars(i) = extChar(myCount) Then
                            myextExist = True
                            Exit For
                        End If
                    Next
                    ' The first character that is neither numeric nor in extChar rejects the whole
                    ' extension.
                    If myextExist = False Then
                        myexist = False
                        Exit Try
                    End If
                End If
            Next i
            myexist = True
        Finally
            extChar = Nothing
        End Try
        Return myexist
    End Function

End Class
