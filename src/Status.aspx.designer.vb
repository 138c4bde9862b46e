Option Strict On
Option Explicit On


Partial Public Class Status

    '''<summary>
    '''lbPage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbPage As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LbUserName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LbUserName As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LbFullname control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LbFullname As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LbExtension control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LbExtension As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LbPresenceStatus control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LbPresenceStatus As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LbCreatedTime control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LbCreatedTime As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LbExpiryDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LbExpiryDate As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LbExpiryTime control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LbExpiryTime As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LbAlternateNumber control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LbAlternateNumber As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LbNotes control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LbNotes As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''imgPage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents imgPage As Global.System.Web.UI.HtmlControls.HtmlImage

    '''<summary>
    '''LbStatusOf control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LbStatusOf As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''td1ofDND control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents td1ofDND As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''td2ofDND control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents td2ofDND As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''LbDNDCaption control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LbDNDCaption As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LbDND control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LbDND As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''td3ofDND control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents td3ofDND As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''RowAddAttr control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents RowAddAttr As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''RowCreated control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents RowCreated As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''RowDnD control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents RowDnD As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''RowExpiryDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents RowExpiryDate As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''RowExpiryTime control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents RowExpiryTime As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''RowAlternateNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents RowAlternateNo As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''RowNotes control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents RowNotes As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''tableStatusInfo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tableStatusInfo As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''RowExpired control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents RowExpired As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''btnRefresh control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnRefresh As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''RefreshRow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents RefreshRow As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''StatusImage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents StatusImage As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''ColExpiryDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ColExpiryDate As Global.System.Web.UI.HtmlControls.HtmlTableCell
End Class
