''' <summary>
''' Drives the running site (FORMS_URL) as a browser does: opens a page, then posts its form back
''' with every value a browser sends, the values typed or chosen, and the clicked image button.
''' </summary>
Public Class Browser
    Private ReadOnly client As New Net.Http.HttpClient(New Net.Http.HttpClientHandler With {.CookieContainer = New Net.CookieContainer()})
    Public Html As String
    Public Address As Uri

    Public Function Open(ByVal path As String) As String
        Return Take(client.GetAsync(New Uri(New Uri(Environment.GetEnvironmentVariable("FORMS_URL")), path)).Result)
    End Function

    ''' <summary>Clicks the image button with the ID button; values are pairs of a control's ID and
    ''' the text typed into it or the value of the option chosen.</summary>
    Public Function Click(ByVal button As String, ParamArray values() As String) As String
        Dim form As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Html, "<input ([^>]*)>")
            Dim a = Attributes(m.Groups(1).Value)
            Dim type = If(a.ContainsKey("type"), a("type"), "text")
            If a.ContainsKey("name") AndAlso (type = "hidden" OrElse type = "text" OrElse a.ContainsKey("checked")) Then
                form(a("name")) = If(a.ContainsKey("value"), a("value"), "")
            End If
        Next
        For Each m As Match In Regex.Matches(Html, "<textarea [^>]*name=""([^""]+)""[^>]*>(.*?)</textarea>", RegexOptions.Singleline)
            form(m.Groups(1).Value) = Net.WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        For Each m As Match In Regex.Matches(Html, "<select [^>]*name=""([^""]+)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            Dim options = Regex.Matches(m.Groups(2).Value, "<option ([^>]*)>")
            For Each o As Match In options
                If o.Index = options(0).Index OrElse o.Value.Contains("selected=") Then form(m.Groups(1).Value) = Attributes(o.Groups(1).Value)("value")
            Next
        Next
        For i = 0 To values.Length - 1 Step 2
            form(Name(values(i))) = values(i + 1)
        Next
        form(Name(button) & ".x") = "1"
        form(Name(button) & ".y") = "1"
        Dim action = Net.WebUtility.HtmlDecode(Regex.Match(Html, "<form [^>]*action=""([^""]*)""").Groups(1).Value)
        Return Take(client.PostAsync(New Uri(Address, action), New Net.Http.FormUrlEncodedContent(form)).Result)
    End Function

    ''' <summary>The name that the control with this ID posts under.</summary>
    Public Function Name(ByVal id As String) As String
        Dim m = Regex.Match(Html, "name=""([^""]*\$" & id & ")""")
        Assert.True(m.Success, "no control " & id & " on " & Address.ToString())
        Return m.Groups(1).Value
    End Function

    Private Function Take(ByVal response As Net.Http.HttpResponseMessage) As String
        Html = response.Content.ReadAsStringAsync().Result
        Address = response.RequestMessage.RequestUri
        Assert.True(response.IsSuccessStatusCode, Address.ToString() & ": " & Html)
        ' A browser reads the pages' Polish text right only where the charset is sent.
        Assert.Equal("utf-8", response.Content.Headers.ContentType.CharSet)
        Return Html
    End Function

    Private Shared Function Attributes(ByVal tag As String) As Dictionary(Of String, String)
        Dim a As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(tag, "([\w-]+)=""([^""]*)""")
            a(m.Groups(1).Value) = Net.WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        Return a
    End Function

    ''' <summary>Runs SQL on the site's database, values as @p0, @p1, …; the first value it gives.</summary>
    Public Shared Function Sql(ByVal text As String, ParamArray values() As Object) As Object
        Using c As New MySqlConnector.MySqlConnection("Server=127.0.0.1;Database=forms;User ID=root;Port=" & Environment.GetEnvironmentVariable("FORMS_DB_PORT"))
            c.Open()
            Using cmd As New MySqlConnector.MySqlCommand(text, c)
                For i = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, values(i))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function
End Class
