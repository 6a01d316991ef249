' Shows forum records in a DataGrid that the user can sort, page through and delete from. Sorting
' and paging both rebind the grid through bindData with a sort expression, and paging always
' returns to psDate DESC order. Deleting a post first reads its topic and parent ids, then removes
' the row, then redirects based on whether the topic still has replies.
Imports system
Imports system.configuration
Imports system.web
Imports system.web.UI.WebControls
Imports System.web.UI.HtmlControls
Imports system.Data.OleDb


Partial Public Class viewAllRecords
    Inherits System.Web.UI.Page
    public myIncludes  as new dotForumIncludes.includeFunctions
    Protected messageCenter as htmlgenericcontrol

    protected dotForumDisplay as DataGrid
    
    protected deleter as ImageButton
    Protected ViewByTopic As HyperLink
    Protected viewInitialThread As HyperLink
    Protected topicLink as hyperlink
    protected threadLink as hyperlink
    public thisId, thisTopId, thisRelBcId as Integer


'' -------------------------------------------------->
    sub sortData(sender as Object, e as DataGridSortCommandEventArgs)
    dim thissort as String = e.SortExpression

    dim sortString as String
    dim splitter() as Char = " "
    dim textarray() as String = thissort.Split(splitter) ' string to split over, then element to split
    
    ' A single word means the column is not yet descending. For example, "psDate" becomes "psDate
    ' DESC". On the next click that stored value splits into two parts and becomes "psDate" again,
    ' so the order alternates.
    if textarray.Length = 1 then
        sortString = textarray(0) & " DESC"
    else
        sortString = textarray(0)
    end if
    
    ' Only column 2 stores the toggled expression, so other columns always sort descending.
    dotForumDisplay.Columns(2).SortExpression = sortString
    bindData(sortString)
    end sub

    '' ------------------------------------------------------------------------------------------------------------------>> 
    Sub dotForumDisplay_Paged(sender As Object, e As DataGridPageChangedEventArgs)
        dotForumDisplay.CurrentPageIndex = e.NewPageIndex
        bindData("psDate DESC")
    End Sub 'dotForumDisplay_Paged

    '' ------------------------------------------------------------------------------------------------------------------>
    Sub deleter_update(sender As Object, e As CommandEventArgs)
        dim myConn as new OleDbConnection(configurationsettings.appsettings("forumDSN"))
        dim myCmd as new OleDbCommand("SELECT psRelTopId, psRelBcId FROM forumThreads WHERE psId = ?", myConn)
        ' The parameter stays on the command, so the later DELETE removes the same row that was
        ' just read.
        myCmd.Parameters.Add("psId", OleDbType.Integer).Value = CInt(e.commandArgument)
        myConn.open
        Try
            dim myReader as OleDbDataReader = myCmd.executereader
            myReader.read 
            thisTopId = myReader("psRelTopId") 
            thisRelBcId = myReader("psRelBcId") 
            ' The reader must be closed before the same connection runs the DELETE.
            myReader.close
            myCmd.connection = myConn
            myCmd.commandtext = "DELETE FROM forumThreads WHERE psId = ?"
            myCmd.executeNonQuery
        Finally
            myConn.close
        End Try
        if myIncludes.countReplies(thisTopId) > 0 then
            response.redirect("reply.aspx?id=" & thisTopId)
        Else
            response.redirect("thread.aspx?id=" & thisRelBcId)
        end if 

    End Sub 'deleter_update
End Class
