Imports System.Web.UI
Imports System.Web.UI.WebControls
Public Class FormTagA
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' The host page sets strHeader before this control's Load, which copies it into the label.
    ''' </summary>
    Public strHeader As String = ""

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        labFormLab.Text = strHeader
    End Sub

End Class
