Imports TELRIVEL

Partial Class forms_control_details_phonelist : Inherits TELRIVEL.BaseControl

#Region "Pola"
  Public oid As Int32
  Public nazwa As String
#End Region

#Region "Ogolne funkcje Formularza"


#End Region

#Region "Page Calls"
  Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
    '
    ' CODEGEN: The Web Form Designer requires this call.
    '
    InitializeComponent()
  End Sub

  ''' <summary>
  ''' Poukrywaj runs before WezDane, and both run only on the first request. On postbacks the
  ''' controls keep their state from view state.
  ''' </summary>
  Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    If Not Page.IsPostBack Then
      Poukrywaj()
      WezDane()
    End If
  End Sub
#End Region

  ''' <summary>
  ''' The form shows read-only, its edit button only with the "create" right; a new form (oid 0)
  ''' opens straight in the edit panel.
  ''' </summary>
  Private Sub Poukrywaj()
    Edytuj(oid = 0)
    tdGoEdit.Visible = Page.SprCredential("create")
  End Sub

  Private Sub WezDane()
    If oid = 0 Then Exit Sub
    Dim SD As New SqlData
    SD.CreateCommand("ws_form_quick")
    SD.AddParamToCommand("@ID_form", oid, SqlDbType.Int)
    SD.ExecuteDataReaderGlobal()
    If SD.SQLDReader.Read Then
      nazwa = FunkcjeWeb.WezStr(SD.SQLDReader("nazwa"), "", 0)
      tbNazwa.Text = nazwa
      tbDateStart.Text = DataNaTekst(SD.SQLDReader("date_start"))
      tbDateStop.Text = DataNaTekst(SD.SQLDReader("date_stop"))
      litNazwa.Text = Server.HtmlEncode(nazwa)
      litDateStart.Text = tbDateStart.Text
      litDateStop.Text = tbDateStop.Text
    End If
    SD.Dispose()
    SD = Nothing
  End Sub

  Private Sub Edytuj(ByVal tak As Boolean)
    panDane.Visible = Not tak
    panMod.Visible = tak
  End Sub

  Private Shared Function DataNaTekst(ByVal v As Object) As String
    Return If(IsDBNull(v), "", CDate(v).ToString("yyyy-MM-dd"))
  End Function

  ''' <summary>Typed yyyy-mm-dd text as a date: DBNull where it is empty, Nothing where there is
  ''' no such day.</summary>
  Private Shared Function TekstNaDate(ByVal s As String) As Object
    Dim d As Date
    If s = "" Then Return DBNull.Value
    If Date.TryParseExact(s, "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then Return d
    Return Nothing
  End Function

  Private Sub ibGoEdit_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibGoEdit.Click
    Edytuj(True)
  End Sub

  Private Sub ibUndo_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibUndo.Click
    If oid = 0 Then Response.Redirect("./")
    ' The boxes get the stored values back in place of the edits dropped.
    WezDane()
    Edytuj(False)
  End Sub

  ''' <summary>
  ''' A new form is added and the page moves to it; an existing one is changed and shown again.
  ''' The procedures give the form's id as RETURN_VALUE, 0 where nothing was saved.
  ''' </summary>
  Private Sub ibSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibSave.Click
    If Not Page.IsValid Then Exit Sub
    Dim dStart As Object = TekstNaDate(tbDateStart.Text), dStop As Object = TekstNaDate(tbDateStop.Text)
    If dStart Is Nothing OrElse dStop Is Nothing Then
      lblErr.Text = "Nie ma takiego dnia."
      Exit Sub
    End If

    Dim SD As New SqlData
    If oid = 0 Then
      SD.CreateCommand("ws_form_add")
    Else
      SD.CreateCommand("ws_form_mod")
      SD.AddParamToCommand("@ID_form", oid, SqlDbType.Int)
    End If
    SD.AddParamToCommand("@nazwa", tbNazwa.Text, SqlDbType.NVarChar, 300)
    SD.AddParamToCommand("@date_start", dStart, SqlDbType.Date)
    SD.AddParamToCommand("@date_stop", dStop, SqlDbType.Date)
    SD.AddParamToCommand("@RETURN_VALUE", 0, SqlDbType.Int, 4, ParameterDirection.ReturnValue)
    SD.ExecuteNonQuery()
    Dim id As Integer = FunkcjeWeb.WezInt(SD.SQLComm.Parameters("@RETURN_VALUE").Value, 0)
    SD.Dispose()
    SD = Nothing

    If id <= 0 Then
      lblErr.Text = "Formularz nie został zapisany."
    ElseIf oid = 0 Then
      Response.Redirect("details.aspx?ID=" & id)
    Else
      WezDane()
      Edytuj(False)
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
