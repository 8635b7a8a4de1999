''' <summary>
''' The form page: the form's name and dates, its field list and its preview; with no ID, a new
''' form in the edit panel.
''' </summary>
Public Class forms_form_details
    Inherits TELRIVEL.BasePage

    Protected WithEvents mainHolder As System.Web.UI.WebControls.PlaceHolder

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim cid As Integer, p_label As String = Nothing

        cid = TELRIVEL.FunkcjeWeb.WezInt(TELRIVEL.FunkcjeWeb.WezParam("ID", False, 0), 0)

        If cid = 0 Then
            ' Making a new form needs the "create" right.
            If Not Me.SprCredential("create") Then Response.Redirect("./")
        Else
            Dim mydane As New TELRIVEL.SqlData
            mydane.CreateCommand("ws_form_quick")
            mydane.AddParamToCommand("@ID_form", cid, SqlDbType.Int)
            mydane.ExecuteDataReaderGlobal()
            If mydane.SQLDReader.Read Then p_label = CType(mydane.SQLDReader("nazwa"), String)
            mydane.Dispose()
            mydane = Nothing

            If IsNothing(p_label) Then Response.Redirect("./")
        End If

        ' The controls are added on every request, with oid set before Controls.Add runs their
        ' Init and Load.
        Dim dane As forms_control_details_phonelist = CType(Page.LoadControl("phonelist.ascx"), forms_control_details_phonelist)
        dane.oid = cid
        dane.nazwa = p_label
        mainHolder.Controls.Add(dane)
        If cid = 0 Then Exit Sub

        Dim pola As forms_control_details_fields = CType(Page.LoadControl("fields.ascx"), forms_control_details_fields)
        pola.oid = cid
        mainHolder.Controls.Add(pola)

        Dim podglad As forms_control_details_view = CType(Page.LoadControl("view.ascx"), forms_control_details_view)
        podglad.oid = cid
        mainHolder.Controls.Add(podglad)
    End Sub

End Class
