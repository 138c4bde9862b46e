<%@ Page AutoEventWireup="false" Inherits="PresenceWeb.ChangeStatus" %>
<%@ Register TagPrefix="pw" TagName="Header" Src="Header.ascx" %>
<%@ Register TagPrefix="pw" TagName="Menu" Src="Menu.ascx" %>
<%@ Register TagPrefix="pw" TagName="Footer" Src="Footer.ascx" %>
<!DOCTYPE html>
<html>
<head>
  <title><%= PresenceWeb.StringConst.CHANGE_STATUS_PAGE_TITLE %></title>
  <style>.marker { border: 0; width: 1em; color: white; }</style>
</head>
<body>
  <pw:Header id="Header1" runat="server" />
  <pw:Menu id="Menu1" runat="server" />
  <form id="frmChangeStatus" method="post" runat="server">
    <h3><%= PresenceWeb.StringConst.CHANGE_STATUS_HEADER %></h3>
    <table>
      <tr>
        <td><%= PresenceWeb.StringConst.CHOOSE_STATUS_STMT %></td>
        <td><asp:DropDownList id="ddlStatus" AutoPostBack="true" runat="server" /></td>
      </tr>
      <tr>
        <td colspan="2"><%= PresenceWeb.StringConst.ADDITIONAL_ATTR %></td>
      </tr>
      <tr>
        <td><input type="text" id="Emptydate" class="marker" value="*" readonly="readonly" runat="server" /><%= PresenceWeb.StringConst.EXPIRY_DATE %></td>
        <td>
          <asp:TextBox id="tbExpiryDayMonth" MaxLength="2" Columns="2" runat="server" /> /
          <asp:TextBox id="tbExpiryMonthDay" MaxLength="2" Columns="2" runat="server" /> /
          <asp:TextBox id="tbExpiryYear" MaxLength="4" Columns="4" runat="server" />
          <asp:Label id="lbDateFormat" runat="server" />
        </td>
      </tr>
      <tr>
        <td><input type="text" id="Emptytime" class="marker" value="*" readonly="readonly" runat="server" /><%= PresenceWeb.StringConst.EXPIRY_TIME %></td>
        <td>
          <asp:TextBox id="tbExpiryTimeHr" MaxLength="2" Columns="2" runat="server" /> :
          <asp:TextBox id="tbExpiryTimeMin" MaxLength="2" Columns="2" runat="server" />
          <%= PresenceWeb.StringConst.TIME_FORMAT %>
        </td>
      </tr>
      <tr>
        <td><input type="text" id="AlterNo" class="marker" value="*" readonly="readonly" runat="server" /><%= PresenceWeb.StringConst.ALTERNATE_NO %></td>
        <td><asp:TextBox id="tbAltenateNo" runat="server" /></td>
      </tr>
      <tr>
        <td><input type="text" id="Notes" class="marker" value="*" readonly="readonly" runat="server" /><%= PresenceWeb.StringConst.NOTES %></td>
        <td><textarea id="txtNotes" rows="3" cols="40" runat="server"></textarea></td>
      </tr>
      <tr>
        <td colspan="2"><%= PresenceWeb.StringConst.REQUIRED_FIELD %></td>
      </tr>
    </table>
    <input type="hidden" id="hvDateFormat" runat="server" />
    <input type="hidden" id="hvBExpiryDate" runat="server" />
    <input type="hidden" id="hvExpirytime" runat="server" />
    <input type="hidden" id="hvAlterNo" runat="server" />
    <input type="hidden" id="hvNotes1" runat="server" />
    <p><asp:Label id="LbSubmitError" ForeColor="Red" runat="server" /></p>
    <asp:Button id="btnSubmit" runat="server" />
  </form>
  <pw:Footer id="Footer1" runat="server" />
</body>
</html>
