<%@ Control AutoEventWireup="false" Inherits="PresenceWeb.Footer" %>
<div class="footer"><%= PresenceWeb.StringConst.COPY_WRITE %><%= PresenceWeb.StringConst.RIGHTS_RESERVED %></div>
