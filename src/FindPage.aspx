<%@ Page AutoEventWireup="false" Inherits="PresenceWeb.FindPage" %>
<%@ Register TagPrefix="pw" TagName="Header" Src="Header.ascx" %>
<%@ Register TagPrefix="pw" TagName="Menu" Src="Menu.ascx" %>
<%@ Register TagPrefix="pw" TagName="Footer" Src="Footer.ascx" %>
<!DOCTYPE html>
<html>
<head>
  <title><%= PresenceWeb.StringConst.FIND_STATUS_PAGE_TITLE %></title>
</head>
<body>
  <pw:Header id="ucHeader" runat="server" />
  <pw:Menu id="ucMenu" runat="server" />
  <!-- The fields and buttons belong to the plain form frmSearch below (HTML form attribute), so a
       click posts to SearchResults.aspx without this page's __VIEWSTATE: SearchResults then runs
       its first load. Each button names itself in Currentbtn. -->
  <form id="frmFind" method="post" runat="server">
    <h3><%= PresenceWeb.StringConst.FIND_STATUS_HEADER %></h3>
    <table>
      <tr>
        <td><%= PresenceWeb.StringConst.FIND_BY %><%= PresenceWeb.StringConst.SEARCH_DIRECTORY_NO %></td>
        <td><asp:TextBox id="tbDirectoryNo" form="frmSearch" runat="server" /></td>
        <td><input type="submit" id="btnDirectoryNo" name="btnDirectoryNo" value="<%= PresenceWeb.StringConst.FIND %>" form="frmSearch" onclick="setCurrentbtn(this)" /></td>
      </tr>
      <tr>
        <td><%= PresenceWeb.StringConst.FIND_BY %><%= PresenceWeb.StringConst.FIRST_NAME %></td>
        <td><input type="text" id="tbContactFN" name="tbContactFN" form="frmSearch" /></td>
        <td></td>
      </tr>
      <tr>
        <td><%= PresenceWeb.StringConst.LAST_NAME %></td>
        <td><input type="text" id="tbContactLN" name="tbContactLN" form="frmSearch" /></td>
        <td><input type="submit" id="btnContactName" name="btnContactName" value="<%= PresenceWeb.StringConst.FIND %>" form="frmSearch" onclick="setCurrentbtn(this)" /></td>
      </tr>
      <tr>
        <td><%= PresenceWeb.StringConst.FIND_BY %><%= PresenceWeb.StringConst.SEARCH_STATUS %></td>
        <td><select id="ddlStatus" form="frmSearch" runat="server"></select></td>
        <td><input type="submit" id="btnStatus" name="btnStatus" value="<%= PresenceWeb.StringConst.FIND %>" form="frmSearch" onclick="setCurrentbtn(this)" /></td>
      </tr>
      <tr>
        <td><%= PresenceWeb.StringConst.FIND_BY %><%= PresenceWeb.StringConst.SEARCH_USER_HEADER %></td>
        <td><asp:TextBox id="tbUser" form="frmSearch" runat="server" /></td>
        <td><input type="submit" id="btnUser" name="btnUser" value="<%= PresenceWeb.StringConst.FIND %>" form="frmSearch" onclick="setCurrentbtn(this)" /></td>
      </tr>
      <tr>
        <td><%= PresenceWeb.StringConst.MAX_RECORDS %></td>
        <td>
          <select id="ddlMaxRecords" form="frmSearch" runat="server">
            <option>5</option>
            <option>10</option>
            <option>20</option>
          </select>
        </td>
        <td></td>
      </tr>
    </table>
  </form>
  <form id="frmSearch" method="post" action="SearchResults.aspx">
    <input type="hidden" id="Currentbtn" name="Currentbtn" value="" />
  </form>
  <script type="text/javascript">
    function setCurrentbtn(button) { document.getElementById("Currentbtn").value = button.name; }
  </script>
  <pw:Footer id="ucFooter" runat="server" />
</body>
</html>
