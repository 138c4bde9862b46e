<%@ Page AutoEventWireup="false" Inherits="PresenceWeb.Status" %>
<%@ Register TagPrefix="pw" TagName="Header" Src="Header.ascx" %>
<%@ Register TagPrefix="pw" TagName="Menu" Src="Menu.ascx" %>
<%@ Register TagPrefix="pw" TagName="Footer" Src="Footer.ascx" %>
<!DOCTYPE html>
<html>
<head>
  <title><%= PresenceWeb.StringConst.STATUS_PAGE_TITLE %></title>
</head>
<body>
  <pw:Header id="Header1" runat="server" />
  <pw:Menu id="Menu1" runat="server" />
  <form id="frmStatus" method="post" runat="server">
    <h3><img id="imgPage" alt="" runat="server" /> <asp:Label id="lbPage" runat="server" /></h3>
    <p><asp:Label id="LbUserName" runat="server" /></p>
    <table id="tableStatusInfo" runat="server">
      <tr>
        <td><%= PresenceWeb.StringConst.FULL_NAME %></td>
        <td><asp:Label id="LbFullname" runat="server" /></td>
      </tr>
      <tr>
        <td><%= PresenceWeb.StringConst.EXTENSION %></td>
        <td><asp:Label id="LbExtension" runat="server" /></td>
      </tr>
      <tr>
        <td><asp:Label id="LbStatusOf" runat="server" /></td>
        <td><asp:Label id="LbPresenceStatus" runat="server" /></td>
      </tr>
      <tr id="RowExpired" runat="server">
        <td colspan="2"><%= PresenceWeb.StringConst.EXPIRED %></td>
      </tr>
      <tr id="RowDnD" EnableViewState="false" runat="server">
        <td id="td1ofDND" runat="server"><asp:Label id="LbDNDCaption" runat="server" /></td>
        <td id="td2ofDND" runat="server"><asp:Label id="LbDND" runat="server" /></td>
      </tr>
      <tr id="RowAddAttr" EnableViewState="false" runat="server">
        <td colspan="2"><%= PresenceWeb.StringConst.ADDITIONAL_ATTR %></td>
      </tr>
      <tr id="RowExpiryDate" EnableViewState="false" runat="server">
        <td id="ColExpiryDate" runat="server"></td>
        <td><asp:Label id="LbExpiryDate" runat="server" /></td>
      </tr>
      <tr id="RowExpiryTime" EnableViewState="false" runat="server">
        <td colspan="2"><%= PresenceWeb.StringConst.EXPIRY_TIME %></td>
      </tr>
      <tr id="RowAlternateNo" EnableViewState="false" runat="server">
        <td><%= PresenceWeb.StringConst.ALTERNATE_NO %></td>
        <td><asp:Label id="LbAlternateNumber" runat="server" /></td>
      </tr>
      <tr id="RowNotes" EnableViewState="false" runat="server">
        <td><%= PresenceWeb.StringConst.NOTES %></td>
        <td><asp:Label id="LbNotes" runat="server" /></td>
      </tr>
      <tr id="RowCreated" EnableViewState="false" runat="server">
        <td><%= PresenceWeb.StringConst.CREATED %></td>
        <td><asp:Label id="LbCreatedTime" runat="server" /></td>
      </tr>
      <tr id="RefreshRow" runat="server">
        <td colspan="2"><asp:Button id="btnRefresh" runat="server" /></td>
      </tr>
    </table>
  </form>
  <pw:Footer id="Footer1" runat="server" />
</body>
</html>
