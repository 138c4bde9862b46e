<%@ Page AutoEventWireup="false" Inherits="PresenceWeb.SearchResult" %>
<%@ Register TagPrefix="pw" TagName="Header" Src="Header.ascx" %>
<%@ Register TagPrefix="pw" TagName="Menu" Src="Menu.ascx" %>
<%@ Register TagPrefix="pw" TagName="Footer" Src="Footer.ascx" %>
<!DOCTYPE html>
<html>
<head>
  <title><%= PresenceWeb.StringConst.SEARCH_RESULT_PAGE_TITLE %></title>
</head>
<body>
  <pw:Header id="ucHeader" runat="server" />
  <pw:Menu id="ucMenu" runat="server" />
  <form id="frmSearchResult" method="post" runat="server">
    <h3><%= PresenceWeb.StringConst.SEARCH_LIST %></h3>
    <p>
      <asp:Label id="LbSearchBy" runat="server" />
      <asp:Label id="LbMaxRecords" runat="server" />
      <asp:DropDownList id="ddlMaxRecords" AutoPostBack="True" runat="server">
        <asp:ListItem>5</asp:ListItem>
        <asp:ListItem>10</asp:ListItem>
        <asp:ListItem>20</asp:ListItem>
      </asp:DropDownList>
      <asp:Label id="LbResultCount" runat="server" />
    </p>
    <asp:DataGrid id="dgSearchResult" AutoGenerateColumns="False" AllowPaging="True" runat="server">
      <PagerStyle Visible="False" />
      <Columns>
        <asp:TemplateColumn>
          <ItemTemplate><img src='<%# Eval("StatusImage") %>' alt="" /></ItemTemplate>
        </asp:TemplateColumn>
        <asp:TemplateColumn>
          <ItemTemplate><a href="Status.aspx?cRef=<%# System.Web.HttpUtility.HtmlEncode(Eval("ContactRef")) %>"><%# System.Web.HttpUtility.HtmlEncode(Eval("Contactfirstname")) %></a></ItemTemplate>
        </asp:TemplateColumn>
        <asp:TemplateColumn>
          <ItemTemplate><a href="Status.aspx?cRef=<%# System.Web.HttpUtility.HtmlEncode(Eval("ContactRef")) %>"><%# System.Web.HttpUtility.HtmlEncode(Eval("Contactlastname")) %></a></ItemTemplate>
        </asp:TemplateColumn>
        <asp:TemplateColumn>
          <ItemTemplate><%# System.Web.HttpUtility.HtmlEncode(Eval("ContactDomainUser")) %></ItemTemplate>
        </asp:TemplateColumn>
        <asp:TemplateColumn>
          <ItemTemplate><%# System.Web.HttpUtility.HtmlEncode(Eval("ContactDN")) %></ItemTemplate>
        </asp:TemplateColumn>
        <asp:TemplateColumn>
          <ItemTemplate><%# System.Web.HttpUtility.HtmlEncode(Eval("ContactStatus")) %></ItemTemplate>
        </asp:TemplateColumn>
      </Columns>
    </asp:DataGrid>
    <asp:Label id="lbResultFound" Visible="False" runat="server" />
    <p>
      <asp:Button id="btnPrev" Text="Prev" runat="server" />
      <asp:Button id="btnNext" Text="Next" runat="server" />
    </p>
    <input type="hidden" id="initialNo" runat="server" />
    <input type="hidden" id="lastNo" runat="server" />
  </form>
  <pw:Footer id="ucFooter" runat="server" />
</body>
</html>
