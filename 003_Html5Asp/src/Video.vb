' Renders an HTML5 video element and its list of sources from a server control. The constructor
' sets Type to "video", and Render uses it as the tag name. MediaSource children declared in
' markup reach the shared _Sources list through AddParsedSubObject, and sources added in code
' arrive through AddSource. Render writes the opening tag with its attributes, one source element
' per list entry in list order, any child controls, and then the closing tag. MediaSource holds
' the URL, MIME type and codecs of a single source.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.ComponentModel
Imports System.Drawing

<ToolboxBitmap(GetType(Video), "Video.bmp"), _
ParseChildren(True), ToolboxData("<{0}:Video runat=""server"" ID=""Video1"" >" & vbCrLf & "<Source>" & vbCrLf & "</Source>" & vbCrLf & "</{0}:Video>"), System.Web.UI.PersistChildren(False)> _
Public Class Video
    Inherits MediaElement
    Implements INamingContainer

    Private _Poster As String = ""
    <PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property Source() As List(Of MediaSource)
        Get
            Return _Sources
        End Get
        Set(ByVal value As List(Of MediaSource))
            _Sources = value
        End Set
    End Property
    Public Sub New()
        MyBase.New()
        Type = "video"
    End Sub

    ''' <summary>
    ''' Only MediaSource objects are kept. Anything else parsed from the markup, such as literal
    ''' text, is dropped because the base method is not called.
    ''' </summary>
    Protected Overrides Sub AddParsedSubObject(ByVal obj As Object)
        If TypeOf (obj) Is MediaSource Then
            AddSource(DirectCast(obj, MediaSource))
        End If
    End Sub

    ''' <summary>
    ''' Wraps a URL in a new MediaSource with empty MimeType and Codecs, so its source element gets
    ''' no type attribute.
    ''' </summary>
    Public Sub AddSource(ByVal sUrl As String)
        Dim oSrc As New MediaSource
        oSrc.Src = sUrl
        AddSource(oSrc)
    End Sub

    Public Sub AddSource(ByVal obj As MediaSource)
        _Sources.Add(obj)

    End Sub

    ''' <summary>
    ''' Backs Source. The Source setter replaces the whole list rather than adding to it.
    ''' </summary>
    Dim _Sources As New List(Of MediaSource)

    <Bindable(True), _
    DefaultValue(""), _
    UrlProperty("*.jpg, *.jpeg, *.gif, *.bmp, *.png"), _
    Description("The image file to show in the element while loading."), _
    Category("Appearance")> _
    Public Overridable Property Poster() As String
        Get
            ' Resolved at read time, so the stored path stays as given and is turned into a client
            ' URL only when read.
            Return ResolveClientUrl(_Poster)
        End Get
        Set(ByVal Value As String)
            _Poster = Value
        End Set
    End Property

    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        writer.Write("<" & Type & " id=""" & ClientID & """ name=""" & UniqueID & """")
        If CssClass <> "" Then writer.Write(" class=""" & System.Web.HttpUtility.HtmlAttributeEncode(CssClass) & """")
        If AutoPlayOn Then writer.Write(" autoplay")
        If ControlsOn Then writer.Write(" controls")
        If LoopOn Then writer.Write(" loop")
        ' Any PreLoad value other than these three writes no preload attribute.
        Select Case PreLoad
            Case MediaPreLoad.None
                writer.Write(" preload=""none""")
            Case MediaPreLoad.Metadata
                writer.Write(" preload=""metadata""")
            Case MediaPreLoad.Automatic
                writer.Write(" preload=""auto""")
        End Select
        If Poster <> String.Empty Then writer.Write(" poster=""" & System.Web.HttpUtility.HtmlAttributeEncode(Poster) & """")
        If Height > 0 Then writer.Write(" height=""" & Height & """")
        If Width > 0 Then writer.Write(" width=""" & Width & """")
        writer.WriteLine(">")
        For Each msrc As MediaSource In Me.Source
            Dim sType As String = ""
            If msrc.MimeType <> "" Then
                ' With MimeType "video/mp4" and Codecs "avc1", this builds type='video/mp4;
                ' codecs="avc1"'. The single quotes let the codecs keep their double quotes, and
                ' Codecs on its own is ignored when MimeType is empty.
                sType = " type='" & msrc.MimeType
                If msrc.Codecs <> "" Then sType &= "; codecs=""" & msrc.Codecs & """"
                sType &= "'"
            End If
            writer.WriteLine("<source src=""" & System.Web.HttpUtility.HtmlAttributeEncode(msrc.Src) & """" & sType & " />")
        Next
        ' Child controls render after the source tags and inside the element.
        MyBase.RenderChildren(writer)
        writer.WriteLine("</" & Type & ">")
    End Sub

End Class

<ToolboxBitmap(GetType(MediaSource), "MediaSource.bmp")> _
Public Class MediaSource
    Inherits Control

    Public Sub New()

    End Sub

    Private _src As String = ""
    <Bindable(True), DefaultValue(""), NotifyParentProperty(True), UrlProperty("*.mpg, *.mp3, *.mp4, *.ogg, *.3gp, *.ogv, *.wmv"), Category("Data"), Description("Relative path to the media source")> _
            Public Overridable Property Src() As String
        Get
            ' Stored as given and resolved to a client URL on each read, so Render gets the path
            ' relative to this source control.
            Return ResolveClientUrl(_src)
        End Get
        Set(ByVal Value As String)
            _src = Value
        End Set
    End Property

    Private _mimetype As String = ""
    <Bindable(True), PersistenceMode(PersistenceMode.InnerDefaultProperty), DefaultValue(""), Localizable(True), Category("Data"), Description("The mime type to be played.")> _
           Public Property MimeType() As String
        Get
            Return _mimetype
        End Get
        Set(ByVal Value As String)
            _mimetype = Value
        End Set
    End Property

    Private _codecs As String = ""

    <Bindable(True), [DefaultValue](""), Localizable(True), Description("Hint to the browser for which codec(s) to try to play the file."), Category("Appearance"), PersistenceMode(PersistenceMode.InnerDefaultProperty)> _
            Public Property Codecs() As String
        Get
            Return _codecs
        End Get
        Set(ByVal Value As String)
            _codecs = Value
        End Set
    End Property


End Class
