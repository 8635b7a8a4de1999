' Two pages and their user controls edit a form's fields and the list values of a field, plus a
' search control. Each page first checks the "create" credential. It confirms the form (or form
' and field) exists through a quick stored-procedure lookup, then loads an .ascx control into
' mainHolder and hands it the ids it needs. The value control fills itself from the database on
' first load and shapes its inputs by field type. On save or delete it calls a stored procedure
' and, on success, replaces the whole response with a script that reloads the opener window and
' closes this one. The search control binds the result of a name search to a grid, and MyField and
' MyValue only hold field and value properties.
Imports TELRIVEL

''' <summary>
''' Summary description for forms_form_value.
''' </summary>
Public Class forms_form_value
    Inherits TELRIVEL.BasePage

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents naglowek As System.Web.UI.WebControls.PlaceHolder
    Protected WithEvents stopka As System.Web.UI.WebControls.PlaceHolder
    Protected WithEvents DataList1 As System.Web.UI.WebControls.DataList
    ''' <summary>
    ''' Placeholder that receives the value control created in Page_Load.
    ''' </summary>
    Protected WithEvents mainHolder As System.Web.UI.WebControls.PlaceHolder

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This call is required by the ASP.NET Web Form Designer.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim cid As Integer, fid As Integer, vid As Integer, fname As String
        Dim ftype As String

        ' Response.Redirect with one argument ends the response, so users without the "create"
        ' credential never reach the database lookup below.
        If Not Me.SprCredential("create") Then Response.Redirect("./")

        cid = FunkcjeWeb.WezInt(FunkcjeWeb.WezParam("ID", False, 0), 0)
        fid = FunkcjeWeb.WezInt(FunkcjeWeb.WezParam("FID", False, 0), 0)
        ' VID is passed on unchanged; the control treats a value above zero as editing an existing
        ' value and anything else as adding one.
        vid = FunkcjeWeb.WezInt(FunkcjeWeb.WezParam("VID", False, 0), 0)
        fname = FunkcjeWeb.WezStr(FunkcjeWeb.WezParam("FIELD", False, 0), "", 0).ToLower

        Dim mydane As New SqlData
        Dim p_label As String = Nothing
        Dim nxt As Integer
        Dim mycontrol As forms_control_value

        ' The lookup for this form and field returns the field name, its type and nxt; the name is
        ' used only to tell whether a row came back.
        mydane.CreateCommand("ws_form_field_quick")
        mydane.AddParamToCommand("@ID_form", cid, SqlDbType.Int)
        mydane.AddParamToCommand("@ID_field", fid, SqlDbType.Int)
        mydane.ExecuteDataReaderGlobal()
        If Not IsNothing(mydane.SQLDReader) Then
            If mydane.SQLDReader.Read Then
                p_label = CType(mydane.SQLDReader("nazwa"), String)
                ftype = CType(mydane.SQLDReader("f_type"), String)
                ' nxt becomes the control's highest selectable position, so it sets how many
                ' entries the position list gets.
                nxt = CType(mydane.SQLDReader("nxt"), Integer)
            End If
        End If
        mydane.Dispose()
        mydane = Nothing

        ' p_label stays Nothing when the reader is missing or has no row, so an unknown form or
        ' field sends the user back.
        If IsNothing(p_label) Then Response.Redirect("./")

        ' The cast needs value.ascx to be backed by forms_control_value, or LoadControl's result
        ' cannot be cast.
        mycontrol = CType(Page.LoadControl("value.ascx"), forms_control_value)

        mycontrol.oid = cid
        mycontrol.fid = fid
        mycontrol.vid = vid
        mycontrol.ftype = ftype
        mycontrol.nxt = nxt

        ' The control's public fields must be set before Add: adding a control during the page's
        ' Load makes it catch up on Init and Load at once, and its Page_Load already reads ftype,
        ' nxt and vid.
        mainHolder.Controls.Add(mycontrol)
        mycontrol = Nothing

    End Sub

End Class

