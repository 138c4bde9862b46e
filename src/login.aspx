<%@ Page AutoEventWireup="false" Inherits="PresenceWeb.login" %>
<!DOCTYPE html>
<html>
<head>
  <title><%= PresenceWeb.StringConst.LOGIN_PAGE_TITLE %></title>
</head>
<body>
  <form id="frmLogin" method="post" runat="server">
    <h2><%= PresenceWeb.StringConst.PRESENCE_MGT %></h2>
    <h3><%= PresenceWeb.StringConst.HEADER_LOGIN %></h3>
    <table>
      <tr>
        <td><%= PresenceWeb.StringConst.USER_ID %></td>
        <td><asp:TextBox id="tbUserID" runat="server" /></td>
      </tr>
      <tr>
        <td><%= PresenceWeb.StringConst.PASSWORD %></td>
        <td><asp:TextBox id="tbPassword" TextMode="Password" runat="server" /></td>
      </tr>
      <tr>
        <td><%= PresenceWeb.StringConst.DOMAINNAME %></td>
        <td><asp:TextBox id="tbDomainName" list="domains" runat="server" />
          <datalist id="domains"><option value="<%= DomainStr1 %>"></option><option value="<%= DomainStr2 %>"></option></datalist></td>
      </tr>
      <tr>
        <td></td>
        <td><asp:Button id="btnSubmit" runat="server" /></td>
      </tr>
    </table>
    <asp:Label id="lbIvalid" ForeColor="Red" runat="server" />
  </form>
</body>
</html>
