Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports dotForumIncludes

''' <summary>
''' Reply form for one thread: Page_Load works out which thread and topic the reply belongs to, and
''' the submit handler saves the reply and moves the thread and its topic forward in time.
''' </summary>
Public Class addReply
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Used only by BindData, to fetch the subject of the thread being answered.
    ''' </summary>
    Public myIncludes As New dotForumIncludes.includeFunctions
    Protected topicLink As System.Web.UI.WebControls.HyperLink
    Protected threadLink As System.Web.UI.WebControls.HyperLink
    Protected psName As System.Web.UI.WebControls.TextBox
    Protected psEmail As System.Web.UI.WebControls.TextBox
    Protected psSubject As System.Web.UI.WebControls.TextBox
    Protected psPost As System.Web.UI.WebControls.TextBox
    Protected submitter As System.Web.UI.WebControls.Button
    Protected canceller As System.Web.UI.WebControls.Button
    Public pageTitle As String = " .: ELVONEX Asp.Net Forum 2004 :.: Post Reply "
    Public pageDesc As String = "ELVONEX Asp.Net Forum 2004"
    Public pageKeys As String = ".net, asp.net, asp, visual basic, microsoft, elvonex, programming, server, clr, net, discussion, forum, discussion board, free, source code, open source"
    ''' <summary>
    ''' Read from the query string on every request; a missing id gives 0, and a non-numeric id
    ''' throws, which Page_Error then reports.
    ''' </summary>
    Public thisThreadId As Integer
    ''' <summary>
    ''' The topic that owns the thread, read from the thread row's psRelBcId; if no row matches,
    ''' ExecuteScalar yields Nothing and this becomes 0.
    ''' </summary>
    Public thisTopicId As Integer

    Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' For addReply.aspx?id=42 this is 42.
        thisThreadId = CInt(Request.QueryString("id"))
        Dim dotForumConnection As New OleDbConnection(ConfigurationSettings.AppSettings("forumDSN"))
        Dim topicCommand As New OleDbCommand("SELECT psRelBcId FROM forumThreads WHERE psId = ?", dotForumConnection)
        topicCommand.Parameters.AddWithValue("?", thisThreadId)
        dotForumConnection.Open()
        ' This lookup runs on postbacks too, because the fields start empty on each request and
        ' submitter_update needs both ids.
        thisTopicId = CInt(topicCommand.ExecuteScalar())
        dotForumConnection.Close()
        ' Only the first view fills the form, since Page_Load runs before the button handlers and
        ' refilling psSubject would overwrite what the user typed.
        If Not Page.IsPostBack Then
            BindData()
            topicLink.NavigateUrl = "topicView.aspx?id=" & thisTopicId
            threadLink.NavigateUrl = "threadView.aspx?id=" & thisThreadId
        End If
    End Sub

    Sub submitter_update(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs)
        Dim dotForumConnection As New OleDbConnection(ConfigurationSettings.AppSettings("forumDSN"))
        ' One instant for the post and the dates it sets.
        Dim postDate As DateTime = Now()
        ' OleDb binds "?" placeholders by position, not by name, so the parameters below must be
        ' added in the same order as the column list: the topic id goes to psRelBcId and the
        ' thread id to psRelTopId.
        Dim replyCommand As New OleDbCommand("INSERT INTO forumThreads (psName, psEmail, psSubject, psPost, psDate, psLastUpdate, psIP, psRelBcId, psRelTopId) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?)", dotForumConnection)
        replyCommand.Parameters.AddWithValue("?", psName.Text)
        replyCommand.Parameters.AddWithValue("?", psEmail.Text)
        replyCommand.Parameters.AddWithValue("?", psSubject.Text)
        replyCommand.Parameters.AddWithValue("?", psPost.Text)
        replyCommand.Parameters.AddWithValue("?", postDate)
        replyCommand.Parameters.AddWithValue("?", postDate)
        replyCommand.Parameters.AddWithValue("?", Request.UserHostAddress)
        replyCommand.Parameters.AddWithValue("?", thisTopicId)
        replyCommand.Parameters.AddWithValue("?", thisThreadId)
        dotForumConnection.Open()
        replyCommand.ExecuteNonQuery()
        ' The thread and its topic show when they last had a reply.
        replyCommand.CommandText = "UPDATE forumThreads SET psLastUpdate = ? WHERE psId = ?"
        ' The command object is reused, so the old positional parameters must be removed or they
        ' would be bound to the new placeholders.
        replyCommand.Parameters.Clear()
        replyCommand.Parameters.AddWithValue("?", postDate)
        replyCommand.Parameters.AddWithValue("?", thisThreadId)
        replyCommand.ExecuteNonQuery()
        replyCommand.CommandText = "UPDATE forumTopics SET bcLastUpdate = ? WHERE bcId = ?"
        replyCommand.Parameters.Clear()
        replyCommand.Parameters.AddWithValue("?", postDate)
        replyCommand.Parameters.AddWithValue("?", thisTopicId)
        replyCommand.ExecuteNonQuery()
        dotForumConnection.Close()
        ' Send the poster back to the thread; Response.Redirect also ends this response.
        Response.Redirect("threadView.aspx?id=" & thisThreadId)
    End Sub

    ''' <summary>
    ''' Prefixes the existing subject, so a thread titled "Help" gets the default reply subject "RE:
    ''' Help".
    ''' </summary>
    Sub BindData()
        ' thisThreadId must be set before this runs.
        psSubject.Text = "RE: " & myIncludes.getThreadSubject(thisThreadId)
    End Sub

    Sub canceller_update(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs)
        ' If thisThreadId was never assigned this request, it is 0 and the link becomes id=0.
        Response.Redirect("threadView.aspx?id=" & thisThreadId)
    End Sub

    ''' <summary>
    ''' Runs for exceptions not caught in this page's handlers, such as a non-numeric id or a failed
    ''' database call, and replaces the page with an error message.
    ''' </summary>
    Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Drops output already buffered, so the error page is not appended to a half-rendered
        ' page.
        Response.Clear()
        ' The exception text is HTML-encoded so it shows as text, not markup.
        Response.Write("<html><head><title>Sorry, an Error has occured</title><link rel=""stylesheet"" type=""text/css"" href=""client.css"" /></head><body bgcolor=""#ffffff""><p><font class=""error"">An Exception error has occurred on this page:<p><p>" & Server.HtmlEncode(Server.GetLastError().ToString()) & "<p>Please go back and <a class=""pageLink"" href=""javascript:history.back();"">try again</a> or return to the main page to <a class=""pageLink"" href=""forum.aspx"">view all Topics</a>.</font></body></html>")
        ' Marks the error handled so ASP.NET skips its own error handling.
        Server.ClearError()
        ' Stops the request, so nothing else is written after the error page.
        Response.End()
    End Sub

End Class
