' Abstract base for HTML5 media controls that keeps every setting in ViewState so it survives
' postbacks. Each getter reads its entry inside a Try and returns its fallback only if the
' conversion throws, and setters validate or normalise before storing. Subclasses such as Audio
' read these properties while writing their own tag. INamingContainer gives child controls IDs
' scoped under this control.
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls

<ToolboxData("<{0}:Media runat=""server"" ID=""MediaElement1"" /></{0}:Media>")> _
Public MustInherit Class MediaElement
    Inherits System.Web.UI.Control
    Implements INamingContainer

    ''' <summary>
    ''' The values are 0, 1 and 2 in declaration order; Audio maps them to the preload values
    ''' "none", "metadata" and "auto".
    ''' </summary>
    Public Enum MediaPreLoad
        None
        Metadata
        Automatic
    End Enum


    <Description("The type of media element to write."), _
   DefaultValue("text"), _
   Bindable(True), _
   Category("Appearance")> _
    Protected Overridable Overloads Property Type() As String
        Get
            ' This returns Nothing until a subclass constructor or markup sets a value.
            Return Me.ViewState("Type")
        End Get
        Set(ByVal Value As String)
            ' Matching ignores case and the stored value is lowercase: "Audio" becomes "audio",
            ' and anything else, such as "text", becomes "video".
            Select Case Value.ToLower
                Case "video", "audio"
                    Me.ViewState("Type") = Value.ToLower
                Case Else
                    Me.ViewState("Type") = "video"
            End Select
        End Set
    End Property

    <Description("Should the element display controls for playing, rewinding, etc."), _
    DefaultValue("False"), _
    Bindable(True), _
    Category("Appearance")> _
    Public Overridable Property ControlsOn() As Boolean
        Get
            Dim _yes As Boolean = False
            Try
                ' An unset entry converts to False, so ControlsOn, AutoPlayOn and LoopOn all
                ' default to off.
                _yes = Me.ViewState("ControlsOn")
            Catch ex As Exception

            End Try
            Return _yes
        End Get
        Set(ByVal Value As Boolean)
            Me.ViewState("ControlsOn") = Value
        End Set
    End Property

    <Description("Should the element play upon loading"), _
   DefaultValue("False"), _
   Bindable(True), _
   Category("Behavior")> _
    Public Overridable Property AutoPlayOn() As Boolean
        Get
            Dim _yes As Boolean = False
            Try
                _yes = Me.ViewState("AutoPlayOn")
            Catch ex As Exception

            End Try
            Return _yes
        End Get
        Set(ByVal Value As Boolean)
            Me.ViewState("AutoPlayOn") = Value
        End Set
    End Property

    <Description("Should the media playback loop"), _
    DefaultValue("False"), _
    Bindable(True), _
    Category("Behavior")> _
    Public Overridable Property LoopOn() As Boolean
        Get
            Dim _yes As Boolean = False
            Try
                _yes = Me.ViewState("LoopOn")
            Catch ex As Exception

            End Try
            Return _yes
        End Get
        Set(ByVal Value As Boolean)
            Me.ViewState("LoopOn") = Value
        End Set
    End Property

    <Description("Should the media preload"), _
    DefaultValue("False"), _
   Bindable(True), _
   Category("Appearance")> _
    Public Overridable Property PreLoad() As MediaPreLoad
        Get
            Dim _pre As MediaPreLoad = MediaPreLoad.None
            Try
                ' The value is stored as an Integer and cast back, so an unset entry converts as 0
                ' and reads as None.
                _pre = CType(Me.ViewState("PreLoad"), MediaPreLoad)
            Catch ex As Exception

            End Try
            Return _pre
        End Get
        Set(ByVal Value As MediaPreLoad)
            Me.ViewState("PreLoad") = CInt(Value)
        End Set
    End Property

    <Bindable(True), _
        Category("Appearance"), _
        DefaultValue(""), _
        Description("The Css Class to apply to the Media Element."), _
        CssClassProperty()> _
    Public Overridable Property CssClass() As String
        Get
            Dim s As String = String.Empty
            Try
                ' Concatenating with "" turns a missing entry into an empty string, so callers
                ' such as Audio.Render can compare the result with "".
                s = "" & Me.ViewState("CssClass")
            Catch ex As Exception

            End Try
            Return s
        End Get
        Set(ByVal value As String)
            Me.ViewState("CssClass") = value
        End Set
    End Property

    <Description("The width of the element in pixels."), _
   Bindable(True), _
   DefaultValue(""), _
   Category("Appearance")> _
    Public Property Width() As Integer
        Get
            Dim _width As Integer = 100
            Try
                ' The 100 is returned only if converting the stored value throws.
                _width = Me.ViewState("Width")
            Catch ex As Exception

            End Try
            Return _width
        End Get
        Set(ByVal value As Integer)
            ' Zero and negative sizes are rejected with ArgumentException and nothing is stored;
            ' for example, 0 throws and 1 is kept.
            If value > 0 Then
                Me.ViewState("Width") = value
            Else
                Throw New ArgumentException("Width must be greater than 0 pixels.")
            End If
        End Set
    End Property

    <Description("The height of the element in pixels."), _
   Bindable(True), _
   DefaultValue(""), _
   Category("Appearance")> _
    Public Property Height() As Integer
        Get
            Dim _height As Integer = 100
            Try
                _height = Me.ViewState("Height")
            Catch ex As Exception

            End Try
            Return _height
        End Get
        Set(ByVal value As Integer)
            ' Height follows the same rule as Width: only values of 1 or more are stored.
            If value > 0 Then
                Me.ViewState("Height") = value
            Else
                Throw New ArgumentException("Height must be greater than 0 pixels.")
            End If

        End Set
    End Property


End Class
