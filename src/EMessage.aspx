<%@ Page AutoEventWireup="false" Inherits="PresenceWeb.EMessage" %>
<%@ Register TagPrefix="pw" TagName="Header" Src="Header.ascx" %>
<%@ Register TagPrefix="pw" TagName="Menu" Src="Menu.ascx" %>
<%@ Register TagPrefix="pw" TagName="Footer" Src="Footer.ascx" %>
<!DOCTYPE html>
<html>
<head>
  <title><%= PresenceWeb.StringConst.EMESSAGE_PAGE_TITLE %></title>
</head>
<body>
  <pw:Header id="Header1" runat="server" />
  <pw:Menu id="Menu1" runat="server" />
  <h3><%= PresenceWeb.StringConst.ERROR_MSG %></h3>
  <h4 id="errHeading" runat="server"></h4>
  <pw:Footer id="Footer1" runat="server" />
</body>
</html>
