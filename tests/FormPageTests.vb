''' <summary>
''' End-to-end tests drive the form details page through the Browser helper and check both the
''' returned HTML and the database. Each test either seeds its own form with SampleForm or builds
''' one through the start page, then opens details.aspx by id and clicks image buttons, passing
''' field name and value pairs. SampleForm writes the rows straight into the tables, so the only
''' state tests share is the database. The edit tests click ibGoEdit before ibSave or ibUndo on the
''' same Browser, so those clicks post from the edit view it returned.
''' </summary>
Public Class FormPageTests

    ''' <summary>A form with a label, a required text box of 3 rows with a pattern, and a drop-down
    ''' with two values; the form's id.</summary>
    Friend Shared Function SampleForm(ByVal name As String) As Integer
        ' Only the name and a fixed date range are set; the new id comes back from the trailing
        ' SELECT LAST_INSERT_ID().
        Dim id As Integer = Browser.Sql("INSERT INTO forms (nazwa, date_start, date_stop) VALUES (@p0, '2026-02-01', '2026-02-28'); SELECT LAST_INSERT_ID()", name)
        ' One insert serves all three fields: @p0 form id, @p1 type, @p2 name, @p3 label, @p4
        ' height in rows, @p5 pattern, @p6 required flag, @p7 position; width 30 and the other
        ' columns are fixed.
        Dim field = "INSERT INTO form_fields (ID_form, f_type, f_name, f_label, value_type, c_width, c_height, c_minwidth, c_maxwidth, c_regexp, validate, required, pos) VALUES (@p0, @p1, @p2, @p3, 'text', 30, @p4, 0, 25, @p5, 1, @p6, @p7); SELECT LAST_INSERT_ID()"
        Browser.Sql(field, id, "label", "naglowek", "Dane osobowe", 1, "", 0, 1)
        Browser.Sql(field, id, "textbox", "uwagi", "Uwagi", 3, "[a-z]+", 1, 2)
        Dim fid As Integer = Browser.Sql(field, id, "dropdown", "miasto", "Miasto", 1, "", 0, 3)
        ' Positions run against insertion order (Kraków 2, Gdańsk 1), so the Gdańsk-first checks
        ' elsewhere show that lists follow pos.
        Browser.Sql("INSERT INTO form_values (ID_field, f_label, f_sel, pos) VALUES (@p0, 'Kraków', 0, 2), (@p0, 'Gdańsk', 0, 1)", fid)
        Return id
    End Function

    <Fact>
    Public Sub CreateFormFromTheStartPage()
        ' A GUID suffix keeps the name unique, so the search below matches this form and not one
        ' left by an earlier run.
        Dim name = "Nowy " & Guid.NewGuid().ToString("N")
        Dim b As New Browser()
        Dim html = b.Open("")
        html = b.Open(Regex.Match(html, "href=""(details\.aspx)""").Groups(1).Value)
        ' The stop date is posted empty, so a form is saved without one.
        html = b.Click("ibSave", "tbNazwa", name, "tbDateStart", "2026-05-01", "tbDateStop", "")
        ' After saving, the browser ends on the new form's own address with a numeric ID.
        Assert.Matches("details\.aspx\?ID=\d+$", b.Address.ToString())
        Assert.Contains("<b>" & name & "</b>", html)
        Assert.Contains("2026-05-01", html)
        b.Open("search.aspx")
        Assert.Contains(">" & name & "</a>", b.Click("ibSearch", "tbSrchNaz", name))
    End Sub

    <Fact>
    Public Sub SeeAFormWithItsFieldsValuesAndPreview()
        Dim id = SampleForm("Zobacz")
        Dim html = New Browser().Open("details.aspx?ID=" & id)
        Assert.Contains("<b>Zobacz</b>", html)
        Assert.Contains("2026-02-01", html)
        Assert.Contains("2026-02-28", html)
        Assert.Matches("<b>uwagi</b> Uwagi \(textbox\)", html)
        ' Gdańsk must come first because its pos is 1, although it was inserted second.
        Assert.Matches("Gdańsk</a></li><li>.*Kraków</a>", html)
        ' (.|\n)* lets the match cross line breaks between the preview heading and the textbox
        ' label, which . alone does not.
        Assert.Matches("<h3>Podgląd</h3>(.|\n)*<B>Uwagi</B>", html)
    End Sub

    <Fact>
    Public Sub FieldListLinksToTheEditorsAndShowsAddLinks()
        Dim id = SampleForm("Lista")
        Dim html = New Browser().Open("details.aspx?ID=" & id)
        ' Editor links sit HTML-encoded inside the markup, hence &quot; and &amp;; the captured
        ' types give the list order, which follows pos 1 to 3.
        Dim fields = Regex.Matches(html, "openWin\(&quot;field\.aspx\?ID=" & id & "&amp;FID=\d+&amp;field=(\w+)")
        Assert.Equal({"label", "textbox", "dropdown"}, fields.Cast(Of Match).Select(Function(m) m.Groups(1).Value))
        ' Only the drop-down has values, so exactly one add-value link, ending right after FID,
        ' appears.
        Assert.Single(Regex.Matches(html, "value\.aspx\?ID=" & id & "&amp;FID=\d+&quot;"))
        ' Each stored value gets its own edit link carrying VID, two in all.
        Assert.Equal(2, Regex.Matches(html, "value\.aspx\?ID=" & id & "&amp;FID=\d+&amp;VID=\d+&amp;field=dropdown").Count)
        For Each type In {"label", "textbox", "dropdown", "checkbox", "radio"}
            Assert.Contains("openWin(""field.aspx?ID=" & id & "&field=" & type & """", html)
        Next
    End Sub

    <Fact>
    Public Sub PreviewShowsTheInputsAlsoAfterAPostback()
        Dim id = SampleForm("Podgląd")
        Dim b As New Browser()
        ' The preview's text box is named tb_ plus the field id, so the id is looked up in order
        ' to type into it.
        Dim fid = Browser.Sql("SELECT ID_field FROM form_fields WHERE ID_form = @p0 AND f_type = 'textbox'", id)
        b.Open("details.aspx?ID=" & id)
        ' The same checks run on the first render and after an ibGoEdit postback, so the preview
        ' must be built both times.
        For Each html In {b.Html, b.Click("ibGoEdit", "tb_" & fid.ToString(), "wpisane")}
            ' Cutting at the preview heading keeps the matches off the field list above it.
            Dim preview = html.Substring(html.IndexOf("<h3>Podgląd"))
            Assert.Matches("<td [^>]*colspan=""2""><B>Dane osobowe</B>", preview)
            ' The 3-row textbox renders as a textarea, with c_width 30 as its cols.
            Assert.Matches("<textarea [^>]*cols=""30"" rows=""3""", preview)
            ' Options follow pos, the first may carry selected, and ó arrives as a numeric entity.
            Assert.Matches("<select [^>]*>\s*<option (selected=""selected"" )?value=""\d+"">Gdańsk</option>\s*<option value=""\d+"">Krak&#243;w</option>", preview)
        Next
        ' What was typed into the preview comes back with the postback.
        Assert.Matches(">\s*wpisane</textarea>", b.Html)
    End Sub

    <Fact>
    Public Sub ChangeAFormOrUndoTheChange()
        Dim id = SampleForm("Przed")
        Dim b As New Browser()
        b.Open("details.aspx?ID=" & id)
        b.Click("ibGoEdit")
        ' ibUndo posts a changed name, yet the old name is shown, so nothing was saved.
        Dim html = b.Click("ibUndo", "tbNazwa", "Porzucona")
        Assert.Contains("<b>Przed</b>", html)
        b.Click("ibGoEdit")
        Assert.Contains("value=""Przed""", b.Html)
        ' An empty start date clears the stored one.
        b.Click("ibSave", "tbNazwa", "Po", "tbDateStart", "", "tbDateStop", "2027-01-31")
        ' A fresh Browser reads back the saved form with no page state left from the edit.
        html = New Browser().Open("details.aspx?ID=" & id)
        Assert.Contains("<b>Po</b>", html)
        Assert.Contains("<tr><td>Od:</td><td></td></tr>", html)
        Assert.Contains("2027-01-31", html)
    End Sub

    <Fact>
    Public Sub AnEmptyNameOrABadDateSavesNothingAndSaysWhy()
        Dim id = SampleForm("Bez zmian")
        Dim b As New Browser()
        b.Open("details.aspx?ID=" & id)
        b.Click("ibGoEdit")
        Assert.Contains("Podaj nazwę.", b.Click("ibSave", "tbNazwa", ""))
        ' A wrong date format is refused with its own message.
        Assert.Contains("Datę podaj jako rrrr-mm-dd.", b.Click("ibSave", "tbNazwa", "Inna", "tbDateStart", "1.02.2026"))
        ' Only the date is posted here; the answer names the bad day rather than an empty name, so
        ' the name posted just before still counts.
        Assert.Contains("Nie ma takiego dnia.", b.Click("ibSave", "tbDateStart", "2026-02-30"))
        ' After three refused saves the stored name and start date are unchanged.
        Assert.Equal("Bez zmian", Browser.Sql("SELECT nazwa FROM forms WHERE ID_form = @p0", id))
        Assert.Equal(New Date(2026, 2, 1), Browser.Sql("SELECT date_start FROM forms WHERE ID_form = @p0", id))
    End Sub

    <Fact>
    Public Sub AnUnknownFormSendsTheUserToTheStartPage()
        Dim b As New Browser()
        ' With no form of this id, the page sends the browser to the start page, recognised by its
        ' search link and root address.
        b.Open("details.aspx?ID=999999")
        Assert.Contains("href=""search.aspx"">Szukaj formularzy</a></td>", b.Html)
        Assert.EndsWith("/", b.Address.ToString())
    End Sub

End Class
