' Edits one field of a form: the field's kind selects which of three editor rows is shown, and for
' an existing field its stored settings are loaded into that row. `Page_Load` runs `WezDane` and
' then `Poukrywaj` only on the first request. It relies on the public `oid`, `fid` and `field`
' values being set by the time `Load` runs. Each add button gathers its row's inputs into a
' `MyField` and hands it to `Update`, and each delete button calls `Usun`. Both end the response
' with a script that reloads the opener window, so the page never renders again after a save or
' delete.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Mail
Imports System.Data
Imports TELRIVEL

Public Class forms_control_field
    Inherits TELRIVEL.BaseControl

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents tbTxtFName As System.Web.UI.WebControls.TextBox
    Protected WithEvents rfTxtFName As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents ibAddText As System.Web.UI.WebControls.ImageButton
    Protected WithEvents tbTBFName As System.Web.UI.WebControls.TextBox
    Protected WithEvents rfTBFName As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents ibAddTextBox As System.Web.UI.WebControls.ImageButton
    Protected WithEvents tbTBLabel As System.Web.UI.WebControls.TextBox
    Protected WithEvents rfTBLabel As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents tbTBCols As System.Web.UI.WebControls.TextBox
    Protected WithEvents rvTBCols As System.Web.UI.WebControls.RangeValidator
    Protected WithEvents rfTBCols As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents tbTBRows As System.Web.UI.WebControls.TextBox
    Protected WithEvents rvTBRows As System.Web.UI.WebControls.RangeValidator
    Protected WithEvents rfTBRows As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents tbTBMinWidth As System.Web.UI.WebControls.TextBox
    Protected WithEvents rfTBMinWidth As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents rvTBMinWidth As System.Web.UI.WebControls.RangeValidator
    Protected WithEvents tbTBMaxWidth As System.Web.UI.WebControls.TextBox
    Protected WithEvents rfTBMaxWidth As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents rvTBMaxWidth As System.Web.UI.WebControls.RangeValidator
    Protected WithEvents rblTBDataTyp As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents tbTBRegexp As System.Web.UI.WebControls.TextBox
    Protected WithEvents rblTBValidate As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents rblTBReq As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents tbDropRadioChkFName As System.Web.UI.WebControls.TextBox
    Protected WithEvents rfDropName As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents ibAddDropRadioChk As System.Web.UI.WebControls.ImageButton
    Protected WithEvents tbDropRadioChkLabel As System.Web.UI.WebControls.TextBox
    Protected WithEvents rfDropLabel As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents rblDropRadioChkReq As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents lblErr As System.Web.UI.WebControls.Label
    Protected WithEvents trText As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents trTextBox As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents trDropRadioChk As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents trAddErr As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents ibDelText As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ibDelTextBox As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ibDelDropRadioChk As System.Web.UI.WebControls.ImageButton
    Protected WithEvents tbTxtLabel As System.Web.UI.WebControls.TextBox
    Protected WithEvents rvTxtLabel As System.Web.UI.WebControls.RequiredFieldValidator

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Public oid, fid As Integer
    Public field As String
    ''' <summary>
    ''' Filled by `WezDane` on the first request only. The click handlers read the posted controls,
    ''' not this set.
    ''' </summary>
    Dim globDS As DataSet

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' On postbacks the controls keep their posted values and visibility through view state, so
        ' reloading here would overwrite the user's edits before the click handlers read them.
        If Not Page.IsPostBack Then
            WezDane()
            Poukrywaj()
        End If
    End Sub
    ''' <summary>
    ''' Hides all three rows and then shows only the one matching `field`. Validators inside hidden
    ''' rows are skipped by ASP.NET, so only the shown row's rules affect `Page.IsValid`.
    ''' </summary>
    Private Sub Poukrywaj()
        trText.Visible = False
        trTextBox.Visible = False
        trDropRadioChk.Visible = False
        Select Case field
            Case "label"
                trText.Visible = True
            Case "textbox"
                trTextBox.Visible = True
            Case "dropdown", "radio", "checkbox"
                trDropRadioChk.Visible = True
        End Select
    End Sub
    ''' <summary>
    ''' The delete buttons start hidden and become visible only once a stored row is actually
    ''' loaded. A new field (`fid` &lt;= 0) therefore offers no delete.
    ''' </summary>
    Private Sub WezDane()
        ibDelDropRadioChk.Visible = False
        ibDelTextBox.Visible = False
        ibDelText.Visible = False
        ' Converted through `WezInt` with 0 as the fallback argument, so a missing id counts as a
        ' new field and skips the database read.
        If FunkcjeWeb.WezInt(fid, 0) > 0 Then
            Dim db As New SqlData
            db.CreateDataAdapter("ws_form_field_details")
            db.AddParamToAdapter("@ID_field", fid, SqlDbType.Int)
            db.FillDataSet(globDS)
            db.Dispose()
            db = Nothing

            ' A field deleted meanwhile (in another window) gives no row: nothing is loaded and
            ' the delete buttons stay hidden.
            If globDS.Tables(0).Rows.Count = 0 Then Exit Sub

            ' Only the branch for the current kind is filled, matching the single row `Poukrywaj`
            ' leaves visible.
            Select Case field
                Case "label"
                    tbTxtFName.Text = FunkcjeWeb.WezStr(globDS.Tables(0).Rows(0)("f_name"), "", 0)
                    tbTxtLabel.Text = FunkcjeWeb.WezStr(globDS.Tables(0).Rows(0)("f_label"), "", 0)

                    ibDelText.Visible = True
                Case "textbox"
                    tbTBFName.Text = FunkcjeWeb.WezStr(globDS.Tables(0).Rows(0)("f_name"), "", 0)
                    tbTBLabel.Text = FunkcjeWeb.WezStr(globDS.Tables(0).Rows(0)("f_label"), "", 0)
                    ' Integer columns are assigned to `.Text` through implicit conversion, e.g. a
                    ' `c_width` of 40 shows as "40".
                    tbTBCols.Text = FunkcjeWeb.WezInt(globDS.Tables(0).Rows(0)("c_width"), 0)
                    tbTBRows.Text = FunkcjeWeb.WezInt(globDS.Tables(0).Rows(0)("c_height"), 0)
                    tbTBMinWidth.Text = FunkcjeWeb.WezInt(globDS.Tables(0).Rows(0)("c_minwidth"), 0)
                    tbTBMaxWidth.Text = FunkcjeWeb.WezInt(globDS.Tables(0).Rows(0)("c_maxwidth"), 0)
                    tbTBRegexp.Text = FunkcjeWeb.WezStr(globDS.Tables(0).Rows(0)("c_regexp"), "", 0)
                    ' The fallback "text" selects a data type when the column gives nothing.
                    ' Assigning a `SelectedValue` that is not among the list items makes the list
                    ' throw.
                    rblTBDataTyp.SelectedValue = FunkcjeWeb.WezStr(globDS.Tables(0).Rows(0)("value_type"), "text", 0)
                    ' The radio lists hold "1"/"0". `validate` falls back to `False` and
                    ' `required` to `True`, so a null `required` selects "1".
                    rblTBValidate.SelectedValue = IIf(FunkcjeWeb.WezBool(globDS.Tables(0).Rows(0)("validate"), False), "1", "0")
                    rblTBReq.SelectedValue = IIf(FunkcjeWeb.WezBool(globDS.Tables(0).Rows(0)("required"), True), "1", "0")

                    ibDelTextBox.Visible = True
                Case "dropdown", "radio", "checkbox"
                    tbDropRadioChkFName.Text = FunkcjeWeb.WezStr(globDS.Tables(0).Rows(0)("f_name"), "", 0)
                    tbDropRadioChkLabel.Text = FunkcjeWeb.WezStr(globDS.Tables(0).Rows(0)("f_label"), "", 0)
                    rblDropRadioChkReq.SelectedValue = IIf(FunkcjeWeb.WezBool(globDS.Tables(0).Rows(0)("required"), True), "1", "0")

                    ibDelDropRadioChk.Visible = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Labels carry only a name and label. `Update` still sends every other parameter, using
    ''' whatever `MyField` holds for the unset members.
    ''' </summary>
    Private Sub ibAddText_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibAddText.Click
        If Not Page.IsValid Then Exit Sub

        Dim f As New MyField
        ' Names are lower-cased before saving, e.g. "Email" becomes "email". Labels keep their
        ' case.
        f.name = FunkcjeWeb.WezStr(tbTxtFName.Text, "", 0).ToLower
        f.label = FunkcjeWeb.WezStr(tbTxtLabel.Text, "", 0)
        Update(f)
    End Sub
    Private Sub ibAddTextBox_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibAddTextBox.Click
        If Not Page.IsValid Then Exit Sub

        Dim f As New MyField
        f.name = FunkcjeWeb.WezStr(tbTBFName.Text, "", 0).ToLower
        f.label = FunkcjeWeb.WezStr(tbTBLabel.Text, "", 0)
        f.value_type = FunkcjeWeb.WezStr(rblTBDataTyp.SelectedValue, "", 0).ToLower
        f.width = FunkcjeWeb.WezInt(tbTBCols.Text, 0)
        f.height = FunkcjeWeb.WezInt(tbTBRows.Text, 0)
        f.min_width = FunkcjeWeb.WezInt(tbTBMinWidth.Text, 0)
        f.max_width = FunkcjeWeb.WezInt(tbTBMaxWidth.Text, 0)
        f.regexp = FunkcjeWeb.WezStr(tbTBRegexp.Text, "", 0)
        ' `validate` and `required` come from the radio values "1"/"0", read as integers and later
        ' sent as bits.
        f.validate = FunkcjeWeb.WezInt(rblTBValidate.SelectedValue, 0)
        f.required = FunkcjeWeb.WezInt(rblTBReq.SelectedValue, 0)
        Update(f)
    End Sub
    Private Sub ibAddDropRadioChk_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibAddDropRadioChk.Click
        If Not Page.IsValid Then Exit Sub

        Dim f As New MyField
        f.name = FunkcjeWeb.WezStr(tbDropRadioChkFName.Text, "", 0).ToLower
        f.label = FunkcjeWeb.WezStr(tbDropRadioChkLabel.Text, "", 0)
        f.required = FunkcjeWeb.WezInt(rblDropRadioChkReq.SelectedValue, 0)
        Update(f)
    End Sub
    Private Sub Update(ByRef f As MyField)
        Dim db As New SqlData
        If IsNothing(fid) OrElse fid <= 0 Then
            db.CreateCommand("ws_form_field_add")
        Else
            db.CreateCommand("ws_form_field_mod")
            db.AddParamToCommand("@ID_field", fid, SqlDbType.Int)
        End If

        db.AddParamToCommand("@ID_form", oid, SqlDbType.Int)
        ' The field kind is written from `field`, not from anything posted, so the stored type
        ' follows the value the host set.
        db.AddParamToCommand("@f_type", field, SqlDbType.NVarChar, 50)
        db.AddParamToCommand("@f_name", f.name, SqlDbType.NVarChar, 50)
        db.AddParamToCommand("@f_label", f.label, SqlDbType.NVarChar, 4000)
        db.AddParamToCommand("@value_type", f.value_type, SqlDbType.NVarChar, 50)
        db.AddParamToCommand("@c_width", f.width, SqlDbType.Int)
        db.AddParamToCommand("@c_height", f.height, SqlDbType.Int)
        db.AddParamToCommand("@c_minwidth", f.min_width, SqlDbType.Int)
        db.AddParamToCommand("@c_maxwidth", f.max_width, SqlDbType.Int)
        db.AddParamToCommand("@c_regexp", f.regexp, SqlDbType.NVarChar, 50)
        db.AddParamToCommand("@validate", f.validate, SqlDbType.Bit)
        db.AddParamToCommand("@required", f.required, SqlDbType.Bit)

        ' `@pos` is always sent as -1. Its handling is left to the stored procedure.
        db.AddParamToCommand("@pos", -1, SqlDbType.Int)
        db.ExecuteNonQuery()
        db.Dispose()
        db = Nothing
        f = Nothing

        ' Reassigning the opener's own href reloads the opener so it shows the saved field.
        Dim text As String = ""
        text &= "<SCRIPT>" & vbCrLf
        text &= "<!--" & vbCrLf
        text &= "var cl = window.opener.location.href;" & vbCrLf
        text &= "window.opener.location.href = cl;" & vbCrLf
        text &= "//-->" & vbCrLf
        text &= "</SCRIPT>" & vbCrLf
        ' `Clear` discards any markup already buffered, so the response is only the script.
        ' `Response.End` then stops the page, and nothing after this call runs.
        Response.Clear()
        Response.Write(text)
        Response.End()
    End Sub

    ''' <summary>
    ''' All three delete buttons share `Usun`, since deletion needs only `fid` and `oid`, not the
    ''' field kind.
    ''' </summary>
    Private Sub ibDelText_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibDelText.Click
        Usun()
    End Sub
    Private Sub ibDelTextBox_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibDelTextBox.Click
        Usun()
    End Sub
    Private Sub ibDelDropRadioChk_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibDelDropRadioChk.Click
        Usun()
    End Sub
    ''' <summary>
    ''' Exits without touching the database when `fid` &lt;= 0, so a field that was never saved
    ''' cannot be deleted.
    ''' </summary>
    Private Sub Usun()
        If Not IsNothing(fid) Then
            If fid <= 0 Then Exit Sub
        Else
            Exit Sub
        End If

        Dim db As New SqlData
        db.CreateCommand("ws_form_field_del")
        db.AddParamToCommand("@ID_field", fid, SqlDbType.Int)
        ' `@ID_form` is passed along with `@ID_field`, so the procedure receives both the field
        ' and the form it belongs to.
        db.AddParamToCommand("@ID_form", oid, SqlDbType.Int)
        db.ExecuteNonQuery()
        db.Dispose()
        db = Nothing

        ' Like `Update`, this replaces the response with a script that reloads the opener after
        ' the delete and then ends the page.
        Dim text As String = ""
        text &= "<SCRIPT>" & vbCrLf
        text &= "<!--" & vbCrLf
        text &= "var cl = window.opener.location.href;" & vbCrLf
        text &= "window.opener.location.href = cl;" & vbCrLf
        text &= "alert(cl);" & vbCrLf
        text &= "//-->" & vbCrLf
        text &= "</SCRIPT>" & vbCrLf
        Response.Clear()
        Response.Write(text)
        Response.End()
    End Sub
End Class
