<%@ Page Inherits="dotForumClientReply.viewAllReplies" %>
<html><head><title><%= pageTitle %></title>
<meta name="description" content="<%= pageDesc %>" /><meta name="keywords" content="<%= pageKeys %>" /></head><body>
<form runat="server">
<h1><asp:Label id="topThreadSubject" runat="server" /></h1>
<p><asp:HyperLink id="threadLink" runat="server" Text="Back to the Topic" /> | <asp:HyperLink id="replyLink" runat="server" Text="Post a Reply" /></p>
<p><asp:DropDownList id="sortOrder" runat="server"><asp:ListItem>ASC</asp:ListItem><asp:ListItem>DESC</asp:ListItem></asp:DropDownList>
<asp:Button id="sorter" runat="server" Text="Sort" OnCommand="sorter_update" /></p>
<div id="messageCenter" runat="server" />
<asp:DataGrid id="dotForumDisplay" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" OnPageIndexChanged="dotForumDisplay_Paged">
  <Columns>
    <asp:BoundColumn HeaderText="Name" DataField="psName" />
    <asp:BoundColumn HeaderText="Email" DataField="psEmail" />
    <asp:BoundColumn HeaderText="Subject" DataField="psSubject" />
    <asp:BoundColumn HeaderText="Post" DataField="psPost" />
    <asp:BoundColumn HeaderText="Date" DataField="psDate" />
  </Columns>
</asp:DataGrid>
</form>
</body></html>
