Imports System.Web.UI.WebControls

''' <summary>
''' Shows the results of a contact search in a paged grid. On the first request it checks the
''' session and sign-in state, and it may end by transferring to the logout or login page. Otherwise
''' it reads the posted Currentbtn value to pick one of four searches (directory number, status,
''' contact name or user logon). Each search runs through the client object held in Application
''' state, using the session's contactRef. A non-empty result is bound to the grid and kept in
''' Session("searchList"). Later Prev, Next and page-size postbacks adjust the hidden first and last
''' record numbers and call SearchRecordPage, which rebinds that list, redraws the count label and
''' calls SetPrevNext to show or hide the buttons.
''' </summary>
Public Class SearchResult
    Inherits System.Web.UI.Page

    'Global variables

    Private MyPSCMObj As PSCMWebClientClass

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Its headers are set in code for columns 1 to 5, and it is always rebound from
    ''' Session("searchList") rather than from a new search.
    ''' </summary>
    Protected WithEvents dgSearchResult As System.Web.UI.WebControls.DataGrid
    Protected WithEvents btnPrev As System.Web.UI.WebControls.Button
    Protected WithEvents btnNext As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Its selected value is the page size that every piece of record-number arithmetic on this
    ''' page uses.
    ''' </summary>
    Protected WithEvents ddlMaxRecords As System.Web.UI.WebControls.DropDownList
    Protected WithEvents LbSearchBy As System.Web.UI.WebControls.Label
    Protected WithEvents LbMaxRecords As System.Web.UI.WebControls.Label
    Protected WithEvents lbResultFound As System.Web.UI.WebControls.Label
    Protected WithEvents LbResultCount As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Holds the 1-based number of the first record shown, and keeps it across postbacks as a form
    ''' value.
    ''' </summary>
    Protected WithEvents initialNo As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Holds the 1-based number of the last record shown, so Prev and Next can step from the
    ''' current range.
    ''' </summary>
    Protected WithEvents lastNo As System.Web.UI.HtmlControls.HtmlInputHidden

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
    ''' Does its work only on the first request, and postbacks rely on the click and selection
    ''' handlers alone. The login checks only set DoLogout and IsLogin, and the Finally block acts
    ''' on them whether or not an exception was raised.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Dim myLists As PSCMSearchContactList
        Dim nextIndex As Integer
        Dim prevIndex As Integer
        Dim DoLogout As Boolean
        Dim AllSearch As Boolean
        Dim IsLogin As Boolean

        If Not IsPostBack Then
            ' The page is assumed signed in until the session checks below say otherwise.
            IsLogin = True
            DoLogout = False
            Try
                AllSearch = False
                [Global].HelpPage = StringConst.HELP_SEARCH_RESULTS


                ' Clearing the cached list first means that a search returning nothing leaves no
                ' old list for later postbacks to page through.
                If Not (Session("searchList") Is Nothing) Then
                    Session("searchList") = Nothing
                End If

                ' If Application holds no client object, the LogWrite below throws, and the Catch
                ' block finds MyPSCMObj Nothing and only rethrows.
                MyPSCMObj = CType(Application("PSCMobj"), PSCMWebClientClass)
                ' Each stage sets a new DebugCode, so the error log in the Catch block carries the
                ' code of the last stage reached.
                [Global].DebugCode = 351
                MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.DebugFine, [Global].DebugCode, StringConst.MID_SEARCH_RESULT, "SearchResults.Page_Load Start")

                ' In Forms mode, compared without regard to case, an empty session user name sends
                ' an unauthenticated request to login but an authenticated one to logout. In any
                ' other mode, or when AuthMode is unset, an empty user name always means logout,
                ' and a non-empty one keeps IsLogin True.
                If Not (Application("AuthMode") Is Nothing) And String.Compare(CType(Application("AuthMode"), String), "Forms", True) = 0 Then
                    If (Session.Item("userName") = "" And (User.Identity.IsAuthenticated = False)) Then
                        IsLogin = False
                        DoLogout = False
                        MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.DebugWarn, [Global].DebugCode, StringConst.MID_SEARCH_RESULT, "SearchResult.Page_Load: Session.Item(userName)=Nothing, IsAuthenticated=False, IsLogin=False, AuthMode=" & CType(Application("AuthMode"), String))
                    ElseIf (Session.Item("userName") = "" And (User.Identity.IsAuthenticated = True)) Then
                        IsLogin = False
                        DoLogout = True
                        MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.DebugWarn, [Global].DebugCode, StringConst.MID_SEARCH_RESULT, "SearchResult.Page_Load: Session.Item(userName)=Nothing, IsAuthenticated=True, AuthUser=" & User.Identity.Name & ", DoLogout=True, AuthMode=" & CType(Application("AuthMode"), String))
                    End If
                Else
                    'Session expired
                    If (Session.Item("userName") = "") Then
                        IsLogin = False
                        DoLogout = True
                        MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.DebugWarn, [Global].DebugCode, StringConst.MID_SEARCH_RESULT, "SearchResult.Page_Load: Session.Item(userName)=Nothing, IsAuthenticated=True, AuthUser=" & User.Identity.Name & ", DoLogout=True, AuthMode=" & CType(Application("AuthMode"), String))
                    End If
                End If

                If IsLogin Then
                    ' Session.Add replaces any existing value for the key, so every new search
                    ' resets these values. searchField "0" marks that no search branch has run
                    ' until one below overwrites it.
                    Session.Add("SearchOldPageSize", ddlMaxRecords.SelectedValue)
                    Session.Add("searchField", "0")
                    Session.Add("searchValue", Nothing)
                    Session.Add("nextIndex", 0)
                    Session.Add("prevIndex", 0)

                    ' Both values are 0 here because they were just added as 0, and they are
                    ' written back unchanged further down.
                    nextIndex = CType(Session.Item("nextIndex"), Integer)
                    prevIndex = CType(Session.Item("prevIndex"), Integer)

                    [Global].DebugCode = 352
                    LbResultCount.Text = ""

                    ' An unrecognised Currentbtn runs no branch, so myLists stays Nothing and
                    ' searchField stays "0".
                    If Request.Form.Item("Currentbtn") = "btnDirectoryNo" Then
                        'Search by DirectoryNo 
                        [Global].DebugCode = 353

                        ' An empty value only sets AllSearch, which changes the label, and the
                        ' empty value is still passed to the search.
                        If Request.Form.Item("tbDirectoryNo") = "" Then
                            AllSearch = True
                        End If


                        MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.DebugInfo, [Global].DebugCode, StringConst.MID_SEARCH_RESULT, "SearchResults.Page_Load  Search by DirectoryNo=" & Request.Form.Item("tbDirectoryNo"))

                        Session.Item("searchField") = "DirectoryNo"
                        Session.Item("searchValue") = Request.Form.Item("tbDirectoryNo")


                        'call search 
                        myLists = MyPSCMObj.SearchByDNStart(CType(Session.Item("contactRef"), String), CType(Session.Item("searchValue"), String))
                    ElseIf Request.Form.Item("Currentbtn") = "btnStatus" Then
                        'Search by Status
                        [Global].DebugCode = 354
                        If Request.Form.Item("ddlStatus") = "" Then
                            AllSearch = True
                        End If


                        MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.DebugDetail, [Global].DebugCode, StringConst.MID_SEARCH_RESULT, "SearchResults.Page_Load  Search by Status=" & Request.Form.Item("ddlStatus"))

                        Session.Item("searchField") = "Status"
                        Session.Item("searchValue") = Request.Form.Item("ddlStatus")


                        'call search 
                        myLists = MyPSCMObj.SearchByStatusStart(CType(Session.Item("contactRef"), String), CType(Session.Item("searchValue"), String))
                    ElseIf Request.Form.Item("Currentbtn") = "btnContactName" Then
                        'Search by ContactName
                        [Global].DebugCode = 355

                        ' This counts as a search for all contacts only when both name fields are
                        ' empty.
                        If Request.Form.Item("tbContactFN") = "" And Request.Form.Item("tbContactLN") = "" Then
                            AllSearch = True
                        End If

                        MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.DebugDetail, [Global].DebugCode, StringConst.MID_SEARCH_RESULT, "SearchResults.Page_Load  Search by first and lastname. First Name=" & Request.Form.Item("tbContactFN") & " Lastname" & Request.Form.Item("tbContactLN"))

                        ' The name search fills searchValueFN and searchValueLN and leaves
                        ' searchValue Nothing, which is how the label logic below tells this
                        ' search from the others.
                        Session.Item("searchField") = "ContactName"
                        Session.Item("searchValueFN") = Request.Form.Item("tbContactFN")
                        Session.Item("searchValueLN") = Request.Form.Item("tbContactLN")


                        'call search 
                        myLists = MyPSCMObj.SearchByNameStart(CType(Session.Item("contactRef"), String), CType(Session.Item("searchValueFN"), String), CType(Session.Item("searchValueLN"), String))
                    ElseIf Request.Form.Item("Currentbtn") = "btnUser" Then
                        'Search by user logon
                        [Global].DebugCode = 356
                        If Request.Form.Item("tbUser") = "" Then
                            AllSearch = True
                        End If


                        MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.DebugDetail, [Global].DebugCode, StringConst.MID_SEARCH_RESULT, "SearchResults.Page_Load  Search by User=" & Request.Form.Item("tbUser"))

                        Session.Item("searchField") = "User"
                        Session.Item("searchValue") = Request.Form.Item("tbUser")

                        'call search 
                        myLists = MyPSCMObj.SearchByUserStart(CType(Session.Item("contactRef"), String), CType(Session.Item("searchValue"), String))

                    End If

                    LbMaxRecords.Text = StringConst.MAX_RECORDS & " "

                    ' The checks run in order: no recognised search, then an all-records search,
                    ' then a name search, then a single value.
                    If Session("searchField") = "0" Then
                        [Global].DebugCode = 357
                        LbSearchBy.Text = StringConst.WRONG_PARAM
                        LbMaxRecords.Visible = False
                        ddlMaxRecords.Visible = False
                    ElseIf AllSearch = True Then
                        LbSearchBy.Text = StringConst.SEARCH_ALL
                    ElseIf Session("searchValue") Is Nothing Then
                        ' The posted text is HTML-encoded so that any markup in it is shown
                        ' literally inside the label.
                        LbSearchBy.Text = StringConst.SEARCH_BY + " """ + Server.HtmlEncode(CType(Session("searchValueFN"), String)) + " " + Server.HtmlEncode(CType(Session("searchValueLN"), String)) + """"
                    Else
                        LbSearchBy.Text = StringConst.SEARCH_BY + " """ + Server.HtmlEncode(CType(Session("searchValue"), String)) + """"
                    End If

                    [Global].DebugCode = 358

                    Session.Item("nextIndex") = nextIndex
                    Session.Item("prevIndex") = prevIndex

                    ' myLists is Nothing when no branch ran, and both that case and an empty list
                    ' fall through to SetControls.
                    If Not myLists Is Nothing Then

                        If myLists.Count > 0 Then

                            dgSearchResult.Columns(1).HeaderText = StringConst.SEARCH_FIRST_NAME_HEADER
                            dgSearchResult.Columns(2).HeaderText = StringConst.SEARCH_LAST_NAME_HEADER
                            dgSearchResult.Columns(3).HeaderText = StringConst.SEARCH_USER_HEADER
                            dgSearchResult.Columns(4).HeaderText = StringConst.SEARCH_DIRECTORY_NO
                            dgSearchResult.Columns(5).HeaderText = StringConst.SEARCH_STATUS

                            ' CInt throws if the posted page size is missing or not numeric. The
                            ' dropdown is then set to the item whose text and value equal the
                            ' posted value, so the later paging handlers read the same size.
                            dgSearchResult.PageSize = CInt(Request.Form.Item("ddlMaxRecords"))
                            ddlMaxRecords.SelectedIndex = ddlMaxRecords.Items.IndexOf(New ListItem(Request.Form.Item("ddlMaxRecords")))

                            dgSearchResult.DataSource = myLists
                            ' The list is cached only when it has records, and this cache is what
                            ' SearchRecordPage and the Prev and Next handlers read.
                            Session.Add("searchList", myLists)
                            dgSearchResult.DataBind()
                            ' With 23 records and a page size of 10, lastNo becomes 10 and the
                            ' label reads "[ 1 - 10 of 23 ]". With 7 records, lastNo becomes 7.
                            initialNo.Value = 1
                            'SET in label
                            If myLists.Count > CInt(ddlMaxRecords.SelectedItem.Text) Then
                                lastNo.Value = ddlMaxRecords.SelectedItem.Text
                            Else
                                lastNo.Value = myLists.Count.ToString
                            End If

                            LbResultCount.Text = "   [ " & initialNo.Value & " - " & lastNo.Value & " " & StringConst.OF & " " & myLists.Count.ToString & " ]"
                        Else
                            SetControls()
                        End If
                    Else

                        SetControls()
                    End If

                    ' This runs on every signed-in path, so the buttons match the grid whether or
                    ' not results were bound.
                    SetPrevNext()
                End If
                MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.DebugFine, [Global].DebugCode, StringConst.MID_SEARCH_RESULT, "SearchResults.Page_Load  End")

            Catch ex As Exception
                ' Logging is wrapped in its own Try so that a logging failure cannot replace the
                ' original exception, which the bare Throw then rethrows.
                Try
                    If Not MyPSCMObj Is Nothing Then
                        MyPSCMObj.Exception_Msg = "SearchResults"
                        MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.DebugError, [Global].DebugCode, StringConst.MID_SEARCH_RESULT, "SearchResults.Page_Load Exception " & ex.Message)
                    End If
                Catch
                End Try
                Throw
            Finally

                ' Logout takes precedence over login, and neither transfer happens while IsLogin
                ' is still True.
                If DoLogout Then
                    Server.Transfer("logout.aspx")
                Else
                    If IsLogin = False Then
                        Server.Transfer("login.aspx")
                    End If
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The buttons are hidden as well as disabled. For example, with 3 pages, index 0 shows only
    ''' Next, index 2 shows only Prev, and index 1 shows both.
    ''' </summary>
    Private Sub SetPrevNext()
        Try
            If dgSearchResult.PageCount = 1 Or dgSearchResult.PageCount = 0 Then
                btnPrev.Enabled = False
                btnPrev.Visible = False
                btnNext.Enabled = False
                btnNext.Visible = False
            ElseIf dgSearchResult.PageCount > 1 And dgSearchResult.CurrentPageIndex = 0 Then
                btnPrev.Enabled = False
                btnPrev.Visible = False
                btnNext.Enabled = True
                btnNext.Visible = True

            ElseIf dgSearchResult.PageCount = (dgSearchResult.CurrentPageIndex + 1) And dgSearchResult.PageCount > 1 Then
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

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Used when a search returns Nothing or an empty list, to hide the grid and page-size controls
    ''' and show the result message instead.
    ''' </summary>
    Private Sub SetControls()

        dgSearchResult.Visible = False
        LbMaxRecords.Visible = False
        ddlMaxRecords.Visible = False
        lbResultFound.Visible = True
        lbResultFound.Text = StringConst.Result_Found
    End Sub

    ''' <summary>
    ''' Works out the previous range before moving the grid. SearchRecordPage receives an index
    ''' different from CurrentPageIndex, so it keeps these values instead of recomputing them.
    ''' </summary>
    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrev.Click

        Try

            Dim myLists As PSCMSearchContactList

            myLists = CType(Session.Item("searchList"), PSCMSearchContactList)
            ' The first record number is clamped so that it never drops below 1.
            If (CInt(initialNo.Value) - CInt(ddlMaxRecords.SelectedValue)) <= 1 Then
                initialNo.Value = 1
            Else
                initialNo.Value = CInt(initialNo.Value) - CInt(ddlMaxRecords.SelectedValue)
            End If
            ' On the last page, lastNo equals the total and that page may be short, so only its
            ' real length is subtracted. For example, with 23 records, a page size of 10 and 3
            ' pages, 23 - (23 - 20) gives 20, for a range of 11–20. Otherwise a full page is
            ' subtracted.
            If myLists.Count() = lastNo.Value Then
                lastNo.Value = CInt(lastNo.Value) - (myLists.Count() - (CInt(ddlMaxRecords.SelectedValue) * (dgSearchResult.PageCount - 1)))
            Else
                lastNo.Value = CInt(lastNo.Value) - CInt(ddlMaxRecords.SelectedValue)
            End If

            SearchRecordPage(dgSearchResult.CurrentPageIndex - 1)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Moves the range forward one page, capping lastNo at the total. For example, from 11–20 of 23
    ''' with a page size of 10, 20 + 10 = 30 ≥ 23 gives 21–23.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try
            Dim myLists As PSCMSearchContactList
            myLists = CType(Session.Item("searchList"), PSCMSearchContactList)
            If (CInt(lastNo.Value) + CInt(ddlMaxRecords.SelectedValue)) >= myLists.Count Then
                lastNo.Value = myLists.Count.ToString()
            Else
                lastNo.Value = CInt(lastNo.Value) + CInt(ddlMaxRecords.SelectedValue)
            End If

            initialNo.Value = CInt(initialNo.Value) + CInt(ddlMaxRecords.SelectedValue)

            SearchRecordPage(dgSearchResult.CurrentPageIndex + 1)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The previous PageSize is saved before it changes, because SearchRecordPage needs the old
    ''' size to find the first record shown. Passing the unchanged CurrentPageIndex makes
    ''' SearchRecordPage recompute the page and record numbers.
    ''' </summary>
    Private Sub ddlMaxRecords_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlMaxRecords.SelectedIndexChanged

        Try
            Session.Item("SearchOldPageSize") = dgSearchResult.PageSize
            dgSearchResult.PageSize = CType(ddlMaxRecords.SelectedValue, Integer)
            SearchRecordPage(dgSearchResult.CurrentPageIndex)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Does nothing without a cached list. It reloads the client object because Page_Load assigns
    ''' MyPSCMObj only on the first request.
    ''' </summary>
    Private Sub SearchRecordPage(ByVal currentindex As Integer)
        Try
            Dim myLists As PSCMSearchContactList
            Dim readPages As Integer 'Stores the total pages left to be read
            Dim pageStart As Integer 'Stores the initial reading page
            Dim pageCurrent As Integer 'stores the current read page

            If Not (Session.Item("searchList") Is Nothing) Then
                MyPSCMObj = CType(Application.Item("PSCMobj"), PSCMWebClientClass)

                myLists = CType(Session.Item("searchList"), PSCMSearchContactList)


                ' Recalculation happens only for a page-size change, since Prev and Next pass a
                ' different index and have already set the record numbers.
                If Me.dgSearchResult.CurrentPageIndex = currentindex Then

                    'Gets the total pages left to read
                    readPages = CType(myLists.Count / (CInt(Me.ddlMaxRecords.SelectedValue)), Integer)

                    ' CType rounds count/size to the nearest integer, and the count is raised by
                    ' one when records remain beyond it, which yields the number of pages. For
                    ' example, 21 records with a page size of 5 gives 4.2, rounded to 4, and 21 -
                    ' 20 > 0 makes it 5.
                    If (myLists.Count - (readPages * CInt(Me.ddlMaxRecords.SelectedValue))) > 0 Then
                        readPages += 1
                    End If

                    'Gets the initial record reading from the list
                    pageStart = CType(Session.Item("SearchOldPageSize"), Integer) * currentindex + 1

                    'Gets the current initial page reading
                    currentindex = CType(pageStart / CInt(Me.ddlMaxRecords.SelectedValue), Integer)

                    ' currentindex becomes the new-size page that holds pageStart, lowered by one
                    ' when that page would start past pageStart. With an old size of 10 at index
                    ' 2, pageStart is 21: a new size of 5 gives 4 (records 21–25), and a new size
                    ' of 20 gives 1. With pageStart 11 and a new size of 20, 0.55 rounds to 1, and
                    ' 20 - 11 ≥ 0 lowers it to 0.
                    If (((currentindex * CInt(Me.ddlMaxRecords.SelectedValue)) - pageStart) >= 0) Then
                        currentindex -= 1
                    End If

                    pageCurrent = currentindex

                    ' On the last page the range ends at the total and starts at 1 + (readPages -
                    ' 1) × size, so 23 records at a size of 5 gives 21–23. On other pages a full
                    ' range is used, so pageCurrent 1 at a size of 5 gives 6–10.
                    If (pageCurrent + 1) * CInt(Me.ddlMaxRecords.SelectedValue) >= myLists.Count Then
                        Me.lastNo.Value = myLists.Count.ToString()
                        Me.initialNo.Value = myLists.Count - (myLists.Count - 1 - (readPages - 1) * CInt(Me.ddlMaxRecords.SelectedValue))
                    Else
                        Me.lastNo.Value = ((pageCurrent + 1) * CInt(Me.ddlMaxRecords.SelectedValue))
                        Me.initialNo.Value = ((pageCurrent + 1) * CInt(Me.ddlMaxRecords.SelectedValue)) + 1 - CInt(Me.ddlMaxRecords.SelectedValue)
                    End If

                End If

                ' The grid is always rebound from the cached list, so paging never repeats the
                ' search.
                Me.dgSearchResult.CurrentPageIndex = currentindex
                Me.dgSearchResult.DataSource = Session.Item("searchList")

                Me.dgSearchResult.DataBind()
                ' Uses the same "[ first - last of total ]" format as the first load.
                LbResultCount.Text = "   [ " & initialNo.Value & " - " & lastNo.Value & " " & StringConst.OF & " " & myLists.Count.ToString & " ]"
                SetPrevNext()

                MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.DebugInfo, [Global].DebugCode, StringConst.MID_SEARCH_RESULT, "SearchResults.AddSearchRecords End")
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
