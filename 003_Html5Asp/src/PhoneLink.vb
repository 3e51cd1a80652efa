' Renders an anchor whose href is a tel: URI. The number comes from Tel when Tel has non-blank
' text, and from the link's Text otherwise.
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing

<ToolboxData("<{0}:PhoneLink runat=""server"" ID=""PhoneLink""></{0}:PhoneLink>")> _
<ParseChildren(True, "Tel")> _
<ToolboxBitmap(GetType(PhoneLink), "PhoneLink.bmp")> _
Public Class PhoneLink
    Inherits Html5Link


    ''' <summary>
    ''' Tel number to call
    ''' </summary>
    <Category("Action"), _
      Bindable(True), _
      Description("The number to call. Overrides Text."), _
      DefaultValue("")> _
    Public Property Tel() As String
        Get
            Dim _tel As String = ""
            Try
                _tel = Me.ViewState("Tel")
            Catch ex As Exception

            End Try
            Return _tel
        End Get
        Set(ByVal value As String)
            Me.ViewState("Tel") = value
        End Set
    End Property


    Protected Overrides Sub AddAttributesToRender(ByVal writer As System.Web.UI.HtmlTextWriter)
        MyBase.AddAttributesToRender(writer)
        Dim tmpTel As String = String.Empty
        Try
            ' Trim on a Nothing Tel throws, and the exception is caught, leaving tmpTel empty. A
            ' whitespace-only Tel also trims to empty, and both cases fall back to Text.
            tmpTel = Tel.Trim()
        Catch ex As Exception

        End Try
        If tmpTel = String.Empty Then
            writer.AddAttribute(HtmlTextWriterAttribute.Href, "tel:" + Text, True)
        Else
            ' Only the ends are trimmed, so " 12 34 " becomes "tel:12 34"; the True flag
            ' HTML-encodes the value.
            writer.AddAttribute(HtmlTextWriterAttribute.Href, "tel:" + tmpTel, True)
        End If
    End Sub

    Protected Overrides ReadOnly Property TagKey() As System.Web.UI.HtmlTextWriterTag
        Get
            Return HtmlTextWriterTag.A
        End Get
    End Property

End Class
