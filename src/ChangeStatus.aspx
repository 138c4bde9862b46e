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
          <asp:Label id="lbReqExpiryDate" ForeColor="Red" runat="server" />
        </td>
      </tr>
      <tr>
        <td><input type="text" id="Emptytime" class="marker" value="*" readonly="readonly" runat="server" /><%= PresenceWeb.StringConst.EXPIRY_TIME %></td>
        <td>
          <asp:TextBox id="tbExpiryTimeHr" MaxLength="2" Columns="2" runat="server" /> :
          <asp:TextBox id="tbExpiryTimeMin" MaxLength="2" Columns="2" runat="server" />
          <%= PresenceWeb.StringConst.TIME_FORMAT %>
          <asp:Label id="lbReqExpiryTime" ForeColor="Red" runat="server" />
        </td>
      </tr>
      <tr>
        <td><input type="text" id="AlterNo" class="marker" value="*" readonly="readonly" runat="server" /><%= PresenceWeb.StringConst.ALTERNATE_NO %></td>
        <td><asp:TextBox id="tbAltenateNo" runat="server" />
          <asp:Label id="lbreqAlternateNo" ForeColor="Red" runat="server" /></td>
      </tr>
      <tr>
        <td><input type="text" id="Notes" class="marker" value="*" readonly="readonly" runat="server" /><%= PresenceWeb.StringConst.NOTES %></td>
        <td><textarea id="txtNotes" rows="3" cols="40" runat="server"></textarea>
          <asp:Label id="lbReqNotes" ForeColor="Red" runat="server" /></td>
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
    <asp:Button id="btnSubmit" OnClientClick="return checkRequired()" runat="server" />
  </form>
  <script type="text/javascript">
    // Each field with its mode (hidden field: N not used, O optional, R required), its label and its boxes.
    var requiredFields = [
      ["hvBExpiryDate", "lbReqExpiryDate", ["tbExpiryDayMonth", "tbExpiryMonthDay", "tbExpiryYear"]],
      ["hvExpirytime", "lbReqExpiryTime", ["tbExpiryTimeHr", "tbExpiryTimeMin"]],
      ["hvAlterNo", "lbreqAlternateNo", ["tbAltenateNo"]],
      ["hvNotes1", "lbReqNotes", ["txtNotes"]]];

    // Shows "Required" beside each required field left empty, and sends the form only when there is none.
    function checkRequired() {
      var complete = true;
      for (var i = 0; i < requiredFields.length; i++) {
        var empty = false;
        for (var j = 0; j < requiredFields[i][2].length; j++) {
          if (document.getElementById(requiredFields[i][2][j]).value == "") empty = true;
        }
        var missing = empty && document.getElementById(requiredFields[i][0]).value == "R";
        document.getElementById(requiredFields[i][1]).innerHTML = missing ? "<%= PresenceWeb.StringConst.VALREQ %>" : "";
        if (missing) complete = false;
      }
      return complete;
    }
  </script>
  <pw:Footer id="Footer1" runat="server" />
</body>
</html>
