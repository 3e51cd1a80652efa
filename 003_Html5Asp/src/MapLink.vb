' Produces an anchor that points at a map directions URL built from a start string and a finish
' string. Both are kept in ViewState. After the base attributes, AddAttributesToRender appends
' each non-empty one as a URL-encoded query parameter, and Html5Link writes Text as the link body.
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.Text

<ToolboxBitmap(GetType(MapLink), "MapLink.bmp")> _
<ToolboxData("<{0}:MapLink runat=""server"" ID=""MapLink""></{0}:MapLink>")> _
<ParseChildren(True, "Finish")> _
Public Class MapLink
    Inherits Html5Link


    Protected Overrides ReadOnly Property TagKey() As System.Web.UI.HtmlTextWriterTag
        Get
            Return HtmlTextWriterTag.A
        End Get
    End Property

    <DefaultValue(""), _
      Category("Action"), _
      Bindable(True), _
      Description("Starting address or search string")> _
    Property Start() As String
        Get
            ' "Current Location" is kept only if the ViewState read throws. An unset entry gives
            ' Nothing, which VB string comparison treats as empty, so no saddr parameter is
            ' written.
            Dim dir As String = "Current Location"
            Try
                dir = Me.ViewState("Start")
            Catch ex As Exception

            End Try
            Return dir
        End Get
        Set(ByVal value As String)
            Me.ViewState("Start") = value
        End Set
    End Property

    <Category("Action"), _
      Description("Ending address or search string"), _
      Bindable(True), _
      DefaultValue("")> _
    Property Finish() As String
        Get
            Dim dir As String = ""
            Try
                dir = Me.ViewState("Finish")
            Catch ex As Exception

            End Try
            Return dir
        End Get
        Set(ByVal value As String)
            Me.ViewState("Finish") = value
        End Set
    End Property

    Protected Overrides Sub AddAttributesToRender(ByVal writer As System.Web.UI.HtmlTextWriter)
        MyBase.AddAttributesToRender(writer)
        ' Uses the same leading '&' and Replace pattern as EmailLink. Example: Start A and
        ' Finish B give maps?&saddr=A&daddr=B, which becomes maps?saddr=A&daddr=B. The values
        ' are URL-encoded here, and AddAttribute then HTML-encodes the href.
        Dim mapURL As New StringBuilder("http://maps.google.com/maps?")
        If Me.Start <> String.Empty Then
            ' HttpUtility.UrlEncode encodes spaces as "+", whereas the Uri.EscapeDataString call
            ' in EmailLink gives "%20".
            mapURL.Append("&saddr=" & System.Web.HttpUtility.UrlEncode(Me.Start))
        End If
        If Me.Finish <> String.Empty Then
            mapURL.Append("&daddr=" & System.Web.HttpUtility.UrlEncode(Me.Finish))
        End If
        writer.AddAttribute(HtmlTextWriterAttribute.Href, mapURL.ToString.Replace("?&", "?"), True)
    End Sub

End Class
