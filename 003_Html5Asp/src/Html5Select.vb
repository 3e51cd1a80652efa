' Extends the drop-down list with HTML5 select attributes (autofocus, disabled, form, multiple,
' required, size) and an optional leading option with an empty value. Each property keeps its
' value in ViewState so it survives postbacks, and the getters fall back to defaults when a key is
' unset. AddAttributesToRender is where these values become markup. It also inserts the empty
' option there, so the base rendering of items includes it.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.ComponentModel
Imports System.Drawing


<AspNetHostingPermission(Security.Permissions.SecurityAction.Demand, Level:=AspNetHostingPermissionLevel.Minimal), AspNetHostingPermission(Security.Permissions.SecurityAction.InheritanceDemand, Level:=AspNetHostingPermissionLevel.Minimal)> _
<ToolboxData("<{0}:Html5Select runat=""server""></{0}:Html5Select>"), ToolboxBitmap(GetType(Html5Select), "Select.bmp")> _
Public Class Html5Select
    Inherits DropDownList


    <DefaultValue(False)> _
     <BindableAttribute(True)> _
    <Description("Automatically gives focus to this element when the page loads.")> _
    <CategoryAttribute("Behavior")> _
    Public Overridable Property AutoFocus() As Boolean
        Get
            ' Starts at False so an unset key reads as False. The Try swallows a stored value that
            ' cannot convert to Boolean and leaves False. The other Boolean getters follow the
            ' same pattern.
            Dim abool As Boolean = False
            Try
                abool = ViewState("AutoFocus")
            Catch ex As Exception
            End Try

            Return abool

        End Get
        Set(ByVal Value As Boolean)
            ViewState("AutoFocus") = Value

        End Set
    End Property

    <DefaultValue(False)> _
      <BindableAttribute(True)> _
    <Description("Disables the input control. The button won't accept changes from the user. It also cannot receive focus and will be skipped when tabbing.")> _
    <CategoryAttribute("Behavior")> _
    Public Overridable Property Disabled() As Boolean
        Get
            Dim abool As Boolean = False
            Try
                abool = ViewState("Disabled")
            Catch ex As Exception
            End Try
            Return abool
        End Get
        Set(ByVal Value As Boolean)
            ViewState("Disabled") = Value
        End Set
    End Property


    <DefaultValue("")> _
    <BindableAttribute(True)> _
    <CategoryAttribute("Behavior")> _
    <DescriptionAttribute("Text of an option with an empty value, added as the first item of the list when set.")> _
    Public Overridable Property EmptyText() As String
        Get
            ' Returns Nothing until set. VB string comparison treats Nothing as equal to
            ' String.Empty, so an unset value and an empty one both skip the empty option.
            Return ViewState("EmptyText")
        End Get
        Set(ByVal Value As String)
            ViewState("EmptyText") = Value
        End Set
    End Property
    <DefaultValue("")> _
    <BindableAttribute(True)> _
    <CategoryAttribute("Behavior")> _
     <DescriptionAttribute("Defines one or more forms the input field belongs to.")> _
     Public Overridable Property Form() As String
        Get
            Return ViewState("Form")
        End Get
        Set(ByVal Value As String)
            ViewState("Form") = Value

        End Set
    End Property


    <DefaultValue(False)> _
     <BindableAttribute(True)> _
    <CategoryAttribute("Behavior")> _
    <DescriptionAttribute("Indicates the element allows multiple selections.")> _
    Public Overridable Property Multiple() As Boolean
        Get
            Dim abool As Boolean = False
            Try
                abool = ViewState("Multiple")
            Catch ex As Exception
            End Try
            Return abool

        End Get
        Set(ByVal Value As Boolean)
            ViewState("Multiple") = Value
        End Set
    End Property


    <DefaultValue(False)> _
      <BindableAttribute(True)> _
    <CategoryAttribute("Behavior")> _
     <DescriptionAttribute("Indicates the element should be required for completion of form.")> _
    Public Overridable Property Required() As Boolean
        Get
            Dim abool As Boolean = False
            Try
                abool = ViewState("Required")
            Catch ex As Exception
            End Try

            Return abool
        End Get
        Set(ByVal Value As Boolean)
            ViewState("Required") = Value
        End Set
    End Property


    <DefaultValue(False)> _
    <BindableAttribute(True)> _
    <CategoryAttribute("Behavior")> _
     <DescriptionAttribute("Indicates the number of items visible when list is dropped down.")> _
    Public Overridable Property Size() As Integer
        Get
            ' The default is 1, or 4 when Multiple is on, and a stored value always wins. With
            ' Multiple on and nothing stored, the getter returns 4, but no size attribute is
            ' rendered because rendering checks the stored key rather than this result.
            Dim i As Integer = 1
            Try
                If Multiple Then
                    i = 4
                End If
                If ViewState("Size") IsNot Nothing Then
                    i = ViewState("Size")
                End If
            Catch ex As Exception
            End Try
            Return i
        End Get
        Set(ByVal Value As Integer)
            ViewState("Size") = Value
        End Set
    End Property

    ''' <summary>
    ''' Size, disabled and multiple go straight to the writer, while form, required and autofocus
    ''' are put in the Attributes collection for the base call to write. Each one is emitted only
    ''' when its ViewState key exists and its value is on.
    ''' </summary>
    Protected Overrides Sub AddAttributesToRender(ByVal writer As System.Web.UI.HtmlTextWriter)

        '<select form="form_id"> 
        '    <option value="volvo">Volvo</option>
        '    <option value="saab">Saab</option>
        '    <option value="opel">Opel</option>
        '    <option value="audi">Audi</option>
        '</select>

        If ViewState("Form") IsNot Nothing And Form <> String.Empty Then
            Attributes.Add("form", Form)
        End If

        ' A stored Size of 0 or less writes no attribute.
        If ViewState("Size") IsNot Nothing And Size > 0 Then
            writer.AddAttribute(HtmlTextWriterAttribute.Size, Size.ToString())
        End If

        'disabled = "disabled" 
        If ViewState("Disabled") IsNot Nothing And Disabled Then
            writer.AddAttribute(HtmlTextWriterAttribute.Disabled, "disabled")
        End If

        'multiple = "multiple" 
        If ViewState("Multiple") IsNot Nothing And Multiple Then
            writer.AddAttribute(HtmlTextWriterAttribute.Multiple, "multiple")
        End If

        If ViewState("Required") IsNot Nothing And Required Then
            Attributes.Add("required", "required")
        End If

        If ViewState("AutoFocus") IsNot Nothing And AutoFocus Then
            Attributes.Add("autofocus", "autofocus")
        End If

        ' Has to follow the Attributes.Add calls above, since the base call is what writes the
        ' Attributes collection into the tag.
        MyBase.AddAttributesToRender(writer)

        If ViewState("EmptyText") IsNot Nothing And EmptyText <> String.Empty Then
            ' With EmptyText "Choose", a first option with value "" and text "Choose" is inserted.
            ' This runs before RenderContents, so the base writes it along with the other items.
            Items.Insert(0, New ListItem(EmptyText, ""))

        End If

        writer.BeginRender()

    End Sub

    Protected Overrides Sub RenderContents(ByVal writer As System.Web.UI.HtmlTextWriter)
        MyBase.RenderContents(writer)

    End Sub

End Class
