''' <summary>
''' Keeps the cord query-string value in view state, or an empty string when absent.
''' </summary>
Public Class MapView
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ViewState("cord") = If(Request.QueryString("cord"), String.Empty)
    End Sub

End Class
