' Date-and-time input that serves as the base for the datetime, datetime-local and time fields.
' Max and Min go into ViewState as full date-time text in the current culture and are converted
' back when read. The render step reformats them with the invariant culture in the shape the
' current Type needs, then defers to Html5Input. DateTimeLocal and TimeInput inherit everything
' and change only Type, which switches the format string.
Imports System
Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.Timers

<ParseChildren(True, "Text")> _
<ToolboxData("<{0}:DateTimeInput runat=""server"" ID=""DateTimeInput1"" />")> _
<ToolboxBitmap(GetType(Timer))> _
 <DefaultProperty("Text")> _
 <ValidationProperty("Text"), _
AspNetHostingPermission(Security.Permissions.SecurityAction.InheritanceDemand, _
   Level:=AspNetHostingPermissionLevel.Minimal), _
AspNetHostingPermission(Security.Permissions.SecurityAction.Demand, _
   Level:=AspNetHostingPermissionLevel.Minimal)> _
Public Class DateTimeInput
    Inherits Html5Input

    Public Sub New()
        MyBase.New()
        Me.Type = InputType.DateTime
    End Sub

    Public Property Max() As Date
        Get
            Dim _dateTime As New Date()
            Try
                ' The stored text comes from Date.ToString under the current culture and is
                ' converted back the same way. A failed conversion leaves the default Date, which
                ' counts as unset when rendering.
                _dateTime = Me.ViewState("Max")
            Catch ex As Exception

            End Try
            Return _dateTime
        End Get
        Set(ByVal value As Date)
            ' Unlike DateInput, the time of day is kept in the stored text.
            Me.ViewState("Max") = value.ToString
        End Set
    End Property

    Public Property Min() As Date
        Get
            ' This is declared without New, but a Date local still starts at the default value, so
            ' the fallback matches Max.
            Dim _dateTime As Date
            Try
                _dateTime = Me.ViewState("Min")
            Catch ex As Exception

            End Try
            Return _dateTime
        End Get
        Set(ByVal value As Date)
            ' Min is stored as local text, as Max is.
            Me.ViewState("Min") = value.ToString
        End Set
    End Property

    Public Property Increment() As Integer
        Get
            Dim _increment As Integer = 1
            Try
                ' The 1 remains only if converting the stored value throws.
                _increment = Me.ViewState("Increment")
            Catch ex As Exception

            End Try
            Return _increment
        End Get
        Set(ByVal value As Integer)
            Me.ViewState("Increment") = value
        End Set
    End Property

    Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
        ' A default Date counts as unset, and no max attribute is written for it. The text is the
        ' HTML5 form: time HH:mm:ss, datetime-local without zone, datetime with the server's offset.
        Dim strFormat As String = "yyyy-MM-ddTHH:mm:sszzz"
        ' For example, with TimeInput a Max at half past two in the afternoon gives
        ' max="14:30:00".
        If Me.Type = InputType.TimeInput Then strFormat = "HH:mm:ss"
        If Me.Type = InputType.DateTimeLocal Then strFormat = "yyyy-MM-ddTHH:mm:ss"
        If Not Me.Max = Nothing Then
            Me.Attributes.Add("max", Me.Max.ToString(strFormat, Globalization.CultureInfo.InvariantCulture))
        End If
        If Not Me.Min = Nothing Then
            Me.Attributes.Add("min", Me.Min.ToString(strFormat, Globalization.CultureInfo.InvariantCulture))
        End If
        ' A zero Increment equals Nothing and writes no step; any other value is written
        ' unchanged, so 30 gives step="30".
        If Not Me.Increment = Nothing Then
            Me.Attributes.Add("step", Me.Increment.ToString)
        End If
        MyBase.AddAttributesToRender(writer)

    End Sub


End Class
