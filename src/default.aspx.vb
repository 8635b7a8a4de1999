Public Class forms_control_default
    Inherits TELRIVEL.BaseControl

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents tdSearch As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdCreate As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdReports As System.Web.UI.HtmlControls.HtmlTableCell

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Visibility is set only on the first load; on postbacks tdCreate keeps whatever view
        ' state restores.
        If Not Page.IsPostBack Then
            Poukrywaj()
        End If
    End Sub

    Private Sub Poukrywaj()
        ' The create cell shows only when SprCredential returns true for "create"; otherwise it is
        ' hidden, whatever the markup set.
        If Page.SprCredential("create") Then
            tdCreate.Visible = True
        Else
            tdCreate.Visible = False
        End If
    End Sub

End Class
