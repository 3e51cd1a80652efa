' Date and month input controls that pass range and step limits to the browser as HTML5
' attributes. Max and Min are kept in ViewState as short-date text in the server culture and
' converted back to Date when read. AddAttributesToRender then rewrites them in the invariant
' yyyy-MM-dd or yyyy-MM form and calls the base Html5Input last. MonthInput changes only Type,
' which selects the shorter format.
Imports System
Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing

<ParseChildren(True, "Text")> _
<ToolboxData("<{0}:DateInput runat=""server"" ID=""DateInput1"" />")> _
<ToolboxBitmap(GetType(DateInput), "DateInput.bmp")> _
<DefaultProperty("Text"), _
ValidationProperty("Text"), _
AspNetHostingPermission(Security.Permissions.SecurityAction.InheritanceDemand, _
    Level:=AspNetHostingPermissionLevel.Minimal), _
AspNetHostingPermission(Security.Permissions.SecurityAction.Demand, _
    Level:=AspNetHostingPermissionLevel.Minimal)> _
Public Class DateInput
    Inherits Html5Input

    Public Sub New()
        MyBase.New()
        Me.Type = InputType.DateInput
    End Sub

    Public Property Max() As Date
        Get
            ' Reading converts the stored short-date text back with the current culture. If the
            ' conversion throws, the default Date is returned, and AddAttributesToRender treats
            ' that as unset.
            Dim _date As New Date()
            Try
                _date = Me.ViewState("Max")
            Catch ex As Exception

            End Try
            Return _date
        End Get
        Set(ByVal value As Date)
            ' Only the date part is stored, so any time of day on the value is dropped.
            Me.ViewState("Max") = value.ToShortDateString
        End Set
    End Property

    Public Property Min() As Date
        Get
            Dim _date As New Date()
            Try
                _date = Me.ViewState("Min")
            Catch ex As Exception

            End Try
            Return _date
        End Get
        Set(ByVal value As Date)
            Me.ViewState("Min") = value.ToShortDateString
        End Set
    End Property

    ''' <summary>
    ''' Increment is measured in days
    ''' </summary>
    Public Property Increment() As Integer
        Get
            ' The 1 is returned only when converting the stored value throws.
            Dim _increment As Integer = 1
            Try
                _increment = Me.ViewState("Increment")
            Catch ex As Exception

            End Try
            Return _increment
        End Get
        Set(ByVal value As Integer)
            Me.ViewState("Increment") = value
        End Set
    End Property

    Protected Overrides Sub AddAttributesToRender(ByVal writer As System.Web.UI.HtmlTextWriter)
        ' Comparing a Date with Nothing compares it with the default Date, so an unset Max is
        ' skipped. The attribute text is the HTML5 form, yyyy-MM-dd or yyyy-MM for a month.
        Dim strFormat As String = If(Me.Type = InputType.Month, "yyyy-MM", "yyyy-MM-dd")
        If Not Me.Max = Nothing Then
            Me.Attributes.Add("max", Me.Max.ToString(strFormat, Globalization.CultureInfo.InvariantCulture))
        End If
        If Not Me.Min = Nothing Then
            Me.Attributes.Add("min", Me.Min.ToString(strFormat, Globalization.CultureInfo.InvariantCulture))
        End If
        ' Nothing here compares as 0, so step is written for any nonzero Increment; for example, 7
        ' gives step="7".
        If Not Me.Increment = Nothing Then
            Me.Attributes.Add("step", Me.Increment.ToString)
        End If
        MyBase.AddAttributesToRender(writer)
    End Sub


End Class


<DefaultProperty("Text")> _
<ToolboxData("<{0}:MonthInput runat=""server"" ID=""MonthInput1""/>")> _
<ToolboxBitmap(GetType(System.Web.UI.WebControls.Calendar))> _
<ParseChildren(True, "Text")> _
<ValidationProperty("Text")> _
<AspNetHostingPermission(Security.Permissions.SecurityAction.InheritanceDemand, _
Level:=AspNetHostingPermissionLevel.Minimal), _
AspNetHostingPermission(Security.Permissions.SecurityAction.Demand, _
Level:=AspNetHostingPermissionLevel.Minimal)> _
Public Class MonthInput
    Inherits DateInput

    Public Sub New()
        MyBase.New()
        ' Setting Month makes the inherited AddAttributesToRender format min and max as year and
        ' month only.
        Me.Type = InputType.Month
    End Sub

End Class
