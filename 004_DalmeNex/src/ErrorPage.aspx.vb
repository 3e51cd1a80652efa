''' <summary>
''' Shows the exception stored under the session key "ses_objException", copying its source,
''' message, full text and stack trace into public fields for the page markup, or "N/A" into each
''' when none is stored.
''' </summary>
Public Class ErrorPage
    Inherits System.Web.UI.Page

    Dim objException As Exception
    Public strExceptionSource As String
    Public strExceptionMessage As String
    Public strExceptionDescription As String
    Public strStackTrace As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Page.DataBind()

        objException = CType(Session("ses_objException"), Exception)
        If Not objException Is Nothing Then
            strExceptionSource = objException.Source
            strExceptionMessage = objException.Message
            strExceptionDescription = objException.ToString
            strStackTrace = objException.StackTrace
            ' Clearing the entry keeps a later visit from showing the same exception again.
            Session("ses_objException") = Nothing
        Else
            strExceptionSource = "N/A"
            strExceptionMessage = "N/A"
            strExceptionDescription = "N/A"
            strStackTrace = "N/A"
        End If
    End Sub

End Class
