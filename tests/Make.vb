' Forum data made through the pages, as their users make it; every name is new, so tests share the forum.
' The tests run one at a time: the positions offered for a topic count the topics there are.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Make
    Function Name(prefix As String) As String
        Return prefix & " " & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ' Adds a topic at the position given, or at the one topicAdd.aspx offers, and returns its id.
    Function Topic(title As String, Optional order As String = Nothing) As Integer
        Dim web As New Browser()
        web.Open("topicAdd.aspx")
        Dim changes As New List(Of String) From {"bcTitle", title, "bcDesc", "about " & title, "submitter", "Add"}
        If order IsNot Nothing Then changes.AddRange({"bcOrder", order})
        web.Submit(changes.ToArray())
        web.Open("thread.aspx")
        Return web.IdOf("value=""", title)
    End Function

    Function Thread(topicId As Integer, subject As String) As Integer
        Dim web As New Browser()
        web.Open("start-thread.aspx?id=" & topicId)
        web.Submit("psName", "ann", "psEmail", "ann@example.org", "psSubject", subject, "psPost", "text of " & subject, "submitter", "Post")
        Return web.IdOf("threadView.aspx?id=", subject)
    End Function

    Function Reply(threadId As Integer, subject As String) As Integer
        Dim web As New Browser()
        web.Open("addReply.aspx?id=" & threadId)
        web.Submit("psName", "bob", "psSubject", subject, "psPost", "text of " & subject, "submitter", "Post")
        web.Open("reply.aspx?id=" & threadId)
        Return web.IdOf("editReply.aspx?id=", subject)
    End Function

    ' True when the first text stands before the second in the page.
    Function Before(html As String, first As String, second As String) As Boolean
        Return html.IndexOf(first) >= 0 AndAlso html.IndexOf(second) > html.IndexOf(first)
    End Function
End Module
