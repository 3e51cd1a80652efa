''' <summary>
''' Page class whose load handler does nothing.
''' </summary>
Public Class SentMail
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

End Class
