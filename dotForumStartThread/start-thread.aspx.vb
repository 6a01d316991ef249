' Handles a form that starts a new forum thread under a topic given by the query string. Page_Load
' reads the topic id into thisTopicId, which both the submit and cancel handlers use for redirects
' and for linking the new row. On submit, required fields are checked, a thread row is inserted,
' and the parent topic's last-update time is set to the same instant before returning to the topic
' view. Unhandled page errors are replaced with a fixed HTML apology page.
Imports System
Imports System.Web
Imports System.Data.SqlClient:Imports System.Uri
Imports System.Web.UI:Imports System.Web.UI.WebControls: Imports dotForumIncludes


Public Class addThread : Inherits Page

    ' include functions, as structured variable
    Public myIncludes AS New includeFunctions          

    ' Declare controls from the ASP.NET page markup
    Protected psName As TextBox
    Protected psEmail As TextBox
    Protected psSubject As TextBox
    Protected psPost As TextBox
            
    Protected submitter As Button
    Protected canceller As Button

    Protected messageCenter As System.Web.UI.HtmlControls.HtmlGenericControl ' error reporting if validation fails

    ' Declare variables used across more than one function
    Public pageTitle AS String = " .: ELVONEX Asp.Net Forum 2004 :.: Start Thread "
    Public pageDesc AS String = "ELVONEX Asp.Net Forum 2004" 
    Public pageKeys AS String = ".net, asp.net, asp, visual basic, microsoft, elvonex, programming, server, clr, net, discussion, forum, discussion board, free, source code, open source"

    ''' <summary>
    ''' Filled on each request by Page_Load; a missing id gives 0, while non-numeric text makes CInt
    ''' throw and ends in Page_Error.
    ''' </summary>
    Public thisTopicId As Integer

    ' Page Level Functions

    Public Sub Page_Load(sender As Object, e As EventArgs)
        thisTopicId = CInt(Request.QueryString("id"))
    End Sub

    ''' <summary>
    ''' Name, subject and post are required, but email is not; whitespace-only input counts as
    ''' empty. For example, a blank name and subject produce two list items and nothing is saved.
    ''' </summary>
    Public Sub submitter_update(sender As Object, e As System.Web.UI.WebControls.CommandEventArgs)
        Dim missing As String = ""
        If Trim(psName.Text) = "" Then missing &= "<li>your name"
        If Trim(psSubject.Text) = "" Then missing &= "<li>a subject"
        If Trim(psPost.Text) = "" Then missing &= "<li>your post"
        If missing <> "" Then
            messageCenter.InnerHtml = "<p>Please enter:<ul>" & missing & "</ul>"
            Exit Sub
        End If

        Dim myConnection As New OleDbConnection(ConfigurationSettings.AppSettings("forumDSN"))
        ' One instant for the post and the dates it sets.
        Dim postDate As DateTime = Now()
        ' psRelTopId is fixed at 0 in the SQL, so there are only eight placeholders. OleDb binds
        ' "?" by position, so the order of AddWithValue calls must match the column list.
        Dim myCommand As New OleDbCommand("INSERT INTO forumThreads (psName, psEmail, psSubject, psPost, psDate, psLastUpdate, psIP, psRelBcId, psRelTopId) VALUES (?, ?, ?, ?, ?, ?, ?, ?, 0)", myConnection)
        myCommand.Parameters.AddWithValue("?", psName.Text)
        myCommand.Parameters.AddWithValue("?", psEmail.Text)
        myCommand.Parameters.AddWithValue("?", psSubject.Text)
        myCommand.Parameters.AddWithValue("?", psPost.Text)
        myCommand.Parameters.AddWithValue("?", postDate)
        ' The same instant fills both psDate and psLastUpdate.
        myCommand.Parameters.AddWithValue("?", postDate)
        ' The client address is stored with the post.
        myCommand.Parameters.AddWithValue("?", Request.UserHostAddress)
        ' Links the thread to the topic read in Page_Load.
        myCommand.Parameters.AddWithValue("?", thisTopicId)
        myConnection.Open()
        myCommand.ExecuteNonQuery()
        ' The topic shows when it last had a new thread.
        myCommand.CommandText = "UPDATE forumTopics SET bcLastUpdate = ? WHERE bcId = ?"
        ' The insert's eight parameters must be removed, or the update would bind them instead of
        ' the two below.
        myCommand.Parameters.Clear()
        myCommand.Parameters.AddWithValue("?", postDate)
        myCommand.Parameters.AddWithValue("?", thisTopicId)
        myCommand.ExecuteNonQuery()
        myConnection.Close()
        ' Returns to the topic the thread was added to.
        Response.Redirect("topicView.aspx?id=" & thisTopicId)
    End Sub

    public Sub canceller_update(sender As Object, e As System.Web.UI.WebControls.CommandEventArgs)
        ' Leaves without saving anything.
        Response.Redirect("topicView.aspx?id=" & thisTopicId)
    End Sub
    
    ' Error Handler Function
    Public Sub Page_Error(sender As Object, e As EventArgs) 

        ' Clear Response Stream (clear out any controls etc)
        Response.Clear()

        ' And, write primitive HTML:
        Response.Write("<html><head><title>Sorry, an Error has occured</title>" & _
        "<link rel=""stylesheet"" type=""text/css"" href=""client.css"" />" & _
        "</head><body bgcolor=""#ffffff""><p>" & _
        "<font class=""error"">" & _
        "An error has occurred on this page.<p>" & _
        "Please go back and <a class=""pageLink"" href=""javascript:history.back();"">try again</a>" & _
        " or return to the main page to <a class=""pageLink"" href=""forum.aspx"">view all Topics</a>." & _
        "</font></body></html>")

        ' Clear the error from the server
        Server.ClearError()

        ' End processing of this page
        Response.End()
    End Sub

End Class
