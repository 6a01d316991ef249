Imports System.Data.OleDB 'importing data type declarations
Imports System.Configuration 'imported to grab the DSN from the web.config file

Public Class viewAllThreads
    Inherits System.Web.UI.Page

    'Our includes
    Public myIncludes As New dotForumIncludes.includeFunctions 'Calls our declared includes

    'Declaring Web Controls
    Protected dotForumDisplay As System.Web.UI.WebControls.DataGrid
    Protected messageCenter As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected listTopics As System.Web.UI.WebControls.DropDownList
    Protected sorter As System.Web.UI.WebControls.Button
    Protected deleter As System.Web.UI.WebControls.ImageButton = New System.Web.UI.WebControls.ImageButton

    'Declares variables
    Public thisTopicId As Integer

    Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        'bindData, sortData and paging read the topic on every request
        thisTopicId = CInt(Request.QueryString("id"))
        If Not Page.IsPostBack Then
            Dim topicsAdapter As New OleDbDataAdapter
            topicsAdapter.SelectCommand = New OleDbCommand("SELECT bcId, bcTitle FROM forumTopics ORDER BY bcOrder", New OleDbConnection(ConfigurationSettings.AppSettings("forumDSN")))
            Dim topicsDataset As New DataSet
            topicsAdapter.Fill(topicsDataset)
            listTopics.DataSource = topicsDataset
            listTopics.DataBind()
            listTopics.SelectedIndex = listTopics.Items.IndexOf(listTopics.Items.FindByValue(CStr(thisTopicId)))
            bindData("")
        End If
    End Sub

    Sub bindData(ByVal sortField As String)
        'This Sub fills the DataGrid
        'If sortField = "" then the sort is defaulted to Date psDate

        'Set Defaults
        If sortField = "" Then
            sortField = "psDate DESC"
        End If

        Dim dotForumConnection As New OleDbConnection(ConfigurationSettings.AppSettings("forumDSN")) 'Sets our DSN connection
        Dim allThreadsSQL As String
        If thisTopicId <> Nothing Then
            allThreadsSQL = "SELECT psId, psName, psEmail, Left(psSubject, 80) As psSubject, psDate, psRelBcId, psLastUpdate " & _
                "FROM forumThreads " & _
                "WHERE psRelTopId = 0 " & _
                "AND psRelBcId = " & thisTopicId & _
                " ORDER BY " & sortField
        Else
            allThreadsSQL = "SELECT psId, psName, psEmail, Left(psSubject, 80) As psSubject, psDate, psRelBcId, psLastUpdate " & _
                "FROM forumThreads " & _
                "WHERE psRelTopId = 0 " & _
                "ORDER BY " & sortField
        End If
        Dim allThreadsCMD As New OleDbCommand(allThreadsSQL, dotForumConnection)

        Dim dotForumAdapter As New OleDbDataAdapter 'Declares a new data adapter (connection to the data source)
        dotForumAdapter.SelectCommand = allThreadsCMD
        Dim dotForumDataset As New DataSet 'Declares a new dataset (temporary data holder)
        dotForumAdapter.Fill(dotForumDataset) 'Fills the dataSet with data from the dataAdapter

        dotForumDisplay.DataSource = dotForumDataset 'Sets the data table
        dotForumDisplay.DataBind() 'Binds the data to the table

        'IF fewer records than one page, turn off page buttons
        If dotForumDataset.Tables(0).Rows.Count < dotForumDisplay.PageSize Then 
            dotForumDisplay.PagerStyle.Visible = False 
        End If

        'IF less then 1 record, show error message.
        If dotForumDataset.Tables(0).Rows.Count < 1 Then
            dotForumDisplay.Visible = False
            messageCenter.InnerHtml = "<p>There currently are no Threads in this Topic."
        End If

    End Sub

    public Sub sortData(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs)
        'Gets the sorting flag and sets the dataSource to the Sub bindData

        dim sortFieldAll as string = e.SortExpression
        dim sortArray() As String = sortFieldAll.Split(" ")
        dim sortDirection, sortField, informativeText As String

        If sortArray.Length = 1 Then
            sortField = sortArray(0) & " DESC"
            sortDirection = ", from Newest to Oldest"
        Else
            sortField = sortArray(0)
            sortDirection = ", from Oldest to Newest"
        End If

        If sortArray(0) = "psDate" Then
            dotForumDisplay.Columns(2).SortExpression = sortField
            informativeText = "Sorting by Date Started" & sortDirection
        Else
            dotForumDisplay.Columns(5).SortExpression = sortField
            informativeText = "Sorting by Date of Last Reply" & sortDirection
        End If
        
        messageCenter.InnerHtml = informativeText

        'bind the table
        bindData(sortField)
      
    End Sub

    public Sub dotForumDisplay_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs)
        'Handles the Page selection of the Paged Results
        
        dotForumDisplay.CurrentPageIndex = e.NewPageIndex
        bindData("psDate DESC")

    End Sub

    Public Sub deleter_update(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs)

        Dim dotForumConnection As New OleDbConnection(ConfigurationSettings.AppSettings("forumDSN")) 'Sets our DSN connection

        'find the topic starter out of the db
        Dim selectTopicId As New OleDbCommand("SELECT psRelBcId FROM forumThreads WHERE psId = ?", dotForumConnection)
        selectTopicId.Parameters.Add("?", OleDbType.Integer).Value = e.CommandArgument
        dotForumConnection.Open() 'Opens the Connection to the database

        Dim myTopicId As Integer = selectTopicId.ExecuteScalar
        selectTopicId.Connection = dotForumConnection
        selectTopicId.CommandText = "DELETE FROM forumThreads WHERE psId = ?"
        selectTopicId.ExecuteNonQuery()
        selectTopicId.Connection = dotForumConnection
        selectTopicId.CommandText = "DELETE FROM forumThreads WHERE psRelTopId = ?"
        selectTopicId.ExecuteNonQuery()
        dotForumConnection.Dispose()

        If myIncludes.countThreads(myTopicId) > 0 Then
            Response.Redirect("thread.aspx?id=" & myTopicId)
        Else
            Response.Redirect("topic.aspx")
        End If
    End Sub

    Sub sorter_update(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs)
        Response.Redirect("thread.aspx?id=" & listTopics.SelectedItem.Value)
    End Sub

End Class
