Imports System.Runtime.InteropServices
Imports System.Web.Security
Imports System.Security.Principal

Public Class logout
    Inherits System.Web.UI.Page

    Dim MyPSCMObj As PSCMWebClientClass
    Private Const INTERNET_OPTION_END_BROWSER_SESSION = 42

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            If Not Application.Item("AuthMode") Is Nothing And _
              String.Compare(Application.Item("AuthMode"), "Forms", True) = 0 Then
                FormsAuthentication.SignOut()
                Session.Item("userName") = ""
                Session.Abandon()
                Server.Transfer("login.aspx")
            Else
                Session.Item("userName") = ""
                Session.Abandon()
            End If
        End If
    End Sub
    Private Function DropAuthentication() As Integer
        Try
            DropAuthentication = InternetSetOption(0, INTERNET_OPTION_END_BROWSER_SESSION, 0, 0)
        Catch ex As Exception
            MyPSCMObj.LogWrite(PSCM.PSCMLogLevels.pscmLogLowLevelError, 22222, "Z", ex.ToString)
        End Try
    End Function
    Private Declare Function InternetSetOption Lib "wininet.dll" Alias "InternetSetOptionA" (ByVal hInternet As Long, ByVal lOption As Long, ByRef sBuffer As Long, ByVal lBufferLength As Long) As Integer
End Class
