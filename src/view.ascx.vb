#region " Imports "
Imports System.Data

Imports TELRIVEL
Imports TELRIVEL.FunkcjeWeb
#End Region

''' <summary>
''' Previews form oid: each row of the first result table becomes one input chosen by f_type, with
''' option lists taken from the second table.
''' </summary>
Public Class forms_control_details_view : Inherits TELRIVEL.BaseControl

#Region "Pola"
    Public oid As Int32
    Private globDS As DataSet
#End Region

#Region "Controls"

 
    Protected WithEvents repFields As System.Web.UI.WebControls.Repeater

#End Region

#Region " page events "

  Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
    '
    ' CODEGEN: This method call is required by the Web Form Designer
    ' Do not modify it using the code editor.
    '
    InitializeComponent()
  End Sub

  Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' Inputs are built and bound on every request: the ones made in code are not kept in view
    ' state, and a postback of the page would show the preview without them.
    WezDane()
  End Sub

#End Region

#Region "Funkcje"

  Private Sub WezDane()
    Dim SD As New SqlData
    SD.CreateDataAdapter("ws_form_field_values")
    SD.AddParamToAdapter("@ID_form", oid, SqlDbType.Int)
    SD.FillDataSet(globDS)
    SD.Dispose()
    SD = Nothing

    repFields.DataSource = globDS
    repFields.DataBind()
  End Sub

#End Region

#Region "Funkcje z Repeaterow"

  Private Sub repFields_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles repFields.ItemDataBound
    ' Header, footer and separator items carry no DataItem, so only data rows are built.
    If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
      Dim dr As DataRowView = e.Item.DataItem
      Dim dv As DataView
      Dim fid As Int32 = dr("ID_field")
      dv = globDS.Tables(1).DefaultView
      ' All items share one DefaultView of table 1, and its filter holds only while this item
      ' binds. Each list must DataBind here before the next item resets the filter.
      dv.RowFilter = "ID_field = " & fid


      'Control'y'
      Dim lit As Literal = e.Item.FindControl("litLabel")
      Dim plh As PlaceHolder = e.Item.FindControl("plh1")
      Dim td1 As HtmlControls.HtmlTableCell = e.Item.FindControl("td1")
      Dim td2 As HtmlControls.HtmlTableCell = e.Item.FindControl("td2")

      'tworzenie kontrolek
      Select Case dr("f_type")
        Case "label"
          lit.Text = String.Format("<B>{0}</B>", dr("f_label"))

          'pomin komorke z labelem i kolumne z polem wypelniania w tabeli
          td1.ColSpan = 2
          ' A label row has no input, so its cell spans both columns and the input cell is hidden.
          td2.Visible = False

        Case "textbox"
          lit.Text = String.Format("<B>{0}</B>", dr("f_label"))

          Dim tb As New Web.UI.WebControls.TextBox
          ' The ID is unique per field, and the validators below point at it through
          ' ControlToValidate.
          tb.ID = "tb_" & dr("ID_field")
          tb.Columns = dr("c_width")
          tb.Rows = dr("c_height")
          tb.MaxLength = dr("c_maxwidth")
          ' Example: c_height 3 gives a three-row multi-line box, while c_height 1 gives a
          ' single-line box.
          tb.TextMode = IIf(tb.Rows > 1, WebControls.TextBoxMode.MultiLine, WebControls.TextBoxMode.SingleLine)
          plh.Controls.Add(tb)

          'walidatory
          'regexp
          If WezBool(dr("validate"), False) AndAlso WezStr(dr("c_regexp"), "", 0).Length > 0 Then
            Dim va As New Web.UI.WebControls.RegularExpressionValidator
            va.ValidationExpression = dr("c_regexp")
            va.ControlToValidate = tb.ID
            plh.Controls.Add(va)
            va.Dispose()
            va = Nothing
          End If

          'reuired
          If WezBool(dr("required"), False) Then
            Dim va As New Web.UI.WebControls.RequiredFieldValidator
            va.ControlToValidate = tb.ID
            plh.Controls.Add(va)
            va.Dispose()
            va = Nothing
          End If
          tb.Dispose()
          tb = Nothing

        Case "dropdown"
          lit.Text = String.Format("<B>{0}</B>", dr("f_label"))
          Dim dd As New Web.UI.WebControls.DropDownList
          dd.DataSource = dv
          dd.DataTextField = "f_label"
          dd.DataValueField = "ID_value"
          dd.DataBind()
          plh.Controls.Add(dd)

        Case "radio"
          lit.Text = String.Format("<B>{0}</B>", dr("f_label"))
          Dim rbl As New Web.UI.WebControls.RadioButtonList
          rbl.DataSource = dv
          rbl.DataTextField = "f_label"
          rbl.DataValueField = "ID_value"
          rbl.DataBind()
          plh.Controls.Add(rbl)

        Case "checkbox"
          lit.Text = String.Format("<B>{0}</B>", dr("f_label"))
          Dim cbl As New Web.UI.WebControls.CheckBoxList
          cbl.DataSource = dv
          cbl.DataTextField = "f_label"
          cbl.DataValueField = "ID_value"
          cbl.DataBind()
          plh.Controls.Add(cbl)
      End Select

    End If
  End Sub

#End Region

#Region " Web Form Designer Generated Code "

  'This call is required by the Web Form Designer.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

  End Sub

  'NOTE: The following placeholder declaration is required by the Web Form Designer.
  'Do not delete or move it.
  Private designerPlaceholderDeclaration As System.Object

   Protected Overrides Sub OnUnload(ByVal e As System.EventArgs)
        MyBase.OnUnload(e)
        ' The DataSet lives for one request only.
        If Not globDS Is Nothing Then globDS.Dispose()
        globDS = Nothing
    End Sub

#End Region

End Class
