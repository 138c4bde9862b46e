<%@ Control AutoEventWireup="false" Inherits="PresenceWeb.Header" %>
<div class="header"><h2><%= PresenceWeb.StringConst.PRESENCE_MGT %></h2></div>
