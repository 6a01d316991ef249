<%@ Page Inherits="dotForumTopic.viewAllRecords" %>
<html><head><title>Topics</title></head><body>
<form runat="server">
<h1>Topics</h1>
<p><a href="topicAdd.aspx">Add a New Topic</a> | <a href="forum.aspx">View the forum</a></p>
<div id="messageCenter" runat="server" />
<asp:DataGrid id="dotForumDisplay" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" OnPageIndexChanged="dotForumDisplay_Paged">
  <Columns>
    <asp:TemplateColumn HeaderText="Order"><ItemTemplate>
      <input type="hidden" id="bcId" runat="server" value='<%# DataBinder.Eval(Container.DataItem, "bcId") %>' />
      <asp:TextBox id="bcOrder" runat="server" Columns="3" Text='<%# DataBinder.Eval(Container.DataItem, "bcOrder") %>' />
    </ItemTemplate></asp:TemplateColumn>
    <asp:HyperLinkColumn HeaderText="Topic" DataTextField="bcTitle" DataNavigateUrlField="bcId" DataNavigateUrlFormatString="edit.aspx?id={0}" />
    <asp:BoundColumn HeaderText="Last Update" DataField="bcLastUpdate" />
    <asp:BoundColumn HeaderText="Locked" DataField="bcLock" />
    <asp:TemplateColumn><ItemTemplate>
      <asp:ImageButton id="deleter" runat="server" AlternateText="Delete" OnCommand="deleter_update" CommandArgument='<%# DataBinder.Eval(Container.DataItem, "bcId") %>' />
    </ItemTemplate></asp:TemplateColumn>
  </Columns>
</asp:DataGrid>
<asp:Button id="submitter" runat="server" Text="Update Order" OnCommand="submitter_update" />
</form>
</body></html>
