Option Strict On
Option Explicit On


Partial Public Class MenuTag

    '''<summary>
    '''litMenu control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents litMenu As Global.System.Web.UI.WebControls.Literal
End Class
