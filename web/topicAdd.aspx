<%@ Page Inherits="dotForumTopicAdd.addTopic" %>
<html><head><title>Add a Topic</title></head><body>
<form runat="server">
<h1>Add a Topic</h1>
<p>Title: <asp:TextBox id="bcTitle" runat="server" /></p>
<p>Description: <asp:TextBox id="bcDesc" runat="server" TextMode="MultiLine" /></p>
<p>Order: <asp:DropDownList id="bcOrder" runat="server" /></p>
<p><asp:CheckBox id="bcLock" runat="server" Text="Locked" /></p>
<asp:Button id="submitter" runat="server" Text="Add" OnCommand="submitter_update" />
<asp:Button id="canceller" runat="server" Text="Cancel" OnCommand="canceller_update" />
</form>
</body></html>
