' Defines the code-behind for an ASP.NET Web Forms page that gathers an expiry date and time, an
' alternate number, notes and user, password and domain credentials. The controls themselves come
' from the page markup, and this class only declares fields for them and for PSCM client objects.
' Both Page_Init and Page_Load are run by the page lifecycle, and neither does any work yet.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports PSCM
Imports PSCMDefs

Public Class WebForm1
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Each WithEvents control field must keep the same name as its control ID in the markup,
    ''' because ASP.NET binds them by that ID.
    ''' </summary>
    Protected WithEvents tbExpiryDayMonth As System.Web.UI.WebControls.TextBox

    Protected WithEvents tbExpiryMonthDay As System.Web.UI.WebControls.TextBox
    Protected WithEvents tbExpiryYear As System.Web.UI.WebControls.TextBox
    Protected WithEvents lbDateFormat As System.Web.UI.WebControls.Label
    Protected WithEvents tbExpiryTime As System.Web.UI.WebControls.TextBox
    Protected WithEvents tbAltenateNo As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSubmit As System.Web.UI.WebControls.Button
    Private abc As PSCM.PSCMClientClass
    ''' <summary>
    ''' These hidden inputs post their Value back to the server with the form.
    ''' </summary>
    Protected WithEvents hvBExpiryDate As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hvExpirytime As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hvAlterNo As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents txtNotes As System.Web.UI.HtmlControls.HtmlTextArea
    Protected WithEvents hvNotes1 As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hvDateFormat As System.Web.UI.HtmlControls.HtmlInputHidden

    Protected WithEvents tbUserID As System.Web.UI.WebControls.TextBox
    Protected WithEvents tbPassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents tbDomainName As System.Web.UI.WebControls.TextBox
    Protected WithEvents lbIvalid As System.Web.UI.WebControls.Label
    Protected WithEvents UserValidator As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents domainValidator As System.Web.UI.HtmlControls.HtmlInputText


    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Page instances last for one request only, so these fields start empty on every postback.
    ''' </summary>
    Private MyPSCMObj As PSCMWebClientClass
    Private statuslist As PSCMStatusAttributeList
    ''' <summary>
    ''' Runs on each request, postbacks included, after Init.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub
End Class
