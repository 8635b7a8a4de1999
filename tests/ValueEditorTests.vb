''' <summary>
''' Tests of value.aspx, the editor for one drop-down value. Each test seeds a form through
''' FormPageTests.SampleForm, opens the add or edit page for its drop-down, clicks save or delete,
''' and reads the stored values back. A successful save or delete answers with a page holding
''' window.close(), which Closed matches. Values renders the list as position, label and a star for
''' the selected flag, so one string compares order, labels and selection together.
''' </summary>
Public Class ValueEditorTests

    Private Const Closed = "window.close();"

    ''' <summary>The value page of a sample form's drop-down field (values Gdańsk, Kraków).</summary>
    Private Shared Function SampleField(ByRef id As Integer, ByRef fid As Integer) As String
        id = FormPageTests.SampleForm("Wartości")
        fid = Browser.Sql("SELECT ID_field FROM form_fields WHERE ID_form = @p0 AND f_type = 'dropdown'", id)
        Return "value.aspx?ID=" & id & "&FID=" & fid
    End Function

    Private Shared Function Values(ByVal fid As Integer) As Object
        ' Example: Gdańsk at pos 1 and a selected Kraków at pos 2 give "1Gdańsk 2Kraków*"; with no
        ' rows GROUP_CONCAT gives NULL.
        Return Browser.Sql("SELECT GROUP_CONCAT(CONCAT(pos, f_label, IF(f_sel, '*', '')) ORDER BY pos SEPARATOR ' ') FROM form_values WHERE ID_field = @p0", fid)
    End Function

    <Fact>
    Public Sub AddAValueAtAChosenPosition()
        Dim id, fid As Integer, page = SampleField(id, fid)
        Dim b As New Browser()
        ' On a new value the position list defaults to one past the last, 3 here.
        Assert.Matches("<option selected=""selected"" value=""3"">3</option>\s*</select>", b.Open(page))
        ' Position 2 pushes Kraków to 3, and DlReq True marks the new value selected.
        Assert.Contains(Closed, b.Click("ibSaveVal", "tbWartValue", "Warszawa", "DlKol", "2", "DlReq", "True"))
        Assert.Equal("1Gdańsk 2Warszawa* 3Kraków", Values(fid))
        Dim html = b.Open("details.aspx?ID=" & id)
        Assert.Matches("Gdańsk</a></li><li>.*Warszawa</a></li><li>.*Kraków</a>", html)
        ' The preview's select follows the new order too.
        Assert.Matches(">Gdańsk</option>\s*<option value=""\d+"">Warszawa</option>", html)
    End Sub

    <Fact>
    Public Sub ChangeAValue()
        Dim id, fid As Integer, page = SampleField(id, fid)
        Dim vid = Browser.Sql("SELECT ID_value FROM form_values WHERE ID_field = @p0 AND f_label = 'Kraków'", fid)
        ' Kraków is marked selected first, so a plain resave can be seen to keep the flag.
        Browser.Sql("UPDATE form_values SET f_sel = 1 WHERE ID_value = @p0", vid)
        Dim b As New Browser()
        Dim html = b.Open(page & "&VID=" & vid.ToString() & "&field=dropdown")
        Assert.Contains("value=""Kraków""", html)
        Assert.Matches("<option selected=""selected"" value=""2"">2</option>", html)
        ' Saving without changes keeps the label, position 2 and the flag.
        Assert.Contains(Closed, b.Click("ibSaveVal"))
        Assert.Equal("1Gdańsk 2Kraków*", Values(fid))
        b.Open(page & "&VID=" & vid.ToString() & "&field=dropdown")
        ' Moving the value to position 1 shifts Gdańsk down to 2, and the flag stays with the
        ' renamed value.
        Assert.Contains(Closed, b.Click("ibSaveVal", "tbWartValue", "Kielce", "DlKol", "1"))
        Assert.Equal("1Kielce* 2Gdańsk", Values(fid))
    End Sub

    <Fact>
    Public Sub DeleteAValue()
        Dim id, fid As Integer, page = SampleField(id, fid)
        Dim vid = Browser.Sql("SELECT ID_value FROM form_values WHERE ID_field = @p0 AND f_label = 'Gdańsk'", fid)
        Dim b As New Browser()
        b.Open(page & "&VID=" & vid.ToString() & "&field=dropdown")
        Assert.Contains(Closed, b.Click("ibDelVal"))
        ' Deleting Gdańsk at pos 1 renumbers Kraków from 2 to 1.
        Assert.Equal("1Kraków", Values(fid))
        Assert.DoesNotContain("Gdańsk", b.Open("details.aspx?ID=" & id))
        ' The editor of the deleted value, opened again as from another window, no longer offers delete.
        Assert.DoesNotContain("ibDelVal", b.Open(page & "&VID=" & vid.ToString() & "&field=dropdown"))
    End Sub

    <Fact>
    Public Sub AFieldOfAnotherFormOrAnEmptyLabelSavesNothing()
        Dim id, fid As Integer, page = SampleField(id, fid)
        Dim other = FormPageTests.SampleForm("Inny")
        Dim b As New Browser()
        ' The drop-down's FID under another form's ID is refused with a redirect to the start
        ' page.
        b.Open("value.aspx?ID=" & other & "&FID=" & fid)
        Assert.EndsWith("/", b.Address.ToString())
        b.Open(page)
        ' An empty label brings a message, and the stored values stay as seeded.
        Assert.Contains("Podaj wartość.", b.Click("ibSaveVal", "tbWartValue", ""))
        Assert.Equal("1Gdańsk 2Kraków", Values(fid))
    End Sub

End Class
