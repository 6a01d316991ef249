<%@ Page Inherits="dotForumReplyEdit.editReply" %>
<html><head><title>Edit a Reply</title></head><body>
<form runat="server">
<h1>Edit a Reply</h1>
<p>Topic: <asp:Label id="bcTitle" runat="server" /> | Thread: <asp:Label id="psThreadSubject" runat="server" /> |
<asp:LinkButton id="deleteLink" runat="server" Text="Delete this Reply" OnCommand="deleter_update" /></p>
<div id="messageCenter" runat="server" />
<input type="hidden" id="psRelTopId" runat="server" /><input type="hidden" id="psRelBcId" runat="server" />
<p>Posted <asp:Label id="psDate" runat="server" /> from <asp:Label id="psIP" runat="server" /></p>
<p>Name: <asp:TextBox id="psName" runat="server" /></p>
<p>Email: <asp:TextBox id="psEmail" runat="server" /></p>
<p>Subject: <asp:TextBox id="psSubject" runat="server" /></p>
<p>Post: <asp:TextBox id="psPost" runat="server" TextMode="MultiLine" /></p>
<asp:Button id="submitter" runat="server" Text="Save" OnCommand="submitter_update" />
<asp:Button id="canceller" runat="server" Text="Cancel" OnCommand="canceller_update" />
</form>
</body></html>
