Imports System.ComponentModel

''' <summary>
''' The HTML5 input types the controls set in their constructors. The type attribute is the
''' name in lower case without "Input", DateTimeLocal written as datetime-local.
''' </summary>
Public Enum InputType
    Button
    Submit
    Reset
    CheckBox
    Radio
    DateInput
    Month
    DateTime
    DateTimeLocal
    TimeInput
    WeekInput
End Enum

''' <summary>
''' Base of the HTML5 input controls: renders one input tag whose value is Text and reads the
''' posted value back into Text. Subclasses add their attributes, then call the base last.
''' </summary>
Public Class Html5Input
    Inherits WebControl
    Implements IPostBackDataHandler

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Input)
    End Sub

    Dim _Type As InputType
    Protected Property Type() As InputType
        Get
            Return _Type
        End Get
        Set(ByVal value As InputType)
            _Type = value
        End Set
    End Property

    <PersistenceMode(PersistenceMode.InnerDefaultProperty), _
    Bindable(True), _
    Category("Appearance"), _
    DefaultValue(""), _
    Description("The value of the input.")> _
    Public Overridable Property Text() As String
        Get
            Return CType(ViewState("Text"), String)
        End Get
        Set(ByVal value As String)
            ViewState("Text") = value
        End Set
    End Property

    <Bindable(True), _
    Category("Behavior"), _
    DefaultValue(""), _
    Description("The id of the form the input belongs to.")> _
    Public Overridable Property Form() As String
        Get
            Return CType(ViewState("Form"), String)
        End Get
        Set(ByVal value As String)
            ViewState("Form") = value
        End Set
    End Property

    Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
        writer.AddAttribute(HtmlTextWriterAttribute.Type, Type.ToString.ToLower.Replace("input", "").Replace("timelocal", "time-local"))
        writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
        If Text <> String.Empty Then
            writer.AddAttribute(HtmlTextWriterAttribute.Value, Text)
        End If
        If Form <> String.Empty Then
            writer.AddAttribute("form", Form)
        End If
        ' Writes id, the Attributes the subclasses added, class and style.
        MyBase.AddAttributesToRender(writer)
    End Sub

    Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        Dim strValue As String = postCollection(postDataKey)
        If strValue Is Nothing OrElse strValue = Text Then
            Return False
        End If
        Text = strValue
        Return True
    End Function

    Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
    End Sub
End Class