''' <summary>
''' Control do edycji forma dla elementu select
''' </summary>
''' <remarks></remarks>
Public Class forms_control_value
    Inherits TELRIVEL.BaseControl

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents tbWartValue As System.Web.UI.WebControls.TextBox
    Protected WithEvents rfVal As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents DlKol As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DlReq As System.Web.UI.WebControls.DropDownList
    Protected WithEvents trKolDef As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents lblErr As System.Web.UI.WebControls.Label
    Protected WithEvents ibDelVal As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ibSaveVal As System.Web.UI.WebControls.ImageButton

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region "Page Atributes"
    ''' <summary>
    ''' The host page assigns these fields on every request before adding the control; they are not
    ''' kept in view state.
    ''' </summary>
    Public oid As Integer
    Public fid As Integer
    Public vid As Integer
    Public nxt As Integer
    Public ftype As String
    ''' <summary>
    ''' Position of the edited value, filled by WezDane; 0 means none was loaded, so Poustawiaj
    ''' falls back to nxt.
    ''' </summary>
    Private pos As Integer
#End Region

#Region "Page Events"
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' WezDane must run before Poustawiaj because Poustawiaj reads pos. On postback neither
        ' runs, and the inputs keep their posted values.
        If Not Page.IsPostBack Then
            WezDane()
            Poustawiaj()
        End If
    End Sub
#End Region

