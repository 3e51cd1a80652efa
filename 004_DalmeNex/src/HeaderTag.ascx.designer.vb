Partial Public Class HeaderTag
    
    '''<summary>
    '''labHeader control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents labHeader As Global.System.Web.UI.WebControls.Label
End Class
