<%@ Page Inherits="dotForumStartThread.addThread" %>
<html><head><title><%= pageTitle %></title>
<meta name="description" content="<%= pageDesc %>" /><meta name="keywords" content="<%= pageKeys %>" /></head><body>
<form runat="server">
<h1>Start a Thread</h1>
<div id="messageCenter" runat="server" />
<p>Name: <asp:TextBox id="psName" runat="server" /></p>
<p>Email: <asp:TextBox id="psEmail" runat="server" /></p>
<p>Subject: <asp:TextBox id="psSubject" runat="server" /></p>
<p>Post: <asp:TextBox id="psPost" runat="server" TextMode="MultiLine" /></p>
<asp:Button id="submitter" runat="server" Text="Post" OnCommand="submitter_update" />
<asp:Button id="canceller" runat="server" Text="Cancel" OnCommand="canceller_update" />
</form>
</body></html>
