' Edits one forum thread, chosen by the "id" query string value. On first load it fills the topic
' drop-down from forumTopics and the form from that thread's forumThreads row. On postback the
' update handler saves the edited fields and moves the thread's replies to the chosen topic. The
' delete handler removes the thread and its replies, then returns to the topic's listing.
' Page_Error replaces any failed output with an error page.
Imports System.Configuration
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Math

Public Class editThread
    Inherits System.Web.UI.Page
    
    Public myIncludes As New dotForumIncludes.includeFunctions

    Protected bcTitle As System.Web.UI.WebControls.Label
    Protected psDate As System.Web.UI.WebControls.Label
    Protected psIP As System.Web.UI.WebControls.Label
    Protected psName As System.Web.UI.WebControls.TextBox
    Protected psEmail As System.Web.UI.WebControls.TextBox
    Protected psSubject As System.Web.UI.WebControls.TextBox
    Protected psSubject1 As System.Web.UI.WebControls.Label
    Protected psPost As System.Web.UI.WebControls.TextBox
    Protected psRelBcId As System.Web.UI.WebControls.DropDownList

    Protected listTopics As System.Web.UI.WebControls.DropDownList
    Protected submitter As System.Web.UI.WebControls.Button
    Protected deleteLink As System.Web.UI.WebControls.LinkButton
    Protected topicLink As System.Web.UI.WebControls.HyperLink
    Protected messageCenter As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected repliesLink As System.Web.UI.WebControls.LinkButton
    Protected threadLink As System.Web.UI.HtmlControls.HtmlGenericControl

    ''' <summary>
    ''' Read again from the query string on every request rather than kept in view state, because
    ''' Page_Load runs before the postback event handlers that use it. A missing id gives 0, and a
    ''' non-numeric one throws and is handled by Page_Error.
    ''' </summary>
    Public thisId As Integer

'=================================================================

    '----------------------------------------------------------------------------------
    Sub Page_Load(sender As Object, e As EventArgs)

        thisId = CInt(Request.QueryString("id"))
        ' On postbacks the controls keep the user's edits through view state, so reloading from
        ' the database here would overwrite them before submitter_update reads them.
        If Not Page.IsPostBack Then
            Dim myConnection As New OleDbConnection(ConfigurationSettings.AppSettings("forumDSN"))
            Dim myAdapter As New OleDbDataAdapter
            myAdapter.SelectCommand = New OleDbCommand("SELECT bcId, bcTitle FROM forumTopics ORDER BY bcOrder", myConnection)
            Dim myDataSet As New DataSet
            myAdapter.Fill(myDataSet)
            psRelBcId.DataSource = myDataSet
            psRelBcId.DataBind()

            Dim myCommand As New OleDbCommand("SELECT psName, psEmail, psSubject, psPost, psDate, psIP, psRelBcId FROM forumThreads WHERE psId = ?", myConnection)
            ' OleDb binds "?" markers by position, not name, so parameters must be added in the
            ' order the markers appear in the SQL.
            myCommand.Parameters.AddWithValue("?", thisId)
            myConnection.Open
            Dim myReader As OleDbDataReader = myCommand.ExecuteReader()
            myReader.Read()
            psName.Text = myReader("psName")
            psEmail.Text = myReader("psEmail")
            psSubject.Text = myReader("psSubject")
            psPost.Text = myReader("psPost")
            psDate.Text = myReader("psDate")
            psIP.Text = myReader("psIP")
            ' Selects the thread's current topic, so that bcTitle and the redirects in the delete
            ' and cancel handlers can read it later.
            psRelBcId.SelectedValue = myReader("psRelBcId")
            myReader.Close()
            myConnection.Close

            bcTitle.Text = psRelBcId.SelectedItem.Text
            ' Both links carry the thread id in CommandArgument, which view state keeps across
            ' postbacks for deleter_update and thread_goto.
            deleteLink.CommandArgument = thisId
            repliesLink.CommandArgument = thisId
        End If

    End Sub

    '----------------------------------------------------------------------------------
    Sub submitter_update(sender As Object, e As CommandEventArgs)

        Dim myConnection As New OleDbConnection(ConfigurationSettings.AppSettings("forumDSN"))
        myConnection.Open

        ' Six values, added in the same order as the six markers: five edited fields, then the
        ' thread id for the WHERE clause.
        Dim myCommand As New OleDbCommand("UPDATE forumThreads SET psName = ?, psEmail = ?, psSubject = ?, psPost = ?, psRelBcId = ? WHERE psId = ?", myConnection)
        myCommand.Parameters.AddWithValue("?", psName.Text)
        myCommand.Parameters.AddWithValue("?", psEmail.Text)
        myCommand.Parameters.AddWithValue("?", psSubject.Text)
        myCommand.Parameters.AddWithValue("?", psPost.Text)
        myCommand.Parameters.AddWithValue("?", psRelBcId.SelectedItem.Value)
        myCommand.Parameters.AddWithValue("?", thisId)
        myCommand.ExecuteNonQuery()

        ' The replies carry their thread's topic too, so they move with it.
        myCommand.CommandText = "UPDATE forumThreads SET psRelBcId = ? WHERE psRelTopId = ?"
        ' The command object is reused, so the earlier six parameters must be removed or they
        ' would bind to this statement's two markers by position.
        myCommand.Parameters.Clear()
        myCommand.Parameters.AddWithValue("?", psRelBcId.SelectedItem.Value)
        myCommand.Parameters.AddWithValue("?", thisId)
        myCommand.ExecuteNonQuery()

        myConnection.Close

        ' The topic may have changed, so the heading is refreshed from the new selection.
        bcTitle.Text = psRelBcId.SelectedItem.Text
        messageCenter.InnerHtml = "Thread successfully updated."

    End Sub

    '----------------------------------------------------------------------------------
    Sub deleter_update(sender As Object, e As CommandEventArgs)

        Dim myConnection As OleDbConnection
        myConnection = New OleDbConnection(ConfigurationSettings.AppSettings("forumDSN"))

        'update db:
        myConnection.Open

        Dim myCommand As New OleDbCommand
        myCommand.Connection = myConnection
        myCommand.CommandText = "DELETE FROM forumThreads WHERE psId = ?"
        ' Takes the id from the link's CommandArgument rather than from thisId.
        myCommand.Parameters.Add(New OleDbParameter("psId", e.CommandArgument))
        myCommand.ExecuteNonQuery()

        myCommand.Connection = myConnection
        ' Rows whose psRelTopId equals the thread id are its replies and are deleted with it.
        myCommand.CommandText = "DELETE FROM forumThreads WHERE psRelTopId = ?"
        myCommand.Parameters.Clear()
        myCommand.Parameters.Add(New OleDbParameter("psRelTopId", e.CommandArgument))
        myCommand.ExecuteNonQuery()

        myConnection.Close

        ' Returns to the listing of the topic currently selected in the drop-down.
        Response.Redirect("thread.aspx?id=" & psRelBcId.SelectedItem.Value)

    End Sub

    '----------------------------------------------------------------------------------
    Sub thread_goto(sender As Object, e As CommandEventArgs)


        ' Opens the reply page for this thread, using the id stored in the link's CommandArgument.
        Response.Redirect("reply.aspx?id=" & e.CommandArgument)

    End Sub

    '----------------------------------------------------------------------------------
    Sub canceller_update(sender As Object, e As CommandEventArgs)

        Response.Redirect("thread.aspx?id=" & psRelBcId.SelectedItem.Value)

    End Sub

    '----------------------------------------------------------------------------------
    Sub Page_Error(sender As Object, e As EventArgs)

        ' Discards any partly rendered page, so only the error markup below is sent.
        Response.Clear

        Response.Write("<html><head><title>Sorry, an Error has occured</title>" & _
        "<link rel=""stylesheet"" type=""text/css"" href=""admin.css"" /></head>" & _
        "<body bgcolor=""#ffffff""><p>" & _
        "<font class=""error"">An Exception error has occurred on this page:<p><p>" & _
        Server.HtmlEncode(Server.GetLastError.ToString()) & _
        "<p>Please go back and <a class=""pageLink"" href=""javascript:history.back();"">try again</a>." & _
        "</body></html>")
        ' Clearing the error stops ASP.NET's default error handling, and Response.End stops any
        ' further output.
        Server.ClearError
        Response.End

    End Sub

End Class
