' Edits one row of forumTopics, chosen by the id in the query string. On the first request
' Page_Load reads the row and fills the form. On postbacks the command handlers run after
' Page_Load has set thisId again. Those handlers save the form back, delete the topic together
' with its threads, or redirect elsewhere. Page_Error replaces any failed page with an encoded
' error message.
Imports System
Imports System.Configuration
Imports System.Data.OleDb
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports dotForumIncludes
Imports dotForumIncludes.includeFunctions

Public Class editTopic : Inherits Page

	'include dotForum core functions
    Public myIncludes As New dotForumIncludes.includeFunctions()
	
	'insert controls to be used on the client
	Protected bcTitle As TextBox
	Protected bcDesc As TextBox
    Protected bcOrder As DropDownList
	Protected bcLock As CheckBox
    Protected submitter As Button
	Protected deleteLink As LinkButton
    Protected threadLink As LinkButton
	Protected messageCenter As HtmlGenericControl
	''' <summary>
	''' Set from the query string on every request, postbacks included, because submitter_update
	''' relies on it to pick the row to update.
	''' </summary>
	Public thisId As Integer

    Sub Page_Load(sender As Object, e As EventArgs)
        thisId = CInt(Request.QueryString("id"))
        If Not Page.IsPostBack Then
            Dim myOleDbConnection As New OleDbConnection(ConfigurationSettings.AppSettings("forumDSN"))
            ' The subquery counts every topic in the table, so the single row returned also
            ' carries the total that sets the range of the order list.
            Dim selectedBc As New OleDbCommand("SELECT bcTitle, bcDesc, bcOrder, bcLock, (SELECT COUNT(*) FROM forumTopics) AS bcCount FROM forumTopics WHERE bcId = ?", myOleDbConnection)
            selectedBc.Parameters.AddWithValue("?", thisId)
            myOleDbConnection.Open
            Dim myReader As OleDbDataReader = selectedBc.ExecuteReader
            myReader.Read
            bcTitle.Text = myReader("bcTitle")
            bcDesc.Text = myReader("bcDesc")
            bcLock.Checked = myReader("bcLock")
            ' One position per topic; the topic's own order is offered even where it lies past them.
            Dim x As Integer
            ' With 5 topics and a stored order of 7 the list runs 1 to 7; with an order of 3 it
            ' runs 1 to 5. This keeps the saved value selectable in both cases.
            For x = 1 To Math.Max(CInt(myReader("bcCount")), CInt(myReader("bcOrder")))
                bcOrder.Items.Add(CStr(x))
            Next
            bcOrder.SelectedValue = CStr(myReader("bcOrder"))
            myReader.Close
            myOleDbConnection.Close
            ' Both links carry the id, so the delete and thread handlers read it from
            ' e.CommandArgument rather than from thisId.
            deleteLink.CommandArgument = thisId
            threadLink.CommandArgument = thisId
        End If
    End Sub

    Sub submitter_update(sender As Object, e As CommandEventArgs)
        Dim myOleDbConnection As New OleDbConnection(ConfigurationSettings.AppSettings("forumDSN"))
        Dim updatedBc As New OleDbCommand("UPDATE forumTopics SET bcTitle = ?, bcDesc = ?, bcOrder = ?, bcLock = ? WHERE bcId = ?", myOleDbConnection)
        updatedBc.Parameters.AddWithValue("?", bcTitle.Text)
        updatedBc.Parameters.AddWithValue("?", bcDesc.Text)
        ' Only this topic's order is written; other topics keep their order values, so two topics
        ' can end up with the same number.
        updatedBc.Parameters.AddWithValue("?", CInt(bcOrder.SelectedValue))
        updatedBc.Parameters.AddWithValue("?", bcLock.Checked)
        updatedBc.Parameters.AddWithValue("?", thisId)
        myOleDbConnection.Open
        updatedBc.ExecuteNonQuery
        myOleDbConnection.Close
        messageCenter.InnerHtml = "Topic successfully updated."
    End Sub

    ''' <summary>
    ''' Deletes the topic row first and then every thread whose psRelBcId matches it, using one open
    ''' connection, and returns to topic.aspx.
    ''' </summary>
    Sub deleter_update(sender As Object, e As CommandEventArgs)
        Dim myOleDbConnection As New OleDbConnection(ConfigurationSettings.AppSettings("forumDSN"))
        Dim deletedBc As OleDbCommand
        deletedBc = New OleDbCommand
        myOleDbConnection.Open
        deletedBc.Connection = myOleDbConnection
        deletedBc.CommandText = "DELETE FROM forumTopics WHERE bcId = ?"
        deletedBc.Parameters.AddWithValue("?", CInt(e.CommandArgument))
        deletedBc.ExecuteNonQuery
        deletedBc.Connection = myOleDbConnection
        deletedBc.CommandText = "DELETE FROM forumThreads WHERE psRelBcId = ?"
        ' Clearing the parameters leaves the second DELETE with only the one id it needs;
        ' otherwise the first one would still be bound.
        deletedBc.Parameters.Clear
        deletedBc.Parameters.AddWithValue("?", CInt(e.CommandArgument))
        deletedBc.ExecuteNonQuery
        myOleDbConnection.Close
        Response.Redirect("topic.aspx")
    End Sub
	
    Sub thread_goto(sender As Object, e As CommandEventArgs)
        Response.Redirect("thread.aspx?id=" & e.CommandArgument)
    End Sub

    Sub canceller_update(sender As Object, e As CommandEventArgs)
        Response.Redirect("topic.aspx")
    End Sub

    Sub Page_Error(sender As Object, e As EventArgs)
        ' Clearing drops any partial page output, ClearError keeps ASP.NET from showing its own
        ' error page, and Response.End stops the request after this message.
        Response.Clear
        Response.Write("<html><head><title>Sorry, an Error has occured</title><link rel=""stylesheet"" type=""text/css"" href=""admin.css"" /></head><body bgcolor=""#ffffff""><p><font class=""error"">An Exception error has occurred on this page:<p><p>" & Server.HtmlEncode(Server.GetLastError().ToString()) & "<p>Please go back and <a class=""pageLink"" href=""javascript:history.back();"">try again</a>.</body></html>")
        Server.ClearError
        Response.End
    End Sub
End Class
