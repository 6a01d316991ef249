<%@ Page Inherits="dotForumClientThread.viewAllThreads" %>
<html><head><title><%= pageTitle %></title>
<meta name="description" content="<%= pageDesc %>" /><meta name="keywords" content="<%= pageKeys %>" /></head><body>
<form runat="server">
<h1><asp:Label id="topicName" runat="server" /></h1>
<p><a href="forum.aspx">All Topics</a> | <asp:HyperLink id="startLink" runat="server" Text="Start a New Thread" /></p>
<p><asp:DropDownList id="listTopics" runat="server" DataTextField="bcTitle" DataValueField="bcId" />
<asp:Button id="sorter" runat="server" Text="Go" OnCommand="sorter_update" /></p>
<div id="messageCenter" runat="server" />
<asp:DataGrid id="dotForumDisplay" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" OnPageIndexChanged="dotForumDisplay_Paged">
  <Columns>
    <asp:HyperLinkColumn HeaderText="Thread" DataTextField="psSubject" DataNavigateUrlField="psId" DataNavigateUrlFormatString="threadView.aspx?id={0}" />
    <asp:BoundColumn HeaderText="Author" DataField="psName" />
    <asp:BoundColumn HeaderText="Started" DataField="psDate" />
    <asp:BoundColumn HeaderText="Views" DataField="psViews" />
  </Columns>
</asp:DataGrid>
</form>
</body></html>
