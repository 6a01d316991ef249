<%@ Page Inherits="dotForumReply.viewAllRecords" %>
<html><head><title>Replies</title></head><body>
<form runat="server">
<h1>Replies</h1>
<p><asp:HyperLink id="topicLink" runat="server" Text="Threads of the Topic" /> | <asp:HyperLink id="threadLink" runat="server" Text="Edit the Thread" /></p>
<div id="messageCenter" runat="server" />
<asp:DataGrid id="dotForumDisplay" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" OnPageIndexChanged="dotForumDisplay_Paged" AllowSorting="true" OnSortCommand="sortData">
  <Columns>
    <asp:TemplateColumn><ItemTemplate>
      <asp:ImageButton id="deleter" runat="server" AlternateText="Delete" OnCommand="deleter_update" CommandArgument='<%# DataBinder.Eval(Container.DataItem, "psId") %>' />
    </ItemTemplate></asp:TemplateColumn>
    <asp:HyperLinkColumn HeaderText="Reply" DataTextField="psSubject" DataNavigateUrlField="psId" DataNavigateUrlFormatString="editReply.aspx?id={0}" />
    <asp:BoundColumn HeaderText="Date" DataField="psDate" SortExpression="psDate" />
    <asp:BoundColumn HeaderText="Name" DataField="psName" />
  </Columns>
</asp:DataGrid>
</form>
</body></html>
