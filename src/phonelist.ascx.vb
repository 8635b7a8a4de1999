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

  Private Sub Poukrywaj()

  End Sub

  Private Sub WezDane()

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
