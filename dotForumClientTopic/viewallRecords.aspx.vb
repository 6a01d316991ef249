' Shows records in a paged DataGrid: the first request binds the grid once, and each page change
' stores the chosen page index on the grid before rebinding.
Option Explicit On
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls

Partial Public Class viewAllRecords
    Inherits System.Web.UI.Page
    Public myIncludes As New dotForumIncludes.includeFunctions
    Protected dotForumDisplay As DataGrid
    Protected messageCenter, threadLink As System.Web.UI.HtmlControls.HtmlGenericControl

    Public pageTitle As String = " .: ELVONEX Asp.Net Forum 2004 :. "
    Public pageDesc As String = "ELVONEX Asp.Net Forum 2004"
    Public pageKeys As String = ".net, asp.net, asp, visual basic, microsoft, elvonex, programming, server, clr, net, discussion, forum, discussion board, free, source code, open source"

    Public Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Postbacks skip binding here; a page change rebinds in dotForumDisplay_Paged instead.
        If Not Page.IsPostBack Then
            Call bindData()
        End If
    End Sub

    Public Sub dotForumDisplay_Paged(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs)
        ' Setting the index before bindData makes the rebind show the newly chosen page.
        dotForumDisplay.CurrentPageIndex = e.NewPageIndex
        Call bindData()
    End Sub

End Class
