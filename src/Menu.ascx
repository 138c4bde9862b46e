<%@ Control AutoEventWireup="false" Inherits="PresenceWeb.Menu" %>
<div class="menu">
  <a id="lnkMyStatus" href="Status.aspx"><%= PresenceWeb.StringConst.MY_STATUS_CAPTION %></a> |
  <a id="lnkChangeStatus" href="ChangeStatus.aspx"><%= PresenceWeb.StringConst.CHANGE_STATUS_CAPTION %></a> |
  <a id="lnkFindStatus" href="FindPage.aspx"><%= PresenceWeb.StringConst.FIND_STATUS_CAPTION %></a> |
  <a id="lnkHelp" href="<%= PresenceWeb.Global.HelpPage %>"><%= PresenceWeb.StringConst.HELP %></a> |
  <a id="lnkLogout" href="logout.aspx"><%= PresenceWeb.StringConst.LOGOUT %></a>
</div>
