' Abstract base for the link controls that holds the display Text in ViewState and writes it as
' element content. RenderContents writes nothing unless a subclass's TagKey is the anchor tag. The
' inherited WebControl default is a span, so EmailLink, MapLink and PhoneLink each override
' TagKey.
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.ComponentModel.Design

Public MustInherit Class Html5Link
    Inherits WebControl

    <PersistenceMode(PersistenceMode.InnerDefaultProperty), _
       DefaultValue(""), _
       Category("Appearance"), _
       Bindable(True), _
       Localizable(True), _
       Description("The text displayed.") _
      > _
    Public Property Text() As String
        Get
            Dim s As String = ""
            Try
                s = Me.ViewState("Text")
            Catch ex As Exception

            End Try
            Return s
        End Get
        Set(ByVal Value As String)
            Me.ViewState("Text") = Value
        End Set
    End Property

    ''' <summary>
    ''' Only writes body text in Anchor (a) elements
    ''' </summary>
    Protected Overrides Sub RenderContents(ByVal writer As System.Web.UI.HtmlTextWriter)
        Try
            If Me.TagKey = HtmlTextWriterTag.A Then
                ' WriteEncodedText HTML-encodes the text, so any markup in Text appears literally
                ' on the page.
                writer.WriteEncodedText(Me.Text)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        MyBase.Render(writer)
    End Sub

End Class
