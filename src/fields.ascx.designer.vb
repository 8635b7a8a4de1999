Option Strict Off
Option Explicit On

Partial Public Class forms_control_details_fields

    '''<summary>
    '''repFields control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents repFields As Global.System.Web.UI.WebControls.DataList

    '''<summary>
    '''dlLinks control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dlLinks As Global.System.Web.UI.WebControls.DataList
End Class
