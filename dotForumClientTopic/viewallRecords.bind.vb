Partial Public Class viewAllRecords

    ''' <summary>
    ''' Lists every topic in bcOrder order. The connection is given to the adapter unopened, and
    ''' Fill opens and closes it.
    ''' </summary>
    Public Sub bindData()
        Dim myAdapter As New OleDbDataAdapter()
        myAdapter.SelectCommand = New OleDbCommand("SELECT bcId, bcTitle, bcDesc, bcLastUpdate FROM forumTopics ORDER BY bcOrder", New OleDbConnection(ConfigurationSettings.AppSettings("forumDSN")))
        Dim myDataset As New DataSet()
        myAdapter.Fill(myDataset)
        dotForumDisplay.DataSource = myDataset
        dotForumDisplay.DataBind()
        ' The pager shows only from a full page on.
        If myDataset.Tables(0).Rows.Count < dotForumDisplay.PageSize Then
            dotForumDisplay.PagerStyle.Visible = False
        End If
        ' With zero rows the grid is hidden and a notice shown. The pager check above has already
        ' hidden the pager, since 0 is below any positive PageSize.
        If myDataset.Tables(0).Rows.Count < 1 Then
            dotForumDisplay.Visible = False
            messageCenter.InnerHtml = "<p>There currently are no Topics."
        End If
    End Sub

End Class
