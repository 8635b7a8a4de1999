Option Strict Off
Option Explicit On

Partial Public Class forms_control_details_phonelist

    '''<summary>
    '''litNazwa control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents litNazwa As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''ibGoEdit control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ibGoEdit As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''panDane control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panDane As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''tbNazwa control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbNazwa As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfNazwa control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfNazwa As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''ibSave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ibSave As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''panMod control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panMod As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''tdGoEdit control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tdGoEdit As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''litDateStart control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents litDateStart As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''litDateStop control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents litDateStop As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''tbDateStart control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbDateStart As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''tbDateStop control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbDateStop As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ibUndo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ibUndo As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''hlKal1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hlKal1 As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''reDatStart control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents reDatStart As Global.System.Web.UI.WebControls.RegularExpressionValidator

    '''<summary>
    '''reDatStop control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents reDatStop As Global.System.Web.UI.WebControls.RegularExpressionValidator

    '''<summary>
    '''hlKal2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hlKal2 As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lblErr control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblErr As Global.System.Web.UI.WebControls.Label
End Class
