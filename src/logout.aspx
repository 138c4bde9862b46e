<%@ Page AutoEventWireup="false" Inherits="PresenceWeb.logout" %>
<!DOCTYPE html>
<html>
<head>
  <title><%= PresenceWeb.StringConst.LOGOUT_PAGE_TITLE %></title>
</head>
<body>
  <p><%= PresenceWeb.StringConst.LOGOUT_THANKS %></p>
</body>
</html>