#Region "Page Methods"
    Private Sub Poustawiaj()
        Dim i As Integer

        ' The match is case-sensitive, and any other type leaves the text box and the position row
        ' as the markup defines them.
        Select Case ftype
            Case "label", "textbox"
                ' MaxLength 0 means no length limit. The position row is hidden because these
                ' types have no list entries to order.
                tbWartValue.MaxLength = 0
                tbWartValue.TextMode = Web.UI.WebControls.TextBoxMode.SingleLine
                tbWartValue.Columns = 50
                tbWartValue.Rows = 1
                trKolDef.Visible = False
            Case "dropdown", "radio", "checkbox"
                tbWartValue.MaxLength = 50
                tbWartValue.TextMode = Web.UI.WebControls.TextBoxMode.SingleLine
                tbWartValue.Columns = 50
                tbWartValue.Rows = 1
                trKolDef.Visible = True
                DlKol.Items.Clear()
                ' Positions run from 1 to nxt. An edited value's own position is preselected, else
                ' the last one: with nxt = 4 the list holds "1" to "4" and "4" is selected.
                For i = 1 To nxt
                    DlKol.Items.Add(CType(i, String))
                Next
                ' For example, pos = 2 selects index 1, the item "2". With nxt = 0 the list is
                ' empty and the index becomes -1, which leaves nothing selected.
                DlKol.SelectedIndex = IIf(pos > 0, pos, nxt) - 1
        End Select

    End Sub
    Private Sub WezDane()
        Dim mydane As TELRIVEL.SqlData
        Dim ds As DataSet

        ' Hidden by default, so delete is offered only after an existing value was actually found.
        ibDelVal.Visible = False

        ' A vid above zero edits an existing value. Its label, selected flag and position are
        ' loaded and delete is offered.
        ' Otherwise a new value is being added and delete stays hidden.
        If FunkcjeWeb.WezInt(vid, 0) > 0 Then
            mydane = New TELRIVEL.SqlData()

            mydane.CreateDataAdapter("ws_form_field_value_details")
            mydane.AddParamToAdapter("@ID_value", vid, SqlDbType.Int)
            mydane.FillDataSet(ds)

            mydane.Dispose()
            mydane = Nothing

            ' A value deleted meanwhile (in another window) gives no row: nothing is loaded and
            ' delete stays hidden.
            If ds.Tables(0).Rows.Count = 0 Then Exit Sub

            ' The position list is set afterwards by Poustawiaj, which preselects pos.
            tbWartValue.Text = FunkcjeWeb.WezStr(ds.Tables(0).Rows(0).Item("f_label"), "", 0)
            ' The boolean becomes "True" or "False", so DlReq must offer items with exactly those
            ' values for the assignment to match.
            DlReq.SelectedValue = CType(FunkcjeWeb.WezBool(ds.Tables(0).Rows(0).Item("f_sel"), False), String)
            ' A missing position reads as 0, which Poustawiaj treats like a new value and selects
            ' the last position.
            pos = FunkcjeWeb.WezInt(ds.Tables(0).Rows(0).Item("pos"), 0)

            ibDelVal.Visible = True
        End If

    End Sub
    Private Sub Update()
        ' Validation is re-run here so Update does not depend on the caller having checked it.
        Page.Validate()
        If Not Page.IsValid Then Exit Sub

        Dim mydane As TELRIVEL.SqlData
        Dim err As Integer, msgerr As String, retstr As Integer

        mydane = New TELRIVEL.SqlData()
        ' The same vid rule as in WezDane picks modify or add; only the modify procedure receives
        ' @ID_value.
        If FunkcjeWeb.WezInt(vid, 0) > 0 Then
            mydane.CreateCommand("ws_form_field_value_mod")
            mydane.AddParamToCommand("@ID_value", vid, SqlDbType.Int)
        Else
            mydane.CreateCommand("ws_form_field_value_add")
        End If
        mydane.AddParamToCommand("@ID_field", fid, SqlDbType.Int)
        ' The parameter allows 1000 characters, while Poustawiaj limits list-type labels to 50 in
        ' the browser.
        mydane.AddParamToCommand("@f_label", FunkcjeWeb.WezStr(tbWartValue.Text, "", 0), SqlDbType.VarChar, 1000)
        ' Converts DlReq's "True"/"False" back into the bit stored for the value.
        mydane.AddParamToCommand("@f_sel", FunkcjeWeb.WezBool(DlReq.SelectedValue, False), SqlDbType.Bit)
        mydane.AddParamToCommand("@pos", FunkcjeWeb.WezInt(DlKol.SelectedValue, 0), SqlDbType.Int)
        ' errcode and errmsg are InputOutput parameters the procedure fills. RETURN_VALUE holds
        ' the procedure's return code and decides success below.
        mydane.AddParamToCommand("@errcode", 0, SqlDbType.Int, 4, ParameterDirection.InputOutput)
        mydane.AddParamToCommand("@errmsg", "", SqlDbType.VarChar, 255, ParameterDirection.InputOutput)
        mydane.AddParamToCommand("@RETURN_VALUE", 0, SqlDbType.Int, 4, ParameterDirection.ReturnValue)
        mydane.ExecuteNonQuery()
        ' Output values are read from SQLComm before Dispose, since they are only available on the
        ' executed command.
        err = FunkcjeWeb.WezInt(mydane.SQLComm.Parameters("@errcode").Value, 0)
        msgerr = FunkcjeWeb.WezStr(mydane.SQLComm.Parameters("@errmsg").Value, "", 0)
        retstr = FunkcjeWeb.WezInt(mydane.SQLComm.Parameters("@RETURN_VALUE").Value, 0)
        mydane.Dispose()
        mydane = Nothing

        ' Only a positive return value from the procedure counts as success. When it is zero or
        ' less, the popup stays open with the posted values and shows errmsg.
        If retstr > 0 Then
            Dim sTmp As String = ""
            ' The script reassigns the opener's own address to reload it with the changed values,
            ' then closes this popup window.
            sTmp += "<SCRIPT>" + vbCrLf
            sTmp += "<!--" + vbCrLf
            sTmp += "var cl = window.opener.location.href;" + vbCrLf
            sTmp += "window.opener.location.href = cl;" + vbCrLf
            sTmp += "window.close();" + vbCrLf
            sTmp += "//-->" + vbCrLf
            sTmp += "</SCRIPT>" + vbCrLf
            ' Clear drops any markup already buffered and End stops the page lifecycle, so the
            ' browser receives only the script.
            Response.Clear()
            Response.Write(sTmp)
            Response.End()
        Else
            lblErr.Text = msgerr
        End If

    End Sub
