<%@ Page Inherits="dotForumClientTopic.viewAllRecords" %>
<html><head><title><%= pageTitle %></title>
<meta name="description" content="<%= pageDesc %>" /><meta name="keywords" content="<%= pageKeys %>" /></head><body>
<form runat="server">
<h1>Topics</h1>
<div id="messageCenter" runat="server" />
<asp:DataGrid id="dotForumDisplay" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" OnPageIndexChanged="dotForumDisplay_Paged">
  <Columns>
    <asp:HyperLinkColumn HeaderText="Topic" DataTextField="bcTitle" DataNavigateUrlField="bcId" DataNavigateUrlFormatString="topicView.aspx?id={0}" />
    <asp:BoundColumn HeaderText="Description" DataField="bcDesc" />
    <asp:BoundColumn HeaderText="Last Update" DataField="bcLastUpdate" />
  </Columns>
</asp:DataGrid>
</form>
</body></html>
