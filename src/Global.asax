<%@ Application Inherits="PresenceWeb.Global" %>
