<%@ Page Inherits="dotForumTopicEdit.editTopic" %>
<html><head><title>Edit a Topic</title></head><body>
<form runat="server">
<h1>Edit a Topic</h1>
<p><asp:LinkButton id="threadLink" runat="server" Text="View its Threads" OnCommand="thread_goto" /> |
<asp:LinkButton id="deleteLink" runat="server" Text="Delete this Topic" OnCommand="deleter_update" /></p>
<div id="messageCenter" runat="server" />
<p>Title: <asp:TextBox id="bcTitle" runat="server" /></p>
<p>Description: <asp:TextBox id="bcDesc" runat="server" TextMode="MultiLine" /></p>
<p>Order: <asp:DropDownList id="bcOrder" runat="server" /></p>
<p><asp:CheckBox id="bcLock" runat="server" Text="Locked" /></p>
<asp:Button id="submitter" runat="server" Text="Save" OnCommand="submitter_update" />
<asp:Button id="canceller" runat="server" Text="Cancel" OnCommand="canceller_update" />
</form>
</body></html>
