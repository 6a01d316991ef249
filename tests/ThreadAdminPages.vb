''' <summary>
''' Exercises the topic edit page and the thread list and edit pages through Browser, on data seeded
''' with Make. The topic test saves a new title and position, then follows the page's links to the
''' thread list and deletion. The list test checks that only the chosen topic's threads appear,
''' newest first, and that the Started header toggles between the two announced orders. The last two
''' tests check that deleting or moving a thread carries its replies along. Thread ids are either
''' kept from Make.Thread or read back from the edit links with IdOf.
''' </summary>
Public Class ThreadAdminPages

    <Fact>
    Public Sub EditedTopicKeepsNewTitleAndOrder()
        Dim id = Make.Topic(Make.Name("Before"))
        Dim title = Make.Name("After")
        Dim web As New Browser()
        web.Open("edit.aspx?id=" & id)
        ' One position per topic, its own chosen.
        Dim positions = Regex.Matches(web.Html, "<option ").Count
        ' A topic just made by Make.Topic without an order is expected at the last position. With
        ' five topics the list has five options, and value 5 is the selected one.
        Assert.Contains("selected=""selected"" value=""" & positions & """", web.Html)
        ' Order 1 moves the topic to the first position, which the reload below confirms as the
        ' selected option.
        web.Submit("bcTitle", title, "bcOrder", "1", "submitter", "Save")
        Assert.Contains("Topic successfully updated.", web.Html)
        web.Open("edit.aspx?id=" & id)
        Assert.Contains("value=""" & title & """", web.Html)
        Assert.Contains("selected=""selected"" value=""1""", web.Html)
        web.Click("threadLink")
        Assert.Equal("/thread.aspx?id=" & id, web.Url.PathAndQuery)
        web.Open("edit.aspx?id=" & id)
        web.Click("deleteLink")
        ' AbsolutePath is compared rather than PathAndQuery, so whatever query the topic list
        ' redirect carries does not matter.
        Assert.Equal("/topic.aspx", web.Url.AbsolutePath)
        web.Open("thread.aspx")
        Assert.DoesNotContain(title, web.Html)
    End Sub

    <Fact>
    Public Sub ThreadListShowsTopicsThreadsAndSortsByStart()
        Dim topic = Make.Topic(Make.Name("Listed"))
        Dim older = Make.Name("Older"), newer = Make.Name("Newer"), other = Make.Name("Other")
        Make.Thread(topic, older)
        Make.Thread(topic, newer)
        Make.Thread(Make.Topic(Make.Name("Unlisted")), other)
        Dim web As New Browser()
        web.Open("thread.aspx?id=" & topic)
        Assert.DoesNotContain(other, web.Html)
        Assert.True(Make.Before(web.Html, newer, older))
        ' This captures the postback target of the Started header the same way the reply test
        ' finds its Date header.
        Dim started = Regex.Match(web.Html, "__doPostBack\(&#39;([^&]*)&#39;,&#39;&#39;\)"">Started<").Groups(1).Value
        web.Click(started)
        ' The first click announces newest to oldest, which matches the default order already
        ' checked above.
        Assert.Contains("Sorting by Date Started, from Newest to Oldest", web.Html)
        Assert.True(Make.Before(web.Html, newer, older))
        web.Click(started)
        Assert.Contains("Sorting by Date Started, from Oldest to Newest", web.Html)
        Assert.True(Make.Before(web.Html, older, newer))
    End Sub

    <Fact>
    Public Sub DeletedThreadGoesWithItsReplies()
        Dim topic = Make.Topic(Make.Name("Pruned"))
        Dim kept = Make.Name("Kept"), gone = Make.Name("Gone")
        Make.Thread(topic, kept)
        Dim thread = Make.Thread(topic, gone)
        Make.Reply(thread, "reply to go")
        Dim web As New Browser()
        web.Open("thread.aspx?id=" & topic)
        web.ClickDelete("threadEdit.aspx?id=" & thread)
        Assert.Equal("/thread.aspx?id=" & topic, web.Url.PathAndQuery)
        Assert.DoesNotContain(gone, web.Html)
        Assert.Contains(kept, web.Html)
        web.Open("threadView.aspx?id=" & thread)
        Assert.DoesNotContain("reply to go", web.Html)
        ' With the topic's last thread gone, the admin returns to the topics.
        web.Open("thread.aspx?id=" & topic)
        ' The remaining thread's id is read from its edit link on the page, since Make.Thread's
        ' result was not kept for it.
        web.ClickDelete("threadEdit.aspx?id=" & web.IdOf("threadEdit.aspx?id=", kept))
        Assert.Equal("/topic.aspx", web.Url.AbsolutePath)
    End Sub

    <Fact>
    Public Sub MovedThreadTakesItsRepliesToNewTopic()
        Dim from = Make.Topic(Make.Name("From")), target = Make.Name("To")
        Dim targetId = Make.Topic(target)
        Dim subject = Make.Name("Moved")
        Dim thread = Make.Thread(from, subject)
        Dim reply = Make.Reply(thread, "moved too")
        Dim web As New Browser()
        web.Open("threadEdit.aspx?id=" & thread)
        ' Only the parent topic field is posted, changing the thread's topic to the target.
        web.Submit("psRelBcId", CStr(targetId), "submitter", "Save")
        Assert.Contains("Thread successfully updated.", web.Html)
        ' The saved page now names the target topic in its bcTitle span.
        Assert.Contains("<span id=""bcTitle"">" & target & "<", web.Html)
        web.Click("repliesLink")
        Assert.Equal("/reply.aspx?id=" & thread, web.Url.PathAndQuery)
        web.Open("thread.aspx?id=" & targetId)
        Assert.Contains(subject, web.Html)
        web.Open("editReply.aspx?id=" & reply)
        ' The reply's own edit page also shows the target topic, which proves the reply followed
        ' its thread.
        Assert.Contains("<span id=""bcTitle"">" & target & "<", web.Html)
        web.Open("threadEdit.aspx?id=" & thread)
        web.Click("deleteLink")
        ' Deletion returns to the thread list of the topic the thread was moved to, not the one it
        ' came from.
        Assert.Equal("/thread.aspx?id=" & targetId, web.Url.PathAndQuery)
        Assert.DoesNotContain(subject, web.Html)
    End Sub

End Class
