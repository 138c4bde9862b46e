Imports PSCM

''' <summary>
''' Shows a heading for the last server error. The heading is empty when that error has no inner
''' exception.
''' </summary>
Public Class EMessage
    Inherits System.Web.UI.Page
    ' Displays Error message
    Protected errHeading As System.Web.UI.HtmlControls.HtmlGenericControl
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lex As Exception = Server.GetLastError()

        If Not lex Is Nothing Then
            Dim errMessage As String = ""
            If Not lex.InnerException Is Nothing Then
                MyPSCMobj = CType(Application("PSCMobj"), PSCMWebClientClass)
                ' The page name comes from the shared object, for example "FindPage" as set by
                ' FindPage before it rethrows.
                errMessage = String.Format(StringConst.ERROR_ON_PAGE + " {0}", MyPSCMobj.Exception_Msg)
            End If
            errHeading.InnerHtml = errMessage
        End If
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object
    Private MyPSCMobj As PSCMWebClientClass

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

End Class
