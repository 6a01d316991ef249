''' <summary>
''' Drives the reply admin pages with Browser against a running site, after seeding topics, threads
''' and replies through the Make helpers. Each test builds its own uniquely named data, so the pages
''' are checked only against what that test created. The tests cover three things. The reply list
''' must show only one thread's replies, newest first, and its Date header must toggle the order.
''' Deleting replies must stay on that list until the last one is gone. An edit saved on
''' editReply.aspx must appear in the reader's thread view.
''' </summary>
Public Class ReplyAdminPages

    <Fact>
    Public Sub ReplyListShowsThreadsRepliesAndSortsByDate()
        Dim topic = Make.Topic(Make.Name("Answered"))
        Dim thread = Make.Thread(topic, Make.Name("Question"))
        Make.Reply(thread, "first answer")
        Make.Reply(thread, "second answer")
        Make.Reply(Make.Thread(topic, Make.Name("Another")), "elsewhere")
        Dim web As New Browser()
        web.Open("reply.aspx?id=" & thread)
        Assert.DoesNotContain("elsewhere", web.Html)
        Assert.True(Make.Before(web.Html, "second answer", "first answer"))
        Assert.Contains("href=""thread.aspx?id=" & topic & """", web.Html)
        ' The Date header is a postback link. The pattern captures its event target from the
        ' HTML-encoded __doPostBack call, where &#39; is the apostrophe, so Click can fire the
        ' sort without hard-coding the control's generated name.
        Dim dated = Regex.Match(web.Html, "__doPostBack\(&#39;([^&]*)&#39;,&#39;&#39;\)"">Date<").Groups(1).Value
        web.Click(dated)
        ' The first click keeps the default newest-first order, and only the second click reverses
        ' it.
        Assert.True(Make.Before(web.Html, "second answer", "first answer"))
        web.Click(dated)
        Assert.True(Make.Before(web.Html, "first answer", "second answer"))
    End Sub

    <Fact>
    Public Sub DeletingRepliesReturnsToRepliesUntilNoneAreLeft()
        Dim topic = Make.Topic(Make.Name("Cleared"))
        Dim thread = Make.Thread(topic, Make.Name("Cleared"))
        Dim first = Make.Reply(thread, "one of two"), second = Make.Reply(thread, "two of two")
        Dim web As New Browser()
        web.Open("reply.aspx?id=" & thread)
        web.ClickDelete("editReply.aspx?id=" & first)
        Assert.Equal("/reply.aspx?id=" & thread, web.Url.PathAndQuery)
        Assert.DoesNotContain("one of two", web.Html)
        web.ClickDelete("editReply.aspx?id=" & second)
        ' With the thread's last reply deleted, the redirect climbs to the owning topic's thread
        ' list instead of an empty reply list.
        Assert.Equal("/thread.aspx?id=" & topic, web.Url.PathAndQuery)
    End Sub

    <Fact>
    Public Sub EditedReplyShowsInThread()
        Dim topic = Make.Topic(Make.Name("Edited"))
        Dim thread = Make.Thread(topic, Make.Name("Edited"))
        Dim reply = Make.Reply(thread, "draft")
        Dim web As New Browser()
        web.Open("editReply.aspx?id=" & reply)
        web.Submit("psPost", "final text", "submitter", "Save")
        Assert.Contains("Reply successfully updated.", web.Html)
        web.Submit("canceller", "Cancel")
        Assert.Equal("/reply.aspx?id=" & thread, web.Url.PathAndQuery)
        web.Open("threadView.aspx?id=" & thread)
        Assert.Contains("final text", web.Html)
        Assert.DoesNotContain("text of draft", web.Html)
        web.Open("editReply.aspx?id=" & reply)
        ' This was the thread's only reply, so deleting it from the edit page lands on the topic's
        ' thread list, just as the last delete does from the reply list.
        web.Click("deleteLink")
        Assert.Equal("/thread.aspx?id=" & topic, web.Url.PathAndQuery)
    End Sub

End Class