#End Region

    Private Sub ibSaveVal_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibSaveVal.Click
        ' IsValid reflects the validation the framework runs before the click event of a button
        ' that causes validation.
        If Not Page.IsValid Then Exit Sub
        Update()
    End Sub

    Private Sub ibDelVal_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibDelVal.Click

        ' With no existing value there is nothing to delete; the button is also hidden in that
        ' case.
        If FunkcjeWeb.WezInt(vid, 0) <= 0 Then Exit Sub

        Dim mydane As TELRIVEL.SqlData
        Dim err As Integer, msgerr As String

        mydane = New TELRIVEL.SqlData()
        mydane.CreateCommand("ws_form_field_value_del")
        mydane.AddParamToCommand("@ID_value", vid, SqlDbType.Int)
        ' Deletion passes both the value and the field id. Unlike save, success is judged by
        ' errcode being 0, not by the return value.
        mydane.AddParamToCommand("@ID_field", fid, SqlDbType.Int)
        mydane.AddParamToCommand("@errcode", 0, SqlDbType.Int, 4, ParameterDirection.InputOutput)
        mydane.AddParamToCommand("@errmsg", "", SqlDbType.VarChar, 255, ParameterDirection.InputOutput)
        mydane.ExecuteNonQuery()
        err = FunkcjeWeb.WezInt(mydane.SQLComm.Parameters("@errcode").Value, 0)
        msgerr = FunkcjeWeb.WezStr(mydane.SQLComm.Parameters("@errmsg").Value, "", 0)
        mydane.Dispose()
        mydane = Nothing

        If err = 0 Then
            Dim sTmp As String = ""
            sTmp += "<SCRIPT>" + vbCrLf
            sTmp += "<!--" + vbCrLf
            sTmp += "var cl = window.opener.location.href;" + vbCrLf
            sTmp += "window.opener.location.href = cl;" + vbCrLf
            sTmp += "window.close();" + vbCrLf
            sTmp += "//-->" + vbCrLf
            sTmp += "</SCRIPT>" + vbCrLf
            Response.Clear()
            Response.Write(sTmp)
            Response.End()
        Else
            ' On failure the popup stays open and shows the procedure's message.
            lblErr.Text = msgerr
        End If
    End Sub
End Class

''' <summary>
''' Control do przegladania dostępnych form
''' </summary>
''' <remarks></remarks>
Public Class forms_control_search
    Inherits TELRIVEL.BaseControl

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents tdSearch As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdCreate As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdAdmin As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tbSrchNaz As System.Web.UI.WebControls.TextBox
    Protected WithEvents ibSearch As System.Web.UI.WebControls.ImageButton
    Protected WithEvents tdReports As System.Web.UI.HtmlControls.HtmlTableCell


    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub


#End Region

#Region "Page Atributes"
    Protected WithEvents gridFORMS As System.Web.UI.WebControls.DataGrid
#End Region

#Region "Page Events"
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Nothing is loaded on first display, so the grid stays empty until the search button is
        ' clicked.
        If Not Page.IsPostBack Then
        End If
    End Sub

    Private Sub Szukaj()
        Dim mydane As TELRIVEL.SqlData
        mydane = New TELRIVEL.SqlData()
        mydane.CreateCommand("ws_form_search")
        ' An empty search box sends DBNull instead of a pattern.
        If FunkcjeWeb.WezStr(tbSrchNaz.Text, "", 0) <> String.Empty Then
            ' Users type * as a wildcard, and it is turned into SQL's LIKE wildcard %, so "ab*" is
            ' sent as "ab%".
            mydane.AddParamToCommand("@nazwa", FunkcjeWeb.WezStr(tbSrchNaz.Text, "", 0).Replace("*", "%"), SqlDbType.VarChar, 300)
        Else
            mydane.AddParamToCommand("@nazwa", DBNull.Value, SqlDbType.VarChar, 300)
        End If

        ' The grid binds straight from a data reader, so mydane is disposed only after DataBind
        ' has consumed all rows.
        gridFORMS.DataSource = mydane.ExecuteDataReader
        gridFORMS.DataBind()

        mydane.Dispose()
        mydane = Nothing
    End Sub

