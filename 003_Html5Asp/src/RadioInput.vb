' Radio-button input that inherits CheckboxInput's Checked property and checked-attribute
' rendering, changing only the input type.
Imports System
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web
Imports System.Drawing

<DefaultProperty("Text")> _
<ToolboxBitmap(GetType(WebControls.RadioButton))> _
<ToolboxData("<{0}:RadioInput runat=""server"" />")> _
<ParseChildren(True, "Text")> _
<AspNetHostingPermission(Security.Permissions.SecurityAction.Demand, _
    Level:=AspNetHostingPermissionLevel.Minimal), _
    AspNetHostingPermission(Security.Permissions.SecurityAction.InheritanceDemand, _
    Level:=AspNetHostingPermissionLevel.Minimal)> _
Public Class RadioInput
    Inherits CheckboxInput
    ''' <summary>
    ''' Runs after CheckboxInput's constructor has set CheckBox, so the final type is Radio.
    ''' </summary>
    Sub New()
        Me.Type = InputType.Radio
    End Sub


End Class
