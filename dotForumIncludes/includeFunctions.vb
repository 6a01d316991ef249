' The functions that the forum's pages share, each page holding one as myIncludes.
Public Class includeFunctions

    ' Threads (opening posts) in a topic.
    Public Function countThreads(ByVal topicId As Integer) As Integer
        Return CInt(lookUp("SELECT COUNT(*) FROM forumThreads WHERE psRelTopId = 0 AND psRelBcId = ?", topicId))
    End Function

    ' Replies to a thread.
    Public Function countReplies(ByVal threadId As Integer) As Integer
        Return CInt(lookUp("SELECT COUNT(*) FROM forumThreads WHERE psRelTopId = ?", threadId))
    End Function

    Public Function getThreadSubject(ByVal threadId As Integer) As String
        Return CStr(lookUp("SELECT psSubject FROM forumThreads WHERE psId = ?", threadId))
    End Function

    Private Function lookUp(ByVal sql As String, ByVal id As Integer) As Object
        Dim myConnection As New OleDbConnection(ConfigurationSettings.AppSettings("forumDSN"))
        Dim myCommand As New OleDbCommand(sql, myConnection)
        myCommand.Parameters.AddWithValue("?", id)
        myConnection.Open()
        lookUp = myCommand.ExecuteScalar()
        myConnection.Close()
    End Function

End Class
