' Week input built directly on Html5Input. The constructor sets Type to InputType.WeekInput, and
' the class adds no properties or rendering of its own.
Imports System
Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

<ParseChildren(True, "Text")> _
  <ToolboxData("<{0}:WeekInput runat=""server"" ID=""WeekInput1"" />")> _
<DefaultProperty("Text")> _
 <ValidationProperty("Text"), _
AspNetHostingPermission(Security.Permissions.SecurityAction.InheritanceDemand, _
    Level:=AspNetHostingPermissionLevel.Minimal), _
AspNetHostingPermission(Security.Permissions.SecurityAction.Demand, _
    Level:=AspNetHostingPermissionLevel.Minimal)> _
Public Class WeekInput
    Inherits Html5Input

    Public Sub New()
        MyBase.New()
        Me.Type = InputType.WeekInput
    End Sub

End Class
