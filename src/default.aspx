<%@ Page AutoEventWireup="false" Inherits="PresenceWeb.SelectUser" %>
<%@ Register TagPrefix="pw" TagName="Header" Src="Header.ascx" %>
<%@ Register TagPrefix="pw" TagName="Menu" Src="Menu.ascx" %>
<%@ Register TagPrefix="pw" TagName="Footer" Src="Footer.ascx" %>
<!DOCTYPE html>
<html>
<head>
  <title><%= PresenceWeb.StringConst.DEFAULT_PAGE_TITLE %></title>
  <script>
    function chooseContact(contactRef) {
      var form = document.getElementById("frmChoose");
      form.hvCRef.value = contactRef;
      form.submit();
      return false;
    }
  </script>
</head>
<body>
  <pw:Header id="Header1" runat="server" />
  <pw:Menu id="Menu1" runat="server" />
  <form id="frmSelectUser" method="post" runat="server">
    <h3><%= PresenceWeb.StringConst.CONTACT_SELECT %></h3>
    <p><asp:Label id="LbUserwith" runat="server" /></p>
    <p>
      <asp:Label id="LbMaxRecords" runat="server" />
      <asp:DropDownList id="ddlMaxRecords" AutoPostBack="true" runat="server">
        <asp:ListItem>5</asp:ListItem>
        <asp:ListItem>10</asp:ListItem>
        <asp:ListItem>20</asp:ListItem>
      </asp:DropDownList>
    </p>
    <asp:DataGrid id="dgUsers" AutoGenerateColumns="false" AllowPaging="true" PageSize="5" runat="server">
      <PagerStyle Visible="false" />
      <Columns>
        <asp:TemplateColumn>
          <ItemTemplate><img src="<%# Eval("StatusImage") %>" alt="" /></ItemTemplate>
        </asp:TemplateColumn>
        <asp:TemplateColumn>
          <ItemTemplate><a href="#" onclick="return chooseContact('<%# Eval("ContactRef") %>');"><%# System.Web.HttpUtility.HtmlEncode(Eval("Contactfirstname")) %></a></ItemTemplate>
        </asp:TemplateColumn>
        <asp:TemplateColumn>
          <ItemTemplate><%# System.Web.HttpUtility.HtmlEncode(Eval("Contactlastname")) %></ItemTemplate>
        </asp:TemplateColumn>
        <asp:TemplateColumn>
          <ItemTemplate><%# System.Web.HttpUtility.HtmlEncode(Eval("ContactDN")) %></ItemTemplate>
        </asp:TemplateColumn>
        <asp:TemplateColumn>
          <ItemTemplate><%# System.Web.HttpUtility.HtmlEncode(Eval("ContactStatus")) %></ItemTemplate>
        </asp:TemplateColumn>
      </Columns>
    </asp:DataGrid>
    <p>
      <asp:Button id="btnPrev" Text="Prev" runat="server" />
      <asp:Label id="LbResultCount" runat="server" />
      <asp:Button id="btnNext" Text="Next" runat="server" />
    </p>
    <input type="hidden" id="initialNo" runat="server" />
    <input type="hidden" id="lastNo" runat="server" />
  </form>
  <form id="frmChoose" method="post" action="Status.aspx">
    <input type="hidden" name="hvCRef" />
  </form>
  <pw:Footer id="Footer1" runat="server" />
</body>
</html>
