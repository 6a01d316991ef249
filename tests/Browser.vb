' Uses the forum that forum.sh started, as a browser does: opens a page, and posts its form back
' with the values it shows (view state and the other hidden fields among them).
Public Class Browser
    Private Shared ReadOnly Client As New HttpClient() With {.BaseAddress = New Uri("http://127.0.0.1:8080/")}
    Public Url As Uri
    Public Html As String

    Public Function Open(path As String) As String
        Return Show(Client.GetAsync(path).Result)
    End Function

    ' Posts the form, its values changed or added by the pairs given: name, value, name, value...
    Public Function Submit(ParamArray changes() As String) As String
        Dim form As New Dictionary(Of String, String)
        For Each tag As Match In Regex.Matches(Html, "<input [^>]*>")
            Dim type = Attr(tag.Value, "type")
            If type = "hidden" OrElse type = "text" Then form(Attr(tag.Value, "name")) = Attr(tag.Value, "value")
            If type = "checkbox" AndAlso tag.Value.Contains("checked") Then form(Attr(tag.Value, "name")) = "on"
        Next
        For Each list As Match In Regex.Matches(Html, "<select name=""([^""]*)""[\s\S]*?</select>")
            Dim options = Regex.Matches(list.Value, "<option (selected=""selected"" )?value=""([^""]*)""")
            For Each item As Match In options
                If item.Groups(1).Success OrElse item Is options(0) Then form(list.Groups(1).Value) = item.Groups(2).Value
            Next
        Next
        For Each area As Match In Regex.Matches(Html, "<textarea [^>]*name=""([^""]*)""[^>]*>\r?\n?([\s\S]*?)</textarea>")
            form(area.Groups(1).Value) = WebUtility.HtmlDecode(area.Groups(2).Value)
        Next
        For i = 0 To changes.Length - 1 Step 2
            form(changes(i)) = changes(i + 1)
        Next
        Return Show(Client.PostAsync(Url, New FormUrlEncodedContent(form)).Result)
    End Function

    ' A LinkButton or a grid's sort header or pager link.
    Public Function Click(target As String) As String
        Return Submit("__EVENTTARGET", target)
    End Function

    ' The grid's ImageButton in the row that links to the page given.
    Public Function ClickDelete(rowLink As String) As String
        Dim row = Html.Split("<tr>").First(Function(r) r.Contains(rowLink & """"))
        Dim name = Regex.Match(row, "name=""([^""]*deleter)""").Groups(1).Value
        Return Submit(name & ".x", "1", name & ".y", "1")
    End Function

    ' The id that stands just before the text given: a link's (before is "page.aspx?id=") or an option's (value=").
    Public Function IdOf(before As String, text As String) As Integer
        Return CInt(Regex.Match(Html, Regex.Escape(before) & "(\d+)"">" & Regex.Escape(text) & "<").Groups(1).Value)
    End Function

    Private Function Show(response As HttpResponseMessage) As String
        Url = response.RequestMessage.RequestUri
        Html = response.Content.ReadAsStringAsync().Result
        Assert.DoesNotContain("error has occurred", Html)
        Return Html
    End Function

    Private Shared Function Attr(tag As String, name As String) As String
        Return WebUtility.HtmlDecode(Regex.Match(tag, " " & name & "=""([^""]*)""").Groups(1).Value)
    End Function
End Class
