<%@ Page Inherits="dotForumThread.viewAllThreads" %>
<html><head><title>Threads</title></head><body>
<form runat="server">
<h1>Threads</h1>
<p><a href="topic.aspx">All Topics</a> |
<asp:DropDownList id="listTopics" runat="server" DataTextField="bcTitle" DataValueField="bcId" />
<asp:Button id="sorter" runat="server" Text="Go" OnCommand="sorter_update" /></p>
<div id="messageCenter" runat="server" />
<asp:DataGrid id="dotForumDisplay" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" OnPageIndexChanged="dotForumDisplay_Paged" AllowSorting="true" OnSortCommand="sortData">
  <Columns>
    <asp:TemplateColumn><ItemTemplate>
      <asp:ImageButton id="deleter" runat="server" AlternateText="Delete" OnCommand="deleter_update" CommandArgument='<%# DataBinder.Eval(Container.DataItem, "psId") %>' />
    </ItemTemplate></asp:TemplateColumn>
    <asp:HyperLinkColumn HeaderText="Thread" DataTextField="psSubject" DataNavigateUrlField="psId" DataNavigateUrlFormatString="threadEdit.aspx?id={0}" />
    <asp:BoundColumn HeaderText="Started" DataField="psDate" SortExpression="psDate" />
    <asp:BoundColumn HeaderText="Name" DataField="psName" />
    <asp:BoundColumn HeaderText="Email" DataField="psEmail" />
    <asp:BoundColumn HeaderText="Last Reply" DataField="psLastUpdate" SortExpression="psLastUpdate" />
  </Columns>
</asp:DataGrid>
</form>
</body></html>
