''' <summary>
''' Shows the strHeader text in the labHeader label when the control loads.
''' </summary>
Public Class HeaderTag
    Inherits System.Web.UI.UserControl
    Public strHeader As String = ""

    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        labHeader.Text = strHeader
    End Sub

End Class
