''' <summary>
''' Tests the topic admin pages and the reader's forum list, seeding topics with Make.Topic or
''' adding them through topicAdd.aspx. Ids are read back from rendered links, so the admin list and
''' the forum list can be matched on the same topic. The order test writes into per-row order boxes
''' located by OrderBox. The error test uses a plain HttpClient instead of Browser to read the raw
''' pages.
''' </summary>
Public Class TopicPages

    <Fact>
    Public Sub AddedTopicShowsInAdminAndReaderLists()
        Dim web As New Browser()
        web.Open("topicAdd.aspx")
        ' One position per topic plus one, the last chosen.
        Dim positions = Regex.Matches(web.Html, "<option ").Count
        ' With four existing topics there are five options, and value 5 is selected, placing a new
        ' topic last by default.
        Assert.Contains("selected=""selected"" value=""" & positions & """", web.Html)
        Dim title = Make.Name("Added")
        web.Submit("bcTitle", title, "bcDesc", "description of " & title, "bcOrder", "1", "submitter", "Add")
        Assert.Equal("/topic.aspx", web.Url.AbsolutePath)
        ' The new topic's id is read from its edit link on the admin list, then matched against
        ' its link in the reader's forum list.
        Dim id = web.IdOf("edit.aspx?id=", title)
        web.Open("forum.aspx")
        Assert.Equal(id, web.IdOf("topicView.aspx?id=", title))
        Assert.Contains("description of " & title, web.Html)
    End Sub

    <Fact>
    Public Sub OrderSavedInTopicPageReordersForum()
        Dim first = Make.Name("First"), second = Make.Name("Second")
        ' Both topics start with order 1, so only the values submitted below decide their relative
        ' order.
        Dim firstId = Make.Topic(first, "1"), secondId = Make.Topic(second, "1")
        Dim web As New Browser()
        web.Open("topic.aspx")
        ' Lower order values sort first, so -2 puts the second topic ahead of the first on both
        ' the admin list and the forum.
        web.Submit(OrderBox(web, firstId), "-1", OrderBox(web, secondId), "-2", "submitter", "Update Order")
        Assert.Contains("Order successfully updated.", web.Html)
        ' The delete confirmation prompts are checked again after the order postback.
        Assert.Contains("return confirm(", web.Html)
        Assert.True(Make.Before(web.Html, second, first))
        web.Open("forum.aspx")
        Assert.True(Make.Before(web.Html, second, first))
    End Sub

    <Fact>
    Public Sub DeletedTopicGoesWithItsThreads()
        Dim title = Make.Name("Deleted")
        Dim id = Make.Topic(title, "1")
        Dim thread = Make.Thread(id, Make.Name("Orphan"))
        Dim web As New Browser()
        web.Open("topic.aspx")
        web.ClickDelete("edit.aspx?id=" & id)
        Assert.Equal("/topic.aspx", web.Url.AbsolutePath)
        Assert.DoesNotContain(title, web.Html)
        web.Open("forum.aspx")
        Assert.DoesNotContain(title, web.Html)
        web.Open("threadView.aspx?id=" & thread)
        ' After its topic is deleted, the orphan thread's view is expected to offer the link back
        ' to all topics.
        Assert.Contains("href=""forum.aspx"">View All Topics", web.Html)
    End Sub

    ' The admin pages' error page shows the error as text, request values in it too.
    <Fact>
    Public Sub ErrorPagesShowTheErrorAsText()
        Dim client As New HttpClient() With {.BaseAddress = New Uri("http://127.0.0.1:8080/")}
        ' A non-numeric id makes both edit pages fail, and the quoted request value must appear
        ' HTML-encoded in the error text.
        Assert.Contains("&quot;abc&quot;", client.GetStringAsync("edit.aspx?id=abc").Result)
        Assert.Contains("&quot;abc&quot;", client.GetStringAsync("editReply.aspx?id=abc").Result)
        Dim form As New FormUrlEncodedContent({New KeyValuePair(Of String, String)("bcTitle", "Use <b> tags")})
        Assert.Contains("&lt;b&gt;", client.PostAsync("topicAdd.aspx", form).Result.Content.ReadAsStringAsync().Result)
    End Sub

    ' The order box in the row of the topic given.
    Private Function OrderBox(web As Browser, topicId As Integer) As String
        ' The pattern finds the hidden id field whose value is the topic id, keeps its name prefix
        ' (the row's naming container), and appends $bcOrder. It relies on name coming before
        ' value inside that tag.
        Return Regex.Match(web.Html, "name=""([^""]*)\$bcId""[^>]*value=""" & topicId & """").Groups(1).Value & "$bcOrder"
    End Function

End Class
