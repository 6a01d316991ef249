<%@ Page Inherits="dotForumThreadEdit.editThread" %>
<html><head><title>Edit a Thread</title></head><body>
<form runat="server">
<h1>Edit a Thread</h1>
<p>Topic: <asp:Label id="bcTitle" runat="server" /> |
<asp:LinkButton id="repliesLink" runat="server" Text="View its Replies" OnCommand="thread_goto" /> |
<asp:LinkButton id="deleteLink" runat="server" Text="Delete this Thread" OnCommand="deleter_update" /></p>
<div id="messageCenter" runat="server" />
<p>Started <asp:Label id="psDate" runat="server" /> from <asp:Label id="psIP" runat="server" /></p>
<p>Name: <asp:TextBox id="psName" runat="server" /></p>
<p>Email: <asp:TextBox id="psEmail" runat="server" /></p>
<p>Subject: <asp:TextBox id="psSubject" runat="server" /></p>
<p>Post: <asp:TextBox id="psPost" runat="server" TextMode="MultiLine" /></p>
<p>Move to: <asp:DropDownList id="psRelBcId" runat="server" DataTextField="bcTitle" DataValueField="bcId" /></p>
<asp:Button id="submitter" runat="server" Text="Save" OnCommand="submitter_update" />
<asp:Button id="canceller" runat="server" Text="Cancel" OnCommand="canceller_update" />
</form>
</body></html>
