' Shows one forum thread, its opening post and its replies, in a paged grid sorted by post date.
' Page_Load reads the thread id and sort order from the query string on every request. On the
' first request it also counts a view, fills the heading and links, and binds the grid. Paging
' postbacks rebind through bindData using those same fields. Changing the sort redirects to a
' fresh request, so that view is counted again.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Configuration
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Public Class viewAllReplies
Inherits System.Web.UI.Page
Public myIncludes As New dotForumIncludes.includeFunctions
Protected dotForumDisplay As DataGrid
Protected topThreadSubject As Label
Protected threadLink As HyperLink
Protected replyLink As HyperLink
Protected messageCenter As HtmlGenericControl
Protected sortOrder As DropDownList
Protected sorter As Button
Protected deleter As New ImageButton
Public pageTitle As String = " .: ELVONEX Asp.Net Forum 2004 :.: View Threads "
Public pageDesc As String = "ELVONEX Asp.Net Forum 2004"
Public pageKeys As String = ".net, asp.net, asp, visual basic, microsoft, elvonex, programming, server, clr, net, discussion, forum, discussion board, free, source code, open source"
''' <summary>
''' Both fields are refilled from the query string in Page_Load, which runs before the paging and
''' sort handlers read them.
''' </summary>
Public thisThreadId As Integer
Public thisSortOrder As String

Public Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
    ' A non-numeric id makes CInt throw here.
    thisThreadId = CInt(Request.QueryString("id"))
    thisSortOrder = Request.QueryString("or")
    If Not Page.IsPostBack Then
        countView()
        topThreadSubject.Text = myIncludes.getThreadSubject(thisThreadId)
        replyLink.NavigateUrl = "addReply.aspx?id=" & thisThreadId
        ' bindData lists in ascending order unless DESC is asked for.
        If String.Compare(Trim(thisSortOrder), "DESC", True) = 0 Then sortOrder.SelectedValue = "DESC"
        bindData()
        ' Every post of the thread carries its topic in psRelBcId.
        If Not dotForumDisplay.DataSource Is Nothing Then
            threadLink.NavigateUrl = "topicView.aspx?id=" & dotForumDisplay.DataSource.Tables(0).Rows(0)("psRelBcId")
        End If
    End If
End Sub
Public Sub bindData()
    ' Only ASC or DESC, trimmed and in any letter case, reach the ORDER BY clause; any other
    ' value, or a missing one, leaves the direction empty.
    Dim safeSortOrder As String = ""
    If Not thisSortOrder Is Nothing Then
        If String.Compare(thisSortOrder.Trim(), "ASC", True) = 0 OrElse String.Compare(thisSortOrder.Trim(), "DESC", True) = 0 Then
            safeSortOrder = thisSortOrder.Trim()
        End If
    End If
' Picks the opening post itself by psId, together with every reply whose psRelTopId points to it.
Dim threadsSQL As String = "SELECT psName, psEmail, psSubject, psPost, psDate, psRelBcId FROM forumThreads WHERE psId = " & thisThreadId & " OR psRelTopId = " & thisThreadId & " ORDER BY psDate " & safeSortOrder
    Dim dotForumConnection As New OleDbConnection(ConfigurationSettings.AppSettings("forumDSN"))
    Dim threadsCommand As New OleDbCommand(threadsSQL, dotForumConnection)
    Dim threadsDA As New OleDbDataAdapter()
    threadsDA.SelectCommand = threadsCommand
    Dim threadsDs As New DataSet()
     ' Fill opens and closes the connection itself, so no explicit Open is needed here.
     threadsDA.Fill(threadsDs, "forumThreads")
    If threadsDs.Tables("forumThreads").Rows.Count = 0 Then
        messageCenter.InnerHtml = "<p>There are currrently no threads in this topic.<p><a class=""menuitem"" href=""forum.aspx"">View All Topics</a>"
    Else
        dotForumDisplay.DataSource = threadsDs
        dotForumDisplay.DataBind()
        ' With a page size of 10, 7 rows hide the pager, while exactly 10 rows keep it showing.
        If threadsDs.Tables(0).Rows.Count < dotForumDisplay.PageSize Then
            dotForumDisplay.PagerStyle.Visible = False
        End If
    End If
End Sub
''' <summary>
''' Each page change runs the query again rather than keeping rows between requests.
''' </summary>
Public Sub dotForumDisplay_Paged(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs)
    dotForumDisplay.CurrentPageIndex = e.NewPageIndex
    bindData()
End Sub
Public Sub sorter_update(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs)
  ' The sort choice travels in the query string so later paging postbacks still see it.
  Response.Redirect("threadView.aspx?id=" & thisThreadId & "&or=" & sortOrder.SelectedItem.Value)
End Sub
Public Sub countView()
    ' Only the opening post's row is counted, not the replies.
    Dim viewSQL As String = "UPDATE forumThreads SET psViews = psViews + 1 WHERE psId = " & thisThreadId
    Dim dotForumConnection As New OleDbConnection(ConfigurationSettings.AppSettings("forumDSN"))
    Dim viewCommand As New OleDbCommand(viewSQL, dotForumConnection)
        dotForumConnection.Open()
        viewCommand.ExecuteNonQuery()
        dotForumConnection.Close()
    End Sub
End Class
