' Checkbox input control that adds a view-state-backed Checked property to Html5Input and writes
' the checked attribute when that property is True.
Imports System
Imports System.Web.UI
Imports System.ComponentModel
Imports System.Web
Imports System.Drawing

<ToolboxBitmapAttribute(GetType(WebControls.CheckBox))> _
<ParseChildren(True, "Text")> _
<DefaultProperty("Text")> _
<ToolboxDataAttribute("<{0}:CheckboxInput runat=""server"" />")> _
<AspNetHostingPermission(Security.Permissions.SecurityAction.Demand, _
    Level:=AspNetHostingPermissionLevel.Minimal), _
    AspNetHostingPermission(Security.Permissions.SecurityAction.InheritanceDemand, _
    Level:=AspNetHostingPermissionLevel.Minimal)> _
Public Class CheckboxInput
    Inherits Html5Input

    Sub New()
        Me.Type = InputType.CheckBox
    End Sub

    <Category("Behavior"), _
    DefaultValue(False), _
    Bindable(True), _
    Description("Indicates the element should be checked when it first loads.")> _
    Public Overridable Property Checked() As Boolean
        Get
            Dim s As Boolean = False
            Try
                ' A missing entry converts to False; a value that cannot be converted is swallowed
                ' and also reads as False.
                s = CBool(ViewState("Checked"))
            Catch ex As Exception
                'Ignore any Errors
            End Try
            Return s
        End Get
        Set(ByVal value As Boolean)
            ViewState("Checked") = value
        End Set
    End Property

    Protected Overrides Sub AddAttributesToRender(ByVal Writer As HtmlTextWriter)
        ' Only True writes checked="checked"; False writes nothing, because the mere presence of
        ' the attribute checks the box.
        If Checked Then
            Writer.AddAttribute(HtmlTextWriterAttribute.Checked, "checked")
        End If

        ' The checked attribute is queued first, then the base class adds its attributes to the
        ' same tag.
        MyBase.AddAttributesToRender(Writer)
    End Sub
End Class
