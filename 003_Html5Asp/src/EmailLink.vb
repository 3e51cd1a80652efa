' Builds a mailto hyperlink whose address, cc, subject and body come from string properties stored
' in ViewState. Each getter turns a missing entry into an empty string, so rendering can test
' against String.Empty. AddAttributesToRender lets the base classes add their attributes first and
' then assembles the href. The link text itself is written by Html5Link.RenderContents, because
' TagKey is the anchor tag.
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.Text

<ToolboxData("<{0}:EmailLink runat=""server"" ID=""EmailLink"" MailTo=""""></{0}:EmailLink>")> _
<ToolboxBitmap(GetType(EmailLink), "EmailLink.bmp")> _
<ParseChildren(True, "Text")> _
Public Class EmailLink
    Inherits Html5Link

    <Description("The e-mail address."), _
       Category("Appearance"), _
       Bindable(True), _
       DefaultValue("") _
    > _
    Public Overridable Property MailTo() As String
        Get
            ' CType of a missing entry gives Nothing, which is mapped to String.Empty here; Body,
            ' CC and Subject follow the same pattern.
            Dim s As String = CType(Me.ViewState("MailTo"), String)
            Return If((s Is Nothing), String.Empty, s)
        End Get
        Set(ByVal value As String)
            Me.ViewState("MailTo") = value
        End Set
    End Property

    <Description("The e-mail body text."), _
        Category("Appearance"), _
        Bindable(True), _
        DefaultValue("") _
    > _
    Public Overridable Property Body() As String
        Get
            Dim s As String = CType(Me.ViewState("Body"), String)
            Return If((s Is Nothing), String.Empty, s)
        End Get
        Set(ByVal value As String)
            Me.ViewState("Body") = value
        End Set
    End Property


    <Description("The copy or cc address(es)."), _
      Category("Appearance"), _
      Bindable(True), _
      DefaultValue("") _
     > _
    Public Overridable Property CC() As String
        Get
            Dim s As String = CType(Me.ViewState("CC"), String)
            Return If((s Is Nothing), String.Empty, s)
        End Get
        Set(ByVal value As String)
            Me.ViewState("CC") = value
        End Set
    End Property


    <Description("The e-mail subject."), _
     Category("Appearance"), _
     Bindable(True), _
     DefaultValue("") _
    > _
    Public Overridable Property Subject() As String
        Get
            Dim s As String = CType(Me.ViewState("Subject"), String)
            Return If((s Is Nothing), String.Empty, s)
        End Get
        Set(ByVal value As String)
            Me.ViewState("Subject") = value
        End Set
    End Property

    ''' <summary>
    ''' This tag key is used to render an HTML 5 Anchor element
    ''' </summary>
    Protected Overrides ReadOnly Property TagKey() As HtmlTextWriterTag
        Get
            Return HtmlTextWriterTag.A
        End Get
    End Property

    Protected Overrides Sub AddAttributesToRender(ByVal writer As System.Web.UI.HtmlTextWriter)
        MyBase.AddAttributesToRender(writer)
        ' The address is appended as given, and the query always starts with "?", so with no cc,
        ' subject or body the href ends in a bare "?". Example: MailTo x with Subject "Hi there"
        ' builds "mailto:x?&subject=Hi%20there", and the Replace below turns it into
        ' "mailto:x?subject=Hi%20there".
        Dim mailToStr As New StringBuilder("mailto:" & Me.MailTo & "?")
        If Me.CC <> String.Empty Then
            ' Values are URL-encoded as they are appended. The True flag below also
            ' HTML-encodes the finished href.
            mailToStr.Append("&cc=" & Uri.EscapeDataString(Me.CC))
        End If
        If Me.Subject <> String.Empty Then
            mailToStr.Append("&subject=" & Uri.EscapeDataString(Me.Subject))
        End If
        If Me.Body <> String.Empty Then
            mailToStr.Append("&body=" & Uri.EscapeDataString(Me.Body))
        End If
        ' Replace affects every "?&" in the string, including any inside the address.
        writer.AddAttribute(HtmlTextWriterAttribute.Href, mailToStr.ToString().Replace("?&", "?"), True)
    End Sub


End Class
