Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.Oledb
Imports System.Configuration
Imports dotForumIncludes

Public Class editReply
  Inherits System.Web.UI.Page

  ''' <summary>
  ''' Shared helper instance that supplies the thread subject and the reply count used for
  ''' redirects.
  ''' </summary>
  Public myIncludes As New includeFunctions

  Protected bcTitle, psThreadSubject, psDate, psIP As System.Web.UI.WebControls.Label
  Protected psName, psEmail, psSubject, psPost As System.Web.UI.WebControls.TextBox
  ''' <summary>
  ''' Hidden fields carry the reply's thread id and topic id across postbacks, since the database is
  ''' read only on first load.
  ''' </summary>
  Protected psRelTopId, psRelBcId As System.Web.UI.HtmlControls.HtmlInputHidden
  Protected submitter As System.Web.UI.WebControls.Button
  Protected deleteLink As System.Web.UI.WebControls.LinkButton

  Protected ViewByTopic, viewInitialThread As System.Web.UI.WebControls.HyperLink
  Protected messageCenter As System.Web.UI.HtmlControls.HtmlGenericControl
  Protected viewReplies As System.Web.UI.WebControls.HyperLink
  Protected topicLink, threadLink, replyLink As System.Web.UI.WebControls.HyperLink

  Public thisId As Integer
  Public thisTopId As Integer

  Sub Page_Load(sender As Object, e As EventArgs)
    ' The id is reread from the query string on every request, so updates and deletes target the
    ' same reply; a non-numeric id makes CInt throw, and Page_Error reports it.
    thisId = CInt(Request.QueryString("id"))
    ' On postback the text boxes keep the user's edits instead of being overwritten from the
    ' database.
    If Not Page.IsPostBack Then
      Dim thisConnection As OleDbConnection = New OleDbConnection(ConfigurationSettings.AppSettings("forumDSN"))
      ' The join adds the topic title, and the single positional placeholder is bound to the reply
      ' id.
      Dim thisCmd As OleDbCommand = New OleDbCommand("SELECT psName, psEmail, psSubject, psPost, psDate, psIP, psRelTopId, psRelBcId, bcTitle FROM forumThreads INNER JOIN forumTopics ON bcId = psRelBcId WHERE psId = ?", thisConnection)
      thisCmd.Parameters.AddWithValue("?", thisId)
      thisConnection.Open()
      Dim thisReader As OleDbDataReader = thisCmd.ExecuteReader()
      ' Only the first row is read, since psId selects one reply.
      thisReader.Read()
      psName.Text = thisReader("psName")
      psEmail.Text = thisReader("psEmail")
      psSubject.Text = thisReader("psSubject")
      psPost.Text = thisReader("psPost")
      psDate.Text = thisReader("psDate")
      psIP.Text = thisReader("psIP")
      psRelTopId.Value = thisReader("psRelTopId")
      psRelBcId.Value = thisReader("psRelBcId")
      bcTitle.Text = thisReader("bcTitle")
      thisReader.Close()
      thisConnection.Close()
      ' The subject is looked up using the thread id just stored in the hidden field.
      psThreadSubject.Text = myIncludes.getThreadSubject(psRelTopId.Value)
      ' The delete link carries the reply id to deleter_update through its command argument.
      deleteLink.CommandArgument = thisId
    End If
    ' The hidden field keeps the reply's thread across postbacks.
    thisTopId = CInt(psRelTopId.Value)
  End Sub

  Sub submitter_update(sender As Object, e As CommandEventArgs)
    Dim thisConnection As OleDbConnection = New OleDbConnection(ConfigurationSettings.AppSettings("forumDSN"))
    ' OleDb binds placeholders by position, so the parameters below must be added in the same
    ' order as the question marks.
    Dim thisUpdCmd As OleDbCommand = New OleDbCommand("UPDATE forumThreads SET psName = ?, psEmail = ?, psSubject = ?, psPost = ? WHERE psId = ?", thisConnection)
    thisUpdCmd.Parameters.AddWithValue("?", psName.Text)
    thisUpdCmd.Parameters.AddWithValue("?", psEmail.Text)
    thisUpdCmd.Parameters.AddWithValue("?", psSubject.Text)
    thisUpdCmd.Parameters.AddWithValue("?", psPost.Text)
    thisUpdCmd.Parameters.AddWithValue("?", thisId)
    thisConnection.Open()
    thisUpdCmd.ExecuteNonQuery()
    thisConnection.Close()
    messageCenter.InnerHtml = "Reply successfully updated."
  End Sub

  Sub deleter_update (sender As Object, e As CommandEventArgs)
    Dim thisUpdCmd As OleDbCommand
    Dim thisConnection As OleDbConnection = New OleDbConnection(ConfigurationSettings.AppSettings("forumDSN"))
    thisUpdCmd = New OleDbCommand("DELETE FROM forumThreads WHERE psId = ?", thisConnection)
    ' The parameter name is ignored by OleDb; only its position matters.
    thisUpdCmd.Parameters.AddWithValue("@psId", e.CommandArgument)
    thisConnection.Open()
    thisUpdCmd.ExecuteNonQuery()
    thisConnection.Close()

    ' thisTopId was already set by Page_Load, which runs before event handlers, so if the thread
    ' still has replies the user returns to them, otherwise to the topic's thread list.
    If myIncludes.countReplies(thisTopId) > 0 Then
      Response.Redirect ("reply.aspx?id=" & thisTopId)
    Else
      Response.Redirect ("thread.aspx?id=" & psRelBcId.Value)
    End If
  End Sub

  ''' <summary>
  ''' Leaves the reply unchanged and uses the same redirect choice as a delete.
  ''' </summary>
  Sub canceller_update(sender As Object, e As CommandEventArgs)
    If myIncludes.countReplies(thisTopId) > 0 Then
      Response.Redirect ("reply.aspx?id=" & thisTopId)
    Else
      Response.Redirect ("thread.aspx?id=" & psRelBcId.Value)
    End If

  End Sub

  ''' <summary>
  ''' Replaces any unhandled exception's output with an error page showing the HTML-encoded
  ''' exception text.
  ''' </summary>
  Public Sub Page_Error(sender As Object, e As EventArgs) 

    Response.Clear()

    Response.Write ("<html>" & _
      "<head>" & _
      "<title>Sorry, an Error has occured</title>" & _
      "<link rel=""stylesheet"" type=""text/css"" href=""admin.css"" />" & _
      "</head>" & _
      "<body bgcolor=""#ffffff"">" & _
      "<p>" & _
      "<font class=""error"">An Exception error has occurred on this page:<p>" & _
      "<p>" & Server.HtmlEncode(Server.GetLastError().ToString()) & _
      "<p>Please go back and <a class=""pageLink"" href=""javascript:history.back();"">try again</a>." & _
      "</body></html>")

    ' Clearing the error stops ASP.NET's default error page, and ending the response sends only
    ' this markup.
    Server.ClearError()
    Response.End()

  End Sub 'Page_Error

End Class
