''' <summary>
''' Each test drives the field editor popup on the running site through Browser. It opens
''' field.aspx, clicks an image button and expects the reload script in the response, then checks
''' the result on details.aspx or directly in the database with Browser.Sql. Each test first makes
''' its own sample form, so the tests share no fields.
''' </summary>
Public Class FieldEditorTests

    ''' <summary>
    ''' This line is from the script that reloads the popup's opener. Finding it in a click's
    ''' response is taken as the save or delete having succeeded.
    ''' </summary>
    Private Const Reload = "window.opener.location.href = cl;"

    <Fact>
    Public Sub AddAFieldOfEachType()
        Dim id = FormPageTests.SampleForm("Pola")
        Dim b As New Browser()
        b.Open("field.aspx?ID=" & id & "&field=label")
        Assert.Contains(Reload, b.Click("ibAddText", "tbTxtFName", "Sekcja", "tbTxtLabel", "Druga część"))
        b.Open("field.aspx?ID=" & id & "&field=textbox")
        Assert.Contains(Reload, b.Click("ibAddTextBox", "tbTBFName", "Opis", "tbTBLabel", "Opis sprawy", "tbTBCols", "20", "tbTBRows", "4"))
        For Each type In {"dropdown", "radio", "checkbox"}
            b.Open("field.aspx?ID=" & id & "&field=" & type)
            Assert.Contains(Reload, b.Click("ibAddDropRadioChk", "tbDropRadioChkFName", type & "1", "tbDropRadioChkLabel", "Lista " & type))
        Next
        Dim html = b.Open("details.aspx?ID=" & id)
        ' The pattern fixes the order of fields on the details page: miasto first, then the new
        ' fields in the order they were added. (.|\n) lets the match span lines.
        Assert.Matches("<b>miasto</b>(.|\n)*<b>sekcja</b> Druga część \(label\)(.|\n)*<b>opis</b> Opis sprawy \(textbox\)" &
                       "(.|\n)*<b>dropdown1</b>(.|\n)*<b>radio1</b>(.|\n)*<b>checkbox1</b>", html)
        ' The page is cut at the preview heading so the checks below look only at the rendered
        ' preview.
        Dim preview = html.Substring(html.IndexOf("<h3>Podgląd"))
        Assert.Matches("<textarea [^>]*cols=""20"" rows=""4""", preview)
        Assert.Contains("<B>Lista checkbox</B>", preview)
    End Sub

    <Fact>
    Public Sub ChangeAField()
        Dim id = FormPageTests.SampleForm("Zmiana pola")
        Dim fid = Browser.Sql("SELECT ID_field FROM form_fields WHERE ID_form = @p0 AND f_name = 'uwagi'", id)
        Dim b As New Browser()
        Dim html = b.Open("field.aspx?ID=" & id & "&FID=" & fid & "&field=textbox")
        Assert.Contains("value=""Uwagi""", html)
        ' The value attribute comes before the control's name in the rendered input, so this ties
        ' the value 3 to the rows box.
        Assert.Matches("value=""3""[^>]*tbTBRows", html)
        Assert.Matches("value=""25""[^>]*tbTBMaxWidth", html)
        Assert.Contains(Reload, b.Click("ibAddTextBox", "tbTBLabel", "Komentarz", "tbTBRows", "5"))
        ' Only the label and the rows were typed, so max width, validate, required and pos must
        ' still hold their stored values.
        Assert.Equal("Komentarz|5|25|1|1|2", Browser.Sql("SELECT CONCAT_WS('|', f_label, c_height, c_maxwidth, validate, required, pos) FROM form_fields WHERE ID_field = @p0", fid))
    End Sub

    <Fact>
    Public Sub DeleteAFieldWithItsValues()
        Dim id = FormPageTests.SampleForm("Usuwanie pola")
        Dim fid = Browser.Sql("SELECT ID_field FROM form_fields WHERE ID_form = @p0 AND f_name = 'miasto'", id)
        Dim b As New Browser()
        b.Open("field.aspx?ID=" & id & "&FID=" & fid & "&field=dropdown")
        Assert.Contains(Reload, b.Click("ibDelDropRadioChk"))
        ' COUNT(*) comes back as a Long, hence 0L.
        Assert.Equal(0L, Browser.Sql("SELECT COUNT(*) FROM form_values WHERE ID_field = @p0", fid))
        Dim html = b.Open("details.aspx?ID=" & id)
        Assert.DoesNotContain("miasto", html)
        Assert.DoesNotContain("Gdańsk", html)
        ' When the deleted field's FID is opened again, no delete button is shown.
        Assert.DoesNotContain("ibDelDropRadioChk", b.Open("field.aspx?ID=" & id & "&FID=" & fid & "&field=dropdown"))
    End Sub

    <Fact>
    Public Sub AnUnknownFormOrAnEmptyRequiredBoxSavesNothing()
        Dim b As New Browser()
        b.Open("field.aspx?ID=999999&field=label")
        ' An unknown form ID is redirected to the folder root.
        Assert.EndsWith("/", b.Address.ToString())
        Dim id = FormPageTests.SampleForm("Puste pole")
        b.Open("field.aspx?ID=" & id & "&field=label")
        Assert.Contains("Podaj etykietę.", b.Click("ibAddText", "tbTxtFName", "nowe", "tbTxtLabel", ""))
        ' The count is unchanged, so the post with the empty label wrote no row.
        Assert.Equal(3L, Browser.Sql("SELECT COUNT(*) FROM form_fields WHERE ID_form = @p0", id))
    End Sub

End Class
