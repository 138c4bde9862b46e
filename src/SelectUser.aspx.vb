' Shows the contacts that match the signed-in user and pages through them in a data grid. On the
' first request Page_Load derives the user name from the identity and searches through the
' application-wide PSCM object. It then redirects to Status.aspx for a single match, ends the
' session when there is no match, or binds the list when there are several. The list is kept in
' Session("searchUserList") and the 1-based range on screen is held in initialNo and lastNo. The
' Prev, Next and page-size handlers update that range and call SearchRecordPage, which rebinds the
' grid and calls SetPrevNext to show or hide the buttons.
Imports System.ComponentModel
Imports System.Web.UI.WebControls

Public Class SelectUser
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Taken from Application("PSCMobj") on each first load and in SearchRecordPage, and used for
    ''' the search and for logging.
    ''' </summary>
    Dim MyPSCMObj As PSCMWebClientClass   'COM PSCMWebClient object
#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    'Page load 
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Search and binding run only on the first request; postbacks rely on the list and range
        ' saved by that request.
        If IsPostBack = False Then
            Const function_Name As String = "Default.Page_Load"
            Dim mySearchUserList As PSCMSearchContactList
            Dim RedirectPage As Boolean
            Dim IsLoginUserAuthenticated As Boolean
            Dim IsSearchUserListEmpty As Boolean
            RedirectPage = False
            IsLoginUserAuthenticated = False
            IsSearchUserListEmpty = False

            Try
                ' [Global].DebugCode is set at checkpoints and passed to each LogWrite, so an
                ' exception logged later shows the last step reached.
                [Global].DebugCode = 301
                MyPSCMObj = CType(Application("PSCMobj"), PSCMWebClientClass)
                MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.log_detailed, [Global].DebugCode, StringConst.MID_SELECT_USER, function_Name & " Start")


                ' Seeds the old page size that SearchRecordPage uses to find the current first
                ' record after the size changes.
                Session.Add("DefaultOldPageSize", ddlMaxRecords.SelectedValue())

                If User.Identity.IsAuthenticated And (User.Identity.Name <> "") Then
                    ' Under Forms authentication the login name is used as is. Otherwise the name
                    ' is taken as DOMAIN\name and only the part after the backslash is stored,
                    ' e.g. DOMAIN\name gives name.
                    If Not (Application("AuthMode") Is Nothing) And String.Compare(CStr(Application("AuthMode")), "Forms", True) = 0 Then
                        Session.Add("userName", User.Identity.Name)
                    Else
                        Dim domainUser() As String = User.Identity.Name.Split("\"c)
                        If domainUser(1).Length > 0 Then
                            Session.Add("userName", domainUser(1))
                        End If
                        MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.log_detailed, [Global].DebugCode, StringConst.MID_SELECT_USER, function_Name & " WindowUsername=" & Session("userName"))
                    End If

                    ' Read by the Finally block: if this stays False, the request is sent to the
                    ' login or logout page.
                    IsLoginUserAuthenticated = True

                    MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.log_info, [Global].DebugCode, StringConst.MID_SELECT_USER, function_Name & " Username=" & User.Identity.Name)

                    [Global].DebugCode = 302
                    Session.Add("nextUserIndex", 0)
                    ' initialize the session variables set in nextpage
                    Session.Add("prevUserIndex", 0)

                    Dim nextIndex As Integer
                    Dim previndex As Integer

                    nextIndex = Session("nextUserIndex")
                    previndex = Session("prevUserIndex")

                    [Global].DebugCode = 303
                    If Not Session("userName") = "" Then
                        mySearchUserList = MyPSCMObj.SearchByUser("", Session("userName"))
                    End If
                    [Global].DebugCode = 304
                    LbMaxRecords.Text = StringConst.MAX_RECORDS & " "
                    ' search all
                    If Session("searchField") = "0" Or Session("userName") Is Nothing Then
                        LbUserwith.Text = StringConst.Result_Found
                        LbMaxRecords.Visible = False
                        ddlMaxRecords.Visible = False
                    Else
                        LbUserwith.Text = StringConst.USER_WITH & ": " & Session("userName")
                    End If
                    Session("nextUserIndex") = nextIndex
                    Session("prevUserIndex") = previndex

                    [Global].DebugCode = 305
                    If Not (mySearchUserList Is Nothing) Then
                        MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.log_comdata, [Global].DebugCode, StringConst.MID_SELECT_USER, function_Name & " Number of contacts of a login user=" & mySearchUserList.Count.ToString())
                        ' With exactly one contact the Finally block stores its ContactRef and
                        ' redirects to Status.aspx. With none, the message is shown, the grid
                        ' controls are hidden and Finally ends the session.
                        If (mySearchUserList.Count = 1) Then
                            RedirectPage = True
                        ElseIf mySearchUserList.Count = 0 Then
                            ' LabelResultCount.invisible=true in default.aspx
                            ' Formatting the display message
                            LbUserwith.Text = String.Format(StringConst.NO_RECORD_FOUND, Session("userName"))
                            DisableControls()
                            IsSearchUserListEmpty = True
                        Else
                            ' if the search count no >1 else
                            dgUsers.DataSource = mySearchUserList
                            ' Columns 1 to 4 get localized headers, so the grid has to define at
                            ' least five columns.
                            dgUsers.Columns.Item(1).HeaderText = StringConst.FIRST_NAME_HEADER
                            dgUsers.Columns.Item(2).HeaderText = StringConst.LAST_NAME_HEADER
                            dgUsers.Columns.Item(3).HeaderText = StringConst.DIRECTORY_NO
                            dgUsers.Columns.Item(4).HeaderText = StringConst.STATUS

                            [Global].DebugCode = 306
                            ' Saved so that postback handlers can rebind the grid without
                            ' searching again.
                            Session.Add("searchUserList", mySearchUserList)

                            dgUsers.DataBind()

                            initialNo.Value = 1

                            ' The shown range ends at the smaller of the list size and the page
                            ' size, e.g. 25 contacts at 10 per page gives "[ 1 - 10 of 25 ]".
                            If (mySearchUserList.Count) > CInt(ddlMaxRecords.SelectedItem.Text) Then
                                lastNo.Value = ddlMaxRecords.SelectedItem.Text
                            Else
                                lastNo.Value = mySearchUserList.Count.ToString()
                            End If


                            LbResultCount.Text = "   [ " + initialNo.Value + " - " + lastNo.Value + " " + StringConst.OF + " " + mySearchUserList.Count.ToString() + " ]"
                        End If
                    End If

                    SetPrevNext()

                    [Global].DebugCode = 307
                    MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.log_detailed, [Global].DebugCode, StringConst.MID_SELECT_USER, function_Name & " End")

                End If    'Identity Check
            Catch ex As Exception
                ' Logging is wrapped so that a failure while logging cannot replace the original
                ' exception, which is rethrown after the Finally block runs.
                Try
                    If Not (MyPSCMObj Is Nothing) Then
                        MyPSCMObj.Exception_Msg = "Default"
                        MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.log_error, [Global].DebugCode, StringConst.MID_SELECT_USER, function_Name & " Exception " & ex.Message)
                    End If
                Catch exc As Exception
                End Try
                Throw
            Finally
                ' RedirectPage is True only after the search returned exactly one contact, so
                ' mySearchUserList(0) exists here.
                If RedirectPage = True Then
                    Session.Add("contactRef", mySearchUserList(0).ContactRef)
                    Response.Redirect("Status.aspx")
                End If

                ' Unauthenticated users go to login.aspx under Forms authentication and to
                ' logout.aspx otherwise. A user with no contacts has the session abandoned, and
                ' under Forms authentication is also signed out.
                If Not (Application("AuthMode") Is Nothing) And String.Compare(CStr(Application("AuthMode")), "Forms", True) = 0 Then
                    If IsLoginUserAuthenticated = False Then
                        Server.Transfer("login.aspx")
                    ElseIf IsSearchUserListEmpty = True Then
                        System.Web.Security.FormsAuthentication.SignOut()
                        Session("userName") = ""
                        Session.Abandon()   'remove all objects stored in a particular session
                    End If
                Else
                    If IsLoginUserAuthenticated = False Then
                        Server.Transfer("logout.aspx")
                    ElseIf IsSearchUserListEmpty = True Then
                        Session("userName") = ""
                        Session.Abandon()   'remove all objects stored in a particular session
                    End If
                End If

            End Try
        End If
    End Sub 'Page_Load

    'Function to enable Control Buttons based on Conditions
    Private Sub SetPrevNext()
        ' Chooses button state from the grid's page count and current index. With zero or one page
        ' both buttons are hidden, on the first page only Next shows, on the last page only Prev
        ' shows, and in between both show.
        [Global].DebugCode = 308
        If dgUsers.PageCount = 1 Or dgUsers.PageCount = 0 Then
            btnPrev.Enabled = False
            btnPrev.Visible = False
            btnNext.Enabled = False
            btnNext.Visible = False
        ElseIf dgUsers.PageCount > 1 And dgUsers.CurrentPageIndex = 0 Then
            btnPrev.Enabled = False
            btnPrev.Visible = False
            btnNext.Enabled = True
            btnNext.Visible = True
        ElseIf dgUsers.PageCount = dgUsers.CurrentPageIndex + 1 And dgUsers.PageCount > 1 Then
            btnPrev.Enabled = True
            btnPrev.Visible = True
            btnNext.Enabled = False
            btnNext.Visible = False
        Else
            btnPrev.Enabled = True
            btnPrev.Visible = True
            btnNext.Enabled = True
            btnNext.Visible = True
        End If
        [Global].DebugCode = 309
    End Sub 'setPrevNext

    ' Button Event Handler
    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrev.Click
        ' Moves the shown range back one page, then rebinds the previous page; any exception is
        ' discarded.
        Try

            Dim mySearchUserList As PSCMSearchContactList = CType(Session("searchUserList"), PSCMSearchContactList)

            ' The start never drops below 1, e.g. a start of 11 with 10 per page gives 1.
            If CInt(initialNo.Value) - CInt(ddlMaxRecords.SelectedValue) <= 1 Then
                initialNo.Value = 1
            Else
                initialNo.Value = CInt(initialNo.Value) - CInt(ddlMaxRecords.SelectedValue)
            End If
            ' On the last page the range end equals the list size, so only the records on that
            ' page are removed rather than a full page. For example, 25 contacts at 10 per page
            ' over 3 pages gives 25 - (25 - 20) = 20.
            If mySearchUserList.Count = CDbl(lastNo.Value) Then
                lastNo.Value = CInt(lastNo.Value) - (mySearchUserList.Count - (CInt(ddlMaxRecords.SelectedValue) * (dgUsers.PageCount - 1)))
            Else
                lastNo.Value = CInt(lastNo.Value) - CInt(ddlMaxRecords.SelectedValue)
            End If

            SearchRecordPage(dgUsers.CurrentPageIndex - 1) 'Travel Back To Previous Page Index
        Catch ex As Exception
        End Try
    End Sub 'btnPrev_Click

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try
            Dim mySearchUserList As PSCMSearchContactList = CType(Session("searchUserList"), PSCMSearchContactList)

            ' The end is capped at the list size, e.g. an end of 20 with 10 per page and 25
            ' contacts gives 25, while the start moves from 11 to 21.
            If CInt(lastNo.Value) + CInt(ddlMaxRecords.SelectedValue) >= mySearchUserList.Count Then
                lastNo.Value = mySearchUserList.Count.ToString
            Else
                lastNo.Value = CInt(lastNo.Value) + CInt(ddlMaxRecords.SelectedValue)
            End If

            initialNo.Value = CInt(initialNo.Value) + CInt(ddlMaxRecords.SelectedValue)
            SearchRecordPage(dgUsers.CurrentPageIndex + 1)  'Travel Forward to Next Page Index

        Catch ex As Exception

        End Try
    End Sub 'btnNext_Click

    Private Sub ddlMaxRecords_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlMaxRecords.SelectedIndexChanged
        Try
            ' The current grid size is stored before it changes. Passing the unchanged page index
            ' tells SearchRecordPage to recompute the page and range for the new size.
            Session("DefaultOldPageSize") = dgUsers.PageSize
            dgUsers.PageSize = ddlMaxRecords.SelectedValue 'Set Page Size With New Selected Value
            SearchRecordPage(dgUsers.CurrentPageIndex)
        Catch ex As Exception

        End Try
    End Sub 'd1lmaxrecords_selectedindexchanged

    'Function to re-bind datagrid (in current page) & set session variables
    ' Change Datagrid settings when use pagination(prev button next button) and Resultperpage dropdownlist
    ' the main concept is that the old page and new page must intersects int the new page

    Private Sub SearchRecordPage(ByVal currentindex As Integer)

        ' Change Datagrid settings when use pagination(prev button next button) and Resultperpage dropdownlist
        ' the main concept is that the old page and new page must intersects int the new page
        Const function_Name As String = "Default.SearchRecordPage"

        Try
            [Global].DebugCode = 312
            MyPSCMObj = CType(Application("PSCMobj"), PSCMWebClientClass)
            MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.log_detailed, [Global].DebugCode, StringConst.MID_SELECT_USER, function_Name & " Start")

            Dim mySearchUserList As PSCMSearchContactList
            If Not (Session("searchUserList") Is Nothing) Then
                mySearchUserList = CType(Session("searchUserList"), PSCMSearchContactList)
                Dim start_record_no_of_old_page As Integer
                Dim new_page_index As Integer
                Dim new_page_count As Integer

                ' A call with the grid's own index means the page size changed. The new page count
                ' and the page that holds the first record of the old page are worked out, so the
                ' old and new pages overlap.
                If dgUsers.CurrentPageIndex = currentindex Then
                    ' last page
                    [Global].DebugCode = 313
                    ' CInt rounds the quotient to nearest, so the remainder check adds a page when
                    ' it rounded down, giving a ceiling. For example, 25 contacts at 10 per page
                    ' gives 2.5, which rounds to 2 and then becomes 3.
                    new_page_count = CInt(mySearchUserList.Count / CInt(ddlMaxRecords.SelectedValue))


                    If (mySearchUserList.Count - new_page_count * CInt(ddlMaxRecords.SelectedValue)) > 0 Then
                        new_page_count += 1
                    End If

                    ' The 1-based first record of the current page at the old size. For example,
                    ' old size 10 on page index 2 gives 21.
                    start_record_no_of_old_page = CInt(Session("DefaultOldPageSize")) * currentindex + 1

                    ' Dividing the 1-based record number by the new size, then stepping back when
                    ' the product reaches it, gives the 0-based page that holds that record. For
                    ' record 21 at 25 per page, 21/25 rounds to 1 and 25 - 21 >= 0, so the page is
                    ' 0; at 5 per page, 21/5 rounds to 4 and 20 - 21 < 0, so the page stays 4.
                    currentindex = CInt(start_record_no_of_old_page / CInt(ddlMaxRecords.SelectedValue))


                    If (currentindex * CInt(ddlMaxRecords.SelectedValue) - start_record_no_of_old_page) >= 0 Then
                        currentindex -= 1
                    End If

                    new_page_index = currentindex

                    ' When the new page reaches the end of the list, the range ends at the list
                    ' size and starts after the full pages before the last one. Otherwise it spans
                    ' one full page, e.g. page 4 at 5 per page gives 21 - 25.
                    If (new_page_index + 1) * CInt(ddlMaxRecords.SelectedValue) >= mySearchUserList.Count Then
                        lastNo.Value = mySearchUserList.Count.ToString()
                        initialNo.Value = mySearchUserList.Count - (mySearchUserList.Count - 1 - (new_page_count - 1) * CInt(ddlMaxRecords.SelectedValue))
                    Else
                        lastNo.Value = (new_page_index + 1) * CInt(ddlMaxRecords.SelectedValue)
                        initialNo.Value = (new_page_index + 1) * CInt(ddlMaxRecords.SelectedValue) + 1 - CInt(ddlMaxRecords.SelectedValue)
                    End If
                End If

                ' For Prev and Next the index is used as passed, with the range already set by the
                ' button handler.
                dgUsers.CurrentPageIndex = currentindex
                dgUsers.DataSource = Session("searchUserList")
                dgUsers.DataBind()


                LbResultCount.Text = "   [ " + initialNo.Value + " - " + lastNo.Value + " " + StringConst.OF + " " + mySearchUserList.Count.ToString() + " ]"

                SetPrevNext()
                MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.log_detailed, [Global].DebugCode, StringConst.MID_SELECT_USER, function_Name & " End")
            End If
        Catch ex As Exception
            Try
                If Not (MyPSCMObj Is Nothing) Then
                    MyPSCMObj.Exception_Msg = "Default"
                    MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.log_error, [Global].DebugCode, StringConst.MID_SELECT_USER, function_Name & " Exception " & ex.Message)
                End If
            Catch exc As Exception
            End Try
        End Try
    End Sub 'SearchRecordPage

    ' Function to disable controls when search user list is Nothing or contains zero 
    Private Sub DisableControls()
        ' Disables and hides the page-size controls, the grid and both buttons, and leaves
        ' LbUserwith and LbResultCount as they are so the message still shows.
        LbMaxRecords.Enabled = False
        ddlMaxRecords.Enabled = False
        dgUsers.Enabled = False
        btnNext.Enabled = False
        btnPrev.Enabled = False
        LbMaxRecords.Visible = False
        ddlMaxRecords.Visible = False
        dgUsers.Visible = False
        btnNext.Visible = False
        btnPrev.Visible = False
    End Sub
End Class
