''' <summary>
''' Exercises the reader pages through Browser as a visitor would, building each test's topics,
''' threads and replies with Make so that every name is fresh and the tests can share one forum.
''' Each test opens or submits pages, then checks the HTML returned or the URL it ended on. Every
''' Submit posts back the form of the page that same Browser last showed, so it must follow an Open
''' or an earlier Submit on that Browser.
''' </summary>
Public Class ReaderPages

    <Fact>
    Public Sub StartedThreadShowsInItsTopicOnly()
        Dim topic = Make.Topic(Make.Name("Home")), other = Make.Topic(Make.Name("Elsewhere"))
        Dim subject = Make.Name("Started")
        Dim thread = Make.Thread(topic, subject)
        Dim web As New Browser()
        web.Open("topicView.aspx?id=" & topic)
        Assert.Equal(thread, web.IdOf("threadView.aspx?id=", subject))
        Assert.Contains("href=""start-thread.aspx?id=" & topic & """", web.Html)
        ' Choosing the other topic in listTopics and pressing Go must land on that topic's page,
        ' checked through the final URL's query, and the thread started in the first topic must
        ' not show there.
        web.Submit("listTopics", CStr(other), "sorter", "Go")
        Assert.Equal("?id=" & other, web.Url.Query)
        Assert.DoesNotContain(subject, web.Html)
        Assert.Contains("There currently are no Threads in this Topic.", web.Html)
    End Sub

    <Fact>
    Public Sub EmptySubjectIsRefusedAndNothingSaved()
        Dim topic = Make.Topic(Make.Name("Refusing"))
        Dim web As New Browser()
        web.Open("start-thread.aspx?id=" & topic)
        ' A subject of one space counts as missing. The refusal lists the subject but not the
        ' name, which was given, and reopening the topic shows that no thread was saved.
        web.Submit("psName", "ann", "psSubject", " ", "psPost", "no subject", "submitter", "Post")
        Assert.Contains("<li>a subject", web.Html)
        Assert.DoesNotContain("<li>your name", web.Html)
        web.Open("topicView.aspx?id=" & topic)
        Assert.Contains("There currently are no Threads in this Topic.", web.Html)
    End Sub

    <Fact>
    Public Sub ReplyShowsUnderItsThread()
        Dim topic = Make.Topic(Make.Name("Replied"))
        Dim subject = Make.Name("Asked")
        Dim thread = Make.Thread(topic, subject)
        Dim web As New Browser()
        web.Open("addReply.aspx?id=" & thread)
        Assert.Contains("value=""RE: " & subject & """", web.Html)
        ' psSubject is not passed, so the post carries the prefilled "RE: " value that Browser
        ' read from the text input.
        web.Submit("psName", "bob", "psPost", "the answer", "submitter", "Post")
        Assert.Equal("/threadView.aspx", web.Url.AbsolutePath)
        Assert.True(Make.Before(web.Html, "text of " & subject, "the answer"))
        Assert.Contains("href=""topicView.aspx?id=" & topic & """", web.Html)
    End Sub

    <Fact>
    Public Sub ThreadSortsBothWays()
        Dim subject = Make.Name("Sorted")
        Dim thread = Make.Thread(Make.Topic(Make.Name("Sorting")), subject)
        Make.Reply(thread, "later")
        Dim web As New Browser()
        ' With or=ASC the opening post comes first. Submitting DESC must redirect to a URL ending
        ' in or=DESC, reverse the order and keep DESC selected in sortOrder.
        web.Open("threadView.aspx?id=" & thread & "&or=ASC")
        Assert.True(Make.Before(web.Html, "text of " & subject, "text of later"))
        web.Submit("sortOrder", "DESC", "sorter", "Sort")
        Assert.EndsWith("&or=DESC", web.Url.Query)
        Assert.True(Make.Before(web.Html, "text of later", "text of " & subject))
        Assert.Contains("selected=""selected"" value=""DESC""", web.Html)
        ' Any other order is left out of the query, which lists the thread all the same.
        web.Open("threadView.aspx?id=" & thread & "&or=sideways")
        Assert.True(Make.Before(web.Html, "text of " & subject, "text of later"))
    End Sub

    <Fact>
    Public Sub OpeningThreadCountsView()
        Dim topic = Make.Topic(Make.Name("Viewed"))
        Dim thread = Make.Thread(topic, Make.Name("Read"))
        Dim web As New Browser()
        web.Open("threadView.aspx?id=" & thread)
        web.Open("threadView.aspx?id=" & thread)
        web.Open("topicView.aspx?id=" & topic)
        ' The two opens above should give the thread's row a count of 2. The pattern fixes the
        ' cells in order: the link, the author ann, one cell of any text, and then 2.
        Assert.Matches("threadView.aspx\?id=" & thread & """>[^<]*</a></td><td>ann</td><td>[^<]*</td><td>2</td>", web.Html)
    End Sub

    <Fact>
    Public Sub LongThreadPages()
        Dim thread = Make.Thread(Make.Topic(Make.Name("Paged")), Make.Name("Long"))
        For i = 1 To 10
            Make.Reply(thread, "reply " & i & " of 10")
        Next
        Dim web As New Browser()
        web.Open("threadView.aspx?id=" & thread)
        Assert.Contains("text of reply 9 of 10", web.Html)
        Assert.DoesNotContain("text of reply 10 of 10", web.Html)
        ' This picks the pager's "&gt;" link, whose __doPostBack target sits between HTML-encoded
        ' quotes (&#39;), and posts that target as __EVENTTARGET to reach the next page.
        web.Click(Regex.Match(web.Html, "__doPostBack\(&#39;([^&]*)&#39;,&#39;&#39;\)"">&gt;</a>").Groups(1).Value)
        Assert.Contains("text of reply 10 of 10", web.Html)
        Assert.DoesNotContain("text of reply 9 of 10", web.Html)
    End Sub

End Class
