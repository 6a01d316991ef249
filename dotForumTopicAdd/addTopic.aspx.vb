' Web form page that adds a forum topic. On first load it counts the existing topics and fills the
' order dropdown with positions 1 through count+1, preselecting the last one. Submitting inserts
' the title, description, chosen order, lock flag and current time as one forumTopics row, then
' redirects to topic.aspx. Cancelling only redirects. Page_Error replaces the output with an
' encoded error message.
Imports System.Data.OleDb
Imports System.Configuration
Imports System.Web.UI.WebControls

Public Class addTopic
    Inherits System.Web.UI.Page

    Public myIncludes As New dotForumIncludes.includeFunctions

    Protected bcTitle As TextBox
    Protected bcDesc As TextBox
    Protected bcOrder As DropDownList

    Protected bcLock As CheckBox

    Public Sub Page_Load(Byval sender As System.Object, ByVal e As System.EventArgs)
        ' Runs only on the first request, so a postback keeps the user's chosen order instead of
        ' resetting the list.
        If Not page.IsPostBack Then

            Dim Conn As OleDbConnection
            Dim objCommand As OleDbCommand

            Conn = New OleDbConnection(ConfigurationSettings.AppSettings("forumDSN"))
            objCommand = New OleDbCommand("SELECT COUNT(*) FROM forumTopics", Conn)
            conn.Open()
            Dim intCount As Integer = CInt(objCommand.ExecuteScalar())
            conn.Close()

            ' With 3 topics the list gets 1 to 4 and preselects 4. With none it holds only "1".
            If intCount > 0 Then
                Dim x As Integer
                For x = 1 To (intCount + 1)
                    bcOrder.Items.Add(CStr(x))
                Next
                bcOrder.SelectedValue = CStr(intCount + 1)
            Else
                bcOrder.Items.Add("1")
                bcOrder.SelectedValue = "1"
            End If

        End If
    End Sub

    Public Sub submitter_update(Byval sender As System.Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs)
        Dim Conn As New OleDbConnection(ConfigurationSettings.AppSettings("forumDSN"))
        ' OleDb binds "?" placeholders by position, not name, so the AddWithValue calls must
        ' follow the column order of this INSERT.
        Dim objCommand As New OleDbCommand("INSERT INTO forumTopics (bcTitle, bcDesc, bcOrder, bcLock, bcLastUpdate) VALUES (?, ?, ?, ?, ?)", Conn)
        objCommand.Parameters.AddWithValue("?", bcTitle.Text)
        objCommand.Parameters.AddWithValue("?", bcDesc.Text)
        objCommand.Parameters.AddWithValue("?", CInt(bcOrder.SelectedValue))
        objCommand.Parameters.AddWithValue("?", bcLock.Checked)
        objCommand.Parameters.AddWithValue("?", Now())
        Conn.Open()
        objCommand.ExecuteNonQuery()
        Conn.Close()
        Response.Redirect("topic.aspx")
    End Sub

    Public Sub canceller_update(Byval sender As System.Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs)
        Response.Redirect("topic.aspx")
    End Sub
   
    Public Sub Page_Error(Byval sender As Object, ByVal e As EventArgs)
        ' Clears partial output so only the error page is sent. ClearError stops ASP.NET's default
        ' error handling, and Response.End halts the page.
        response.clear()
        response.write("<html><head><title>Sorry, an Error has occured</title><link rel=""stylesheet"" type=""text/css"" href=""admin.css"" /></head><body bgcolor=""#ffffff""><p><font class=""error"">An Exception error has occurred on this page:<p><p>" & Server.HtmlEncode(Server.GetLastError.ToString) & "<p>Please go back and <a class=""pageLink"" href=""javascript:history.back();"">try again</a>.</body></html>")
        server.clearerror
        response.end
    End Sub
End Class
