''' <summary>
''' Tests of the start page and the search page, driven through Browser. The search test inserts two
''' forms sharing a random token, then posts patterns to ibSearch and checks which names appear in
''' the results table.
''' </summary>
Public Class SearchTests

    <Fact>
    Public Sub StartPageLinksToSearchAndNewForm()
        Dim b As New Browser()
        Dim html = b.Open("")
        Assert.Contains("href=""search.aspx""", html)
        Assert.Contains("href=""details.aspx""", html)
        Assert.Contains("Raporty", html)
    End Sub

    <Fact>
    Public Sub SearchFindsFormsByWildcardAndListsAllForAnEmptyBox()
        ' Eight characters of a GUID keep these rows apart from others in the shared table.
        Dim token = Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim id = Browser.Sql("INSERT INTO forms (nazwa, date_start) VALUES (@p0, '2026-03-01'); SELECT LAST_INSERT_ID()", token & " ankieta")
        Browser.Sql("INSERT INTO forms (nazwa) VALUES (@p0)", token & " wniosek")
        Dim b As New Browser()
        b.Open("search.aspx")
        ' The * wildcards match the token, any text, then ank, so only one of the two rows fits.
        Dim html = b.Click("ibSearch", "tbSrchNaz", token & "*ank*")
        Assert.Contains("<a href=""details.aspx?ID=" & id.ToString() & """>" & token & " ankieta</a></td><td>2026-03-01</td>", html)
        Assert.DoesNotContain(token & " wniosek", html)
        ' Result rows carry the trh hover handler.
        Assert.Contains("onmouseover=""trh(this,0);""", html)
        ' An empty box lists every form, so both rows come back.
        html = b.Click("ibSearch", "tbSrchNaz", "")
        Assert.Contains(token & " ankieta", html)
        Assert.Contains(token & " wniosek", html)
    End Sub

End Class
