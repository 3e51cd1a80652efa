' Local date-time input that reuses DateTimeInput entirely and differs from it only in Type.
Imports System
Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing

<ParseChildren(True, "Text")> _
<ToolboxData("<{0}:DateTimeLocalInput runat=""server"" ID=""DateTimeLocalInput1"" />")> _
<ToolboxBitmap(GetType(DateTimeLocal), "DateTimeLocal.bmp")> _
<DefaultProperty("Text"), _
ValidationProperty("Text"), _
AspNetHostingPermission(Security.Permissions.SecurityAction.InheritanceDemand, _
    Level:=AspNetHostingPermissionLevel.Minimal), _
AspNetHostingPermission(Security.Permissions.SecurityAction.Demand, _
    Level:=AspNetHostingPermissionLevel.Minimal)> _
Public Class DateTimeLocal
    Inherits DateTimeInput

    Public Sub New()
        MyBase.New()
        ' DateTimeLocal makes the inherited render step format min and max as yyyy-MM-ddTHH:mm:ss
        ' with no offset.
        Me.Type = InputType.DateTimeLocal
    End Sub

End Class
