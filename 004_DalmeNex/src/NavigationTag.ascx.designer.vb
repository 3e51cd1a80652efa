Option Strict On
Option Explicit On


Partial Public Class NavigationTag

    '''<summary>
    '''litNavigation control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents litNavigation As Global.System.Web.UI.WebControls.Literal
End Class