#End Region

#Region "Page Methods"

#End Region

    Private Sub ibSearch_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibSearch.Click
        Szukaj()
    End Sub

    Private Sub gridFORMS_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridFORMS.ItemDataBound
        ' Only data rows get the hover handlers; header, footer and other row types are skipped.
        ' trh receives 0 when the pointer enters and 1 when it leaves.
        If e.Item.ItemType = Web.UI.WebControls.ListItemType.Item Or e.Item.ItemType = Web.UI.WebControls.ListItemType.AlternatingItem Then
            e.Item.Attributes.Add("onmouseover", "trh(this,0);")
            e.Item.Attributes.Add("onmouseout", "trh(this,1);")
        End If
    End Sub

End Class


''' <summary>
''' Class which keeps a fields's properties.
''' </summary>
Public Class MyField

    ''' <summary>
    ''' Defaults: width 60, height 1, no length bounds, no regular-expression validation, and the
    ''' field is required.
    ''' </summary>
    Public name As String = ""
    Public label As String = ""
    Public value_type As String = ""
    Public width As Integer = 60
    Public height As Integer = 1
    Public min_width As Integer = 0
    Public max_width As Integer = 0
    Public regexp As String = ""
    Public validate As Boolean = False
    Public required As Boolean = True

End Class

''' <summary>
''' Class which keeps a single value in the list for specific field in the DB.
''' </summary>
''' <remarks></remarks>
Public Class MyValue

    ''' <summary>
    ''' Mirrors one value row: its id, owning field, label, selected flag and position, all zero or
    ''' empty until set.
    ''' </summary>
    Public ID_value As Integer = 0
    Public ID_field As Integer = 0
    Public f_label As String = ""
    Public f_sel As Boolean = False
    Public f_pos As Integer = 0

End Class


''' <summary>
''' Summary description for forms_form_field.
''' </summary>
Public Class forms_form_field
    Inherits TELRIVEL.BasePage

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents naglowek As System.Web.UI.WebControls.PlaceHolder
    Protected WithEvents stopka As System.Web.UI.WebControls.PlaceHolder
    Protected WithEvents DataList1 As System.Web.UI.WebControls.DataList
    Protected WithEvents mainHolder As System.Web.UI.WebControls.PlaceHolder


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This call is required by the ASP.NET Web Form Designer.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' p_label is not initialised, so it stays Nothing when the lookup returns no row.
        Dim cid As Integer, fid As Integer, fname, p_label As String

        If Not Me.SprCredential("create") Then Response.Redirect("./")

        cid = FunkcjeWeb.WezInt(FunkcjeWeb.WezParam("ID", False, 0), 0)
        fid = FunkcjeWeb.WezInt(FunkcjeWeb.WezParam("FID", False, 0), 0)
        fname = FunkcjeWeb.WezStr(FunkcjeWeb.WezParam("FIELD", False, 0), "", 0).ToLower

        Dim mydane As New SqlData
        Dim mycontrol As forms_control_field

        ' Unlike the value page, only the form is checked here; fid and the field name reach the
        ' control without a database check.
        mydane.CreateCommand("ws_form_quick")
        mydane.AddParamToCommand("@ID_form", cid, SqlDbType.Int)
        mydane.ExecuteDataReaderGlobal()
        If Not IsNothing(mydane.SQLDReader) Then
            If mydane.SQLDReader.Read Then
                p_label = CType(mydane.SQLDReader("nazwa"), String)
            End If
        End If
        mydane.Dispose()
        mydane = Nothing

        If IsNothing(p_label) Then Response.Redirect("./")

        mycontrol = CType(Page.LoadControl("field.ascx"), forms_control_field)

        mycontrol.oid = cid
        mycontrol.fid = fid
        ' The field control receives the FIELD request parameter in lower case.
        mycontrol.field = fname

        ' As on the value page, the fields are set before Add because adding the control runs its
        ' catch-up Init and Load.
        mainHolder.Controls.Add(mycontrol)
        mycontrol = Nothing

    End Sub

End Class
