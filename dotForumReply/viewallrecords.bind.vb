Partial Public Class viewAllRecords

    Sub Page_Load(sender As Object, e As EventArgs)
        ' sortData, paging and deleter_update read the thread on every request.
        thisId = CInt(Request.QueryString("id"))
        If Not Page.IsPostBack Then
            ' On the first load the replies are listed newest first. Later requests rebind through
            ' their own handlers.
            bindData("psDate DESC")
            dim myConn as new OleDbConnection(configurationsettings.appsettings("forumDSN"))
            ' This looks up the thread's topic id so that topicLink leads back to that topic's
            ' thread list. If the id matches no row, ExecuteScalar gives Nothing, which & turns
            ' into "", so the link ends in "id=".
            dim myCmd as new OleDbCommand("SELECT psRelBcId FROM forumThreads WHERE psId = ?", myConn)
            myCmd.Parameters.AddWithValue("?", thisId)
            myConn.open
            topicLink.NavigateUrl = "thread.aspx?id=" & myCmd.executeScalar
            myConn.close
            threadLink.NavigateUrl = "threadEdit.aspx?id=" & thisId
        End If
    End Sub

    ''' <summary>
    ''' sortString is pasted into ORDER BY as text, so it must be a column and direction such as
    ''' "psDate DESC". thisId goes in as a positional parameter instead.
    ''' </summary>
    Sub bindData(sortString As String)
        dim myConn as new OleDbConnection(configurationsettings.appsettings("forumDSN"))
        dim myAdapter as new OleDbDataAdapter()
        ' Only rows whose psRelTopId equals thisId are listed: the thread's replies, not the
        ' thread's own row.
        myAdapter.SelectCommand = new OleDbCommand("SELECT psId, psName, psSubject, psDate FROM forumThreads WHERE psRelTopId = ? ORDER BY " & sortString, myConn)
        myAdapter.SelectCommand.Parameters.AddWithValue("?", thisId)
        dim myDataset as new DataSet()
        myAdapter.Fill(myDataset)
        dotForumDisplay.DataSource = myDataset
        dotForumDisplay.DataBind()
        ' The pager shows only from a full page on.
        if myDataset.Tables(0).Rows.Count < dotForumDisplay.PageSize then
            dotForumDisplay.PagerStyle.Visible = False
        end if
        if myDataset.Tables(0).Rows.Count < 1 then
            dotForumDisplay.Visible = False
            messageCenter.InnerHtml = "<p>There currently are no Replies to this Thread."
        end if
    End Sub

End Class
