' Defines an HTML5 button-style input server control and its Submit and Reset variants.
' ButtonInput sets its input type in the constructor, keeps the form-override settings in private
' fields, and turns them into formaction, formenctype, formtarget and formmethod attributes while
' rendering. Reset-type buttons get a confirm-then-reset click script. Every other type gets a
' postback reference carrying the argument "Click", which ASP.NET routes back to
' RaisePostBackEvent and so to the Click event. Submit and Reset change only the type, overwriting
' what the base constructor set.
Imports System
Imports System.Web.UI
Imports System.ComponentModel
Imports System.Web
Imports System.ComponentModel.Design
Imports System.Drawing

<ParseChildren(True, "Text")> _
<DefaultProperty("Text")> _
<ToolboxBitmapAttribute(GetType(ButtonInput), "ButtonInput.bmp")> _
<ToolboxDataAttribute("<{0}:Button runat=""server"" ID=""ButtonInput"" Text="""" />")> _
<AspNetHostingPermission(Security.Permissions.SecurityAction.Demand, _
    Level:=AspNetHostingPermissionLevel.Minimal), _
    AspNetHostingPermission(Security.Permissions.SecurityAction.InheritanceDemand, _
    Level:=AspNetHostingPermissionLevel.Minimal)> _
Public Class ButtonInput
    Inherits Html5Input
    Implements IPostBackEventHandler

    ''' <summary>
    ''' Raised on the server after a postback whose event argument is "Click"; handlers receive
    ''' EventArgs.Empty.
    ''' </summary>
    Public Event Click As EventHandler

    ''' <summary>
    ''' Overridable hook so derived classes can act before or instead of raising Click; an override
    ''' that skips MyBase.OnClick stops the event.
    ''' </summary>
    Protected Overridable Sub OnClick(ByVal e As EventArgs)
        RaiseEvent Click(Me, e)
    End Sub
    ''' <summary>
    ''' Called by the page during postback processing when this control's UniqueID was posted as the
    ''' event target; any argument other than the exact "Click" written by AddAttributesToRender is
    ''' ignored.
    ''' </summary>
    Public Sub RaisePostBackEvent(ByVal eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
        If eventArgument = "Click" Then
            OnClick(EventArgs.Empty)
        End If
    End Sub
    ''' <summary>
    ''' Unassigned is the first member, value 0, and makes AddAttributesToRender emit no
    ''' formenctype, so the form's own enctype applies; the other members map to the three standard
    ''' form encodings.
    ''' </summary>
    Public Enum Enctype
        Unassigned
        [Application]
        [FormData]
        [Text]
    End Enum

    ''' <summary>
    ''' Each member other than Unassigned maps to the matching browsing-context keyword (_self,
    ''' _blank, _parent, _top) in AddAttributesToRender.
    ''' </summary>
    Public Enum Target
        Unassigned
        [Self]
        [Blank]
        [Parent]
        [Top]
    End Enum

    ''' <summary>
    ''' Members map to lowercase method words at render time, e.g. PutData renders formmethod="put";
    ''' Unassigned renders nothing.
    ''' </summary>
    Public Enum Method
        Unassigned
        [PostData]
        [GetData]
        [PutData]
        [Delete]
    End Enum

    ''' <summary>
    ''' Runs before any derived constructor, so Submit and Reset replace this Button type with their
    ''' own.
    ''' </summary>
    Sub New()
        Me.Type = InputType.Button
    End Sub
    ''' <summary>
    ''' The form-override settings live in plain fields, not view state, so each request starts from
    ''' the values set in markup or code.
    ''' </summary>
    Dim _FormAction As String = ""
    <Category("Behavior"), _
    Bindable(True), _
    UrlProperty(), _
    DefaultValue(""), _
    Description("Overrides the form's action attribute.  Must be a valid URL that defines where to send the data when the form is submitted.")> _
    Public Overridable Property FormAction() As String
        Get
            ' A Nothing value, possible through the setter, reads back as empty, which
            ' AddAttributesToRender treats as no formaction.
            If _FormAction Is Nothing Then Return String.Empty
            ' App-relative paths are resolved for the browser on each read, e.g. "~/Save.aspx"
            ' becomes a path relative to the current page; the field keeps the raw value.
            Return ResolveClientUrl(_FormAction)
        End Get
        Set(ByVal value As String)
            _FormAction = value
        End Set
    End Property
    Dim _EncType As Enctype = Enctype.Unassigned
    <Category("Behavior"), _
    Bindable(True), _
    DefaultValue(GetType(Enctype), "Unassigned"), _
    Description("Overrides the form's enctype attribute.  Defines the mime type used to encode the content of the form.")> _
    Public Overridable Property FormEncType() As Enctype
        Get
            Return _EncType
        End Get
        Set(ByVal value As Enctype)
            _EncType = value
        End Set
    End Property
    Dim _Target As Target = Target.Unassigned
    <Category("Behavior"), _
    Bindable(True), _
    DefaultValue(GetType(Target), "Unassigned"), _
    Description("Overrides the form's target attribute.  Where to open the URL:" + vbCrLf + _
    "  Blank for new window" + vbCrLf + "  Self for the same frame " + vbCrLf + _
    " Parent opens in parent frameset" + vbCrLf + _
    "  Top opens in the full body of the window")> _
    Public Overridable Property FormTarget() As Target
        Get
            Return _Target
        End Get
        Set(ByVal value As Target)
            _Target = value
        End Set
    End Property

    Dim _Method As Method = Method.Unassigned
    <Category("Behavior"), _
    Bindable(True), _
    DefaultValue(GetType(Method), "Unassigned"), _
    Description("Overrides the form's method attribute.  Defines the HTTP method for sending data to the action URL.")> _
    Public Overridable Property FormMethod() As Method
        Get
            Return _Method
        End Get
        Set(ByVal value As Method)
            _Method = value
        End Set
    End Property


    Dim _FormNoValidate As Boolean = False
    <Category("Behavior"), _
    Bindable(True), _
    DefaultValue(False), _
    Description("Overrides the form's novalidate attribute.  If ""true"" the input field should not be validated when submitted.")> _
    Public Overridable Property FormNoValidate() As Boolean
        Get
            Return _FormNoValidate
        End Get
        Set(ByVal value As Boolean)
            _FormNoValidate = value
        End Set
    End Property
    <EditorBrowsable(EditorBrowsableState.Never), _
    Browsable(False)> _
    Private Shadows Property [MaxLength]() As Integer
        Get
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    ''' <summary>
    ''' Adds the form-override attributes and the click script, then lets the base class add its own
    ''' attributes.
    ''' </summary>
    Protected Overrides Sub AddAttributesToRender(ByVal Writer As HtmlTextWriter)

        ' An empty or unset action emits nothing, leaving the form's action in force.
        If FormAction <> String.Empty Then
            Attributes.Add("formaction", FormAction)
        End If
        ' Unassigned matches no Case, so no formenctype attribute is written; the same holds for
        ' target and method below.
        Select Case FormEncType
            Case Enctype.Application
                Attributes.Add("formenctype", "application/x-www-form-urlencoded")
            Case Enctype.FormData
                Attributes.Add("formenctype", "multipart/form-data")
            Case Enctype.Text
                Attributes.Add("formenctype", "text/plain")
        End Select

        Select Case FormTarget
            Case Target.Self
                Attributes.Add("formtarget", "_self")
            Case Target.Blank
                Attributes.Add("formtarget", "_blank")
            Case Target.Parent
                Attributes.Add("formtarget", "_parent")
            Case Target.Top
                Attributes.Add("formtarget", "_top")
        End Select

        Select Case FormMethod
            Case Method.PostData
                Attributes.Add("formmethod", "post")
            Case Method.GetData
                Attributes.Add("formmethod", "get")
            Case Method.PutData
                Attributes.Add("formmethod", "put")
            Case Method.Delete
                Attributes.Add("formmethod", "delete")
        End Select

        ' Reset buttons get a client-only handler instead of a postback reference, so clicking one
        ' never posts back through this control.
        If Me.Type = InputType.Reset Then
            ' The script calls reset() on document.<Form> only if the user confirms. It always
            ' returns false, so the browser's built-in reset never runs as well.
            Writer.AddAttribute("OnClick", "if(confirm('Are you sure you want to reset the form')){document." & Form & ".reset();};return false;")
        Else
            'Render attributes for Unique ID and Postback Event
            Writer.AddAttribute(HtmlTextWriterAttribute.Onclick, Page.ClientScript.GetPostBackEventReference(Me, "Click"))
        End If

        ' Called after the onclick attribute is queued on the writer, so the base class adds its
        ' attributes to the same tag.
        MyBase.AddAttributesToRender(Writer)
    End Sub
End Class
''' <summary>
''' Submit button: the same properties and postback onclick as ButtonInput, but it renders type
''' submit.
''' </summary>
<ToolboxBitmapAttribute(GetType(Submit), "Submit.bmp")> _
<DefaultProperty("Text")> _
<ToolboxDataAttribute("<{0}:Submit runat=""server"" ID=""Submit"" Text="""" />")> _
<ParseChildren(True, "Text")> _
<AspNetHostingPermission(Security.Permissions.SecurityAction.Demand, _
    Level:=AspNetHostingPermissionLevel.Minimal), _
    AspNetHostingPermission(Security.Permissions.SecurityAction.InheritanceDemand, _
    Level:=AspNetHostingPermissionLevel.Minimal)> _
Public Class Submit
    Inherits ButtonInput
    Sub New()
        Me.Type = InputType.Submit
    End Sub
End Class
''' <summary>
''' Reset button: its type makes AddAttributesToRender write the confirm-and-reset script instead of
''' a postback reference.
''' </summary>
<ToolboxBitmapAttribute(GetType(Reset), "Reset.bmp")> _
<ParseChildren(True, "Text")> _
<ToolboxDataAttribute("<{0}:Reset runat=""server"" ID=""Reset"" Text="""" />")> _
<DefaultProperty("Text")> _
<AspNetHostingPermission(Security.Permissions.SecurityAction.Demand, _
   Level:=AspNetHostingPermissionLevel.Minimal), _
   AspNetHostingPermission(Security.Permissions.SecurityAction.InheritanceDemand, _
   Level:=AspNetHostingPermissionLevel.Minimal)> _
Public Class Reset
    Inherits ButtonInput
    Sub New()
        Me.Type = InputType.Reset
    End Sub
End Class
