' Shows a form's fields with their choice values, plus links that open popup editors. On the first
' request WezDane binds the add-field links to dlLinks, then loads the form's fields and values
' into globDS. Poukrywaj runs after that and hides the add links from users without the "create"
' right. While repFields binds, repFields_ItemDataBound gives each field the values whose ID_field
' matches its own and wires that field's edit links. repValues_ItemDataBound wires the edit link
' on each of those values.
#Region " Imports "

Imports System.Data

Imports TELRIVEL
#End Region

Partial Class forms_control_details_fields : Inherits TELRIVEL.BaseControl

#Region "Pola"
  Public oid As Int32
  ''' <summary>
  ''' Table 0 holds one row per field and table 1 one row per value. It is filled in WezDane and
  ''' read again while each field item binds.
  ''' </summary>
  Private globDS As DataSet
#End Region

#Region "Page Calls"

  Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
    '
    ' CODEGEN: This method call is required by the Web Form Designer
    ' Do not modify it using the code editor.
    '
    InitializeComponent()
  End Sub

  Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' Everything is built only on the first request; postbacks show what was bound then.
    If Not Page.IsPostBack Then
      WezDane()
      Poukrywaj()
    End If
  End Sub


#End Region

#Region "Funkcje"

  Private Sub Poukrywaj()
    dlLinks.Visible = False
    If Page.SprCredential("create") Then dlLinks.Visible = True


  End Sub

  Private Sub WezDane()
    'dodawanie
    Dim Links As New ArrayList
    ' The type in the URL selects the editor, and the two numbers after the URL go to openWin,
    ' such as 350 and 150 for a label.
    Links.Add(String.Format("<A HREF='#' onClick='openWin(""field.aspx?ID={0}&field=label"",""350"",""150"","""");'>Etykieta</A>", oid))
    Links.Add(String.Format("<A HREF='#' onClick='openWin(""field.aspx?ID={0}&field=textbox"",""500"",""220"","""");'>Pole tekstowe</A>", oid))
    Links.Add(String.Format("<A HREF='#' onClick='openWin(""field.aspx?ID={0}&field=dropdown"",""400"",""100"","""");'>Pole rozwijalne</A>", oid))
    Links.Add(String.Format("<A HREF='#' onClick='openWin(""field.aspx?ID={0}&field=checkbox"",""400"",""100"","""");'>Pole zaznaczeń</A>", oid))
    Links.Add(String.Format("<A HREF='#' onClick='openWin(""field.aspx?ID={0}&field=radio"",""400"",""100"","""");'>Pole wyboru</A>", oid))
    dlLinks.DataSource = Links
    dlLinks.DataBind()
    Links = Nothing

    Dim SD As New SqlData
    ' The procedure's result sets are read by position: fields first, then values carrying
    ' ID_field.
    SD.CreateDataAdapter("ws_form_field_values")
    SD.AddParamToAdapter("@ID_form", oid, SqlDbType.Int)
    SD.FillDataSet(globDS)
    SD.Dispose()
    SD = Nothing

    ' Only the fields are bound here, but table 1 must already be loaded because the item handler
    ' filters it during this DataBind.
    repFields.DataSource = globDS.Tables(0)
    repFields.DataBind()
  End Sub

  Sub ShowEdit(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs)
  End Sub

  Sub ShowSubAdd(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs)
  End Sub

#End Region

#Region "Funkcje z Repeaterow"

  Private Sub repFields_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataListItemEventArgs) Handles repFields.ItemDataBound
    If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
      Dim dr As DataRowView = e.Item.DataItem
      Dim dv As DataView
      Dim fid As Int32 = dr("ID_field")
      dv = globDS.Tables(1).DefaultView
      ' For fid 7 the filter is "ID_field = 7", which keeps only that field's values. When no
      ' value matches, repValues stays unbound.
      dv.RowFilter = "ID_field = " & fid

      'wyszukanie repeatera
      If dv.Count > 0 Then
        ' The nested repeater binds at once because the next field item replaces the filter on
        ' this shared view.
        Dim rep As Repeater = e.Item.FindControl("repValues")
        rep.DataSource = dv
        rep.DataBind()
      End If

      'Ustawianie klików'
      Select Case dr("f_type")
        Case "label"
          'label nie musi miec pozycji 
          'pozycja
          CType(e.Item.FindControl("ibShowEdit"), HyperLink).Attributes.Add("onClick", String.Format("openWin(""field.aspx?ID={0}&FID={1}&field=label"",""350"",""150"","""");", oid, fid))
          ' Labels and text boxes have no value list, so their add-value link is hidden.
          CType(e.Item.FindControl("ibShowSubAdd"), HyperLink).Visible = False

        Case "textbox"
          'pozycja
          CType(e.Item.FindControl("ibShowEdit"), HyperLink).Attributes.Add("onClick", String.Format("openWin(""field.aspx?ID={0}&FID={1}&field=textbox"",""500"",""220"","""");", oid, fid))
          CType(e.Item.FindControl("ibShowSubAdd"), HyperLink).Visible = False

        Case "dropdown", "radio", "checkbox"
          'pozycja
          CType(e.Item.FindControl("ibShowEdit"), HyperLink).Attributes.Add("onClick", String.Format("openWin(""field.aspx?ID={0}&FID={1}&field={2}"",""400"",""100"","""");", oid, fid, dr("f_type")))
          ' Choice fields also get a link that opens value.aspx to add a value to this field.
          CType(e.Item.FindControl("ibShowSubAdd"), HyperLink).Attributes.Add("onClick", String.Format("openWin(""value.aspx?ID={0}&FID={1}"",""450"",""40"","""");", oid, fid))
      End Select

    End If
  End Sub

#End Region

  ''' <summary>
  ''' Each value link opens value.aspx with the form, field and value ids and the row's f_type.
  ''' </summary>
  Public Sub repValues_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs)
    If e.Item.ItemType = ListItemType.Item OrElse e.Item.ItemType = ListItemType.AlternatingItem Then
      Dim dr As DataRowView = e.Item.DataItem
      Dim ww As Int32
      Dim wh As Int32
      Dim fid As Int32 = dr("ID_field")
      Dim vid As Int32 = dr("ID_value")

      Dim h1 As HyperLink = e.Item.FindControl("hlRepVal")

      ' The same 430 and 80 are passed for every field type.
      ww = 430
      wh = 80

      Select Case dr("f_type")
        Case "label"
        Case "textbox"
        Case "dropdown"
        Case "radio"
        Case "checkbox"
      End Select


      h1.Attributes.Add("onClick", String.Format("openWin(""value.aspx?ID={0}&FID={1}&VID={2}&field={3}"",""{4}"",""{5}"","""");", oid, fid, vid, dr("f_type"), ww, wh))

    End If
  End Sub

#Region " Web Form Designer Generated Code "

  'This call is required by the Web Form Designer.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

  End Sub

  'NOTE: The following placeholder declaration is required by the Web Form Designer.
  'Do not delete or move it.
  Private designerPlaceholderDeclaration As System.Object

#End Region

End Class
