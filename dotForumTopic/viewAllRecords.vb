Imports System.Data.Oledb
Imports System.Configuration
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports dotForumIncludes

Public Class viewAllRecords : Inherits System.Web.UI.Page
    Public myIncludes As New includeFunctions
    Protected dotForumDisplay As System.Web.UI.WebControls.DataGrid
    Protected bcId As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected bcOrder As System.Web.UI.WebControls.TextBox
    Protected bcLock As System.Web.UI.WebControls.Label
    Protected messageCenter As HtmlControls.HtmlGenericControl
    Protected deleter As ImageButton
    Protected submitter As Button

    '-- ////////////////////////////////////////////////////////////
    'This method simply binds the data to the datagrid.
    Sub Page_Load(Sender As Object, E As EventArgs)
        ' Runs only on first load. Postbacks rebuild the grid from view state or from their own
        ' handlers.
        If Not Page.isPostBack Then
            bindData()
        End If
    End Sub

    '-- ////////////////////////////////////////////////////////////
    'This method binds the datagrid with the open database fields.
    Sub bindData()
            '******************************************************************************
            'The below lines are the basic lines needed to open a database connection.
            'the SQL command as well as the datatable are passed thru the ADO object
            'while the datagrid is in turn given the DataSource and bound.
            '******************************************************************************
        Dim myConnection As New OleDbConnection(ConfigurationSettings.AppSettings("forumDSN"))
        ' Left(bcTitle, 100) cuts titles to 100 characters. The alias keeps the column name
        ' bcTitle for the grid's bindings. Rows are sorted by bcOrder, the value this page edits.
        Dim myCommand As New OleDbCommand("SELECT bcId, Left(bcTitle, 100) As bcTitle, bcOrder, bcLastUpdate, bcLock FROM forumTopics ORDER BY bcOrder", myConnection)
        Dim myAdapter As New OleDbDataAdapter()
        myAdapter.SelectCommand = myCommand
        Dim myDataset As New DataSet()
        myAdapter.Fill(myDataset)
        dotForumDisplay.DataSource = myDataset
        dotForumDisplay.DataBind()
            '******************************************************************************
            'This logic checks to see if a the current posted item is to be deleted.
            'If it is, the user is prompted with a confirm dialog to confirm deletion.
            '******************************************************************************
        Dim dgItem As DataGridItem
        Dim confirmDelete As ImageButton
        ' The grid items exist only after DataBind, and each rebind (paging, saving the order)
        ' makes new ones, so this loop follows it.
        For Each dgItem In dotForumDisplay.Items
            confirmDelete = CType(dgItem.FindControl("deleter"), ImageButton)
            ' The browser confirm returns false on cancel, which stops the postback, so
            ' deleter_update never runs.
            confirmDelete.Attributes("onClick") = "return confirm('Are you sure you would like to delete this Topic?\nCAUTION: This will also delete all Threads AND Replies in this Topic.')"
        Next
            '******************************************************************************
            'This if statement checks to see if the number of Topics are less than the
            'PageSize. If they are then the pager style is not set to visible.
            '******************************************************************************
        If myDataset.Tables(0).Rows.Count < dotForumDisplay.PageSize Then
            dotForumDisplay.PagerStyle.Visible = False
        End If
            '******************************************************************************
            'This if statement checks to see if the datatable returns any rows.
            'If there are zero rows returned then this logic is performed, which makes
            'the datagrid invisible as well as prints out a message saying that there
            'are no Topics to be displayed.
            '******************************************************************************
        If myDataset.Tables(0).Rows.Count < 1 Then
            dotForumDisplay.Visible = False
            submitter.Visible = False
            messageCenter.InnerHtml = "<p>There currently are no Topics.<p>Please <a class=""pageLink"" href=""topicAdd.aspx"">Add a New Topic</a> for discussion."
        End If
    End Sub

    '-- /////////////////////////////////////////////////////////////
    'This method handles the paging functionality of the datagrid.
    Sub dotForumDisplay_Paged(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs)
        ' The page index must be set before rebinding, or the grid renders the old page.
        dotForumDisplay.CurrentPageIndex = e.NewPageIndex
        bindData()
    End Sub

    '-- /////////////////////////////////////////////////////////////
    'This method handles the onDelete aspect of the form
    Sub deleter_update(ByVal sender As Object, ByVal e As CommandEventArgs)

            '******************************************************************************
            'The below lines are the basic lines needed to open a database connection.
            'The command argument holds the unique topic id that identifies the
            'records to be deleted and the SQL command is established.
            '******************************************************************************
        Dim myConnection As New OleDbConnection(ConfigurationSettings.AppSettings("forumDSN"))
        Dim myCommand As New OleDbCommand("DELETE FROM forumTopics WHERE bcId = ?", myConnection)
        ' OLE DB parameters are matched by position, not by name. The "?" name has no effect.
        myCommand.Parameters.AddWithValue("?", e.CommandArgument)

            '******************************************************************************
            'This method allows the connection to open and issues the SQL statement.
            'The connection is then closed so no further negative resources are consumed.
            'Then send me back to the root page.
            '******************************************************************************
        myConnection.Open()
        myCommand.ExecuteNonQuery()

        ' The parameter added above stays on the command, so this single "?" binds the same topic
        ' id.
        myCommand.CommandText = "DELETE FROM forumThreads WHERE psRelBcId = ?"
        myCommand.ExecuteNonQuery()
        myConnection.Close()
        ' The redirect ends this request, so the grid is not rebound here.
        Response.Redirect("topic.aspx")
    End Sub

    '-- ////////////////////////////////////////////////////////////
    'This method actualy loops thru the datagrid items and updates those fields that are currnetly visible.
    Sub submitter_update(ByVal sender As Object, ByVal e As CommandEventArgs)
            '******************************************************************************
            'The below lines are the basic lines needed to open a database connection.
            '******************************************************************************
        Dim myConnection As New OleDbConnection(ConfigurationSettings.AppSettings("forumDSN"))
        Dim myCommand As New OleDbCommand()

        myConnection.Open()

        Dim Item As DataGridItem
        Dim PId As String
        Dim POrder As String

        Try
                '******************************************************************************
                'This For Next loop goes through each member of the collection, which just
                'happens to be datagrid items
                '******************************************************************************
            For Each Item In dotForumDisplay.Items
                ' The hidden bcId field carries each row's key. Only rows on the current page are
                ' visited.
                PId = CType(Item.FindControl("bcId"), HtmlControls.HtmlInputHidden).Value
                POrder = CType(Item.FindControl("bcOrder"), TextBox).Text
                myCommand.Connection = myConnection
                myCommand.CommandText = "UPDATE forumTopics SET bcOrder = ? WHERE bcId = ?"
                ' The same command is reused for every row. Without clearing, parameters from earlier
                ' rows would pile up ahead of these.
                myCommand.Parameters.Clear()
                ' The order must match the placeholders: the new bcOrder for SET first, then bcId for
                ' WHERE.
                myCommand.Parameters.AddWithValue("?", POrder)
                myCommand.Parameters.AddWithValue("?", PId)
                myCommand.ExecuteNonQuery()
                ' The message is set inside the loop, so it only appears when at least one row was
                ' updated.
                messageCenter.InnerHtml = "Order successfully updated."
            Next Item
        Finally
            myConnection.Close()
        End Try
        ' Rebinding shows the topics in their new order.
        bindData()

    End Sub

End Class
