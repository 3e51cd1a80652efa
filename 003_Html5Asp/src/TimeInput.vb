' Time-only input that reuses all of DateTimeInput and differs from it only in Type.
Imports System
Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.Timers

<ParseChildren(True, "Text")> _
<ToolboxData("<{0}:TimeInput runat=""server"" ID=""TimeInput1"" />")> _
<ToolboxBitmap(GetType(TimeInput), "TimeInput.bmp")> _
<DefaultProperty("Text"), _
 ValidationProperty("Text"), _
AspNetHostingPermission(Security.Permissions.SecurityAction.InheritanceDemand, _
   Level:=AspNetHostingPermissionLevel.Minimal), _
AspNetHostingPermission(Security.Permissions.SecurityAction.Demand, _
   Level:=AspNetHostingPermissionLevel.Minimal)> _
Public Class TimeInput
    Inherits DateTimeInput

    Public Sub New()
        MyBase.New()
        ' TimeInput makes the inherited render step write min and max as HH:mm:ss, leaving out the
        ' date part of each stored Date.
        Me.Type = InputType.TimeInput
    End Sub

End Class
