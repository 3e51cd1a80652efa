' Renders an HTML5 audio element by writing the tag text directly, using the playback settings
' that MediaElement keeps in ViewState. The constructor fixes Type to "audio", and Render uses
' that for both the opening and closing tag names. Source is stored raw and turned into a client
' URL each time it is read, so Render writes the resolved path. Boolean flags become bare
' attributes and PreLoad becomes a preload value, then any child controls are rendered between the
' tags.
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.IO

<ToolboxData("<{0}:Audio runat=""server"" ID=""Audio1"" Type=""audio/mp3"" ></{0}:Audio>"), _
 ToolboxBitmap(GetType(Audio), "Audio.bmp"), _
 ParseChildren(True, "Source"), _
 DefaultProperty("Source")> _
Public Class Audio
    Inherits MediaElement

    <Description("The Media file to stream in the element."), _
    DefaultValue(""), _
   Bindable(True), _
   UrlProperty(), _
   Category("Data")> _
    Public Overridable Property Source() As String
        Get
            Dim strSource As String = ""
            Try
                strSource = Me.ViewState("Source")
                ' ResolveClientUrl turns an app-relative path such as "~/media/a.mp3" into one
                ' relative to the current page. If Page is unavailable or resolution throws, the
                ' raw stored text is returned instead.
                Return Page.ResolveClientUrl(strSource)
            Catch ex As Exception

            End Try
            Return strSource
        End Get
        Set(ByVal value As String)
            Me.ViewState("Source") = value
        End Set
    End Property

    Public Sub New()
        ' The MediaElement setter lowercases this and keeps only "video" or "audio", so the stored
        ' value stays "audio".
        Me.Type = "audio"
    End Sub

    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)

        ' The tag is written by hand, and attribute values are HTML-encoded. ClientID fills
        ' id and UniqueID fills name.
        writer.Write("<" + Me.Type & " id=""" + ClientID + """ name=""" + UniqueID + """")

        If Me.CssClass <> "" Then
            writer.Write(" class=""" & System.Web.HttpUtility.HtmlAttributeEncode(Me.CssClass) & """")
        End If
        If Me.Source <> "" Then
            writer.Write(" src=""" & System.Web.HttpUtility.HtmlAttributeEncode(Me.Source) & """")
        End If
        If Me.AutoPlayOn Then
            writer.Write(" autoplay")
        End If
        If Me.ControlsOn Then
            writer.Write(" controls")
        End If
        If Me.LoopOn Then
            writer.Write(" loop")
        End If
        ' An unset PreLoad reads back as None (0), so preload="none" is written by default.
        Select Case Me.PreLoad
            Case MediaElement.MediaPreLoad.None
                writer.Write(" preload=""none""")
            Case MediaElement.MediaPreLoad.Metadata
                writer.Write(" preload=""metadata""")
            Case MediaElement.MediaPreLoad.Automatic
                writer.Write(" preload=""auto""")
        End Select
        writer.Write(">")
        Dim ctrl As Control
        For Each ctrl In Me.Controls
            ctrl.RenderControl(writer)
        Next
        writer.Write("</" + Me.Type + ">")

    End Sub
End Class
