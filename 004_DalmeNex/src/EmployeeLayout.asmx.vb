Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Web.Script.Services

''' <summary>
''' Script-callable service that saves one display preference per call. The preference is a color, a
''' layout, a layout top or a layout left, for either the session's employee or the session's client
''' employee. Each public method sets one field and calls a shared update routine, which decides
''' which field to save.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://tempuri.org/")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<ToolboxItem(False)> _
<ScriptService()> _
Public Class EmployeeLayout
    Inherits System.Web.Services.WebService
    ''' <summary>
    ''' These fields carry the single value from the public method to the update routine. A service
    ''' instance is created per request, so in each call only the field set by that method is
    ''' non-empty.
    ''' </summary>
    Dim strColor As String = ""
    Dim strLayout As String = ""
    Dim strLayoutTop As String = ""
    Dim strLayoutLeft As String = ""
    Dim strEmployeeId As String = ""
    Dim strClientEmployeeId As String = ""

    ''' <summary>
    ''' Despite its name, this method stores the color and returns nothing.
    ''' </summary>
    <WebMethod(EnableSession:=True)> _
    Public Sub GetColor(ByVal sColor As String, ByVal nEmployeeId As String)
        strEmployeeId = nEmployeeId
        strColor = sColor
        ' An empty color or an empty id makes the call do nothing.
        If strEmployeeId.Length > 0 And strColor.Length > 0 Then
            Call UpdateColor()
        End If
    End Sub

    <WebMethod(EnableSession:=True)> _
    Public Sub GetLayout(ByVal sLayout As String, ByVal nEmployeeId As String)
        strEmployeeId = nEmployeeId
        strLayout = sLayout
        If strEmployeeId.Length > 0 And strLayout.Length > 0 Then
            Call UpdateColor()
        End If
    End Sub

    <WebMethod(EnableSession:=True)>
    Public Sub GetLayoutTop(ByVal sLayoutTop As String, ByVal nEmployeeId As String)
        strEmployeeId = nEmployeeId
        strLayoutTop = sLayoutTop
        If strEmployeeId.Length > 0 And strLayoutTop.Length > 0 Then
            Call UpdateColor()
        End If
    End Sub

    <WebMethod(EnableSession:=True)>
    Public Sub GetLayoutLeft(ByVal sLayoutLeft As String, ByVal nEmployeeId As String)
        strEmployeeId = nEmployeeId
        strLayoutLeft = sLayoutLeft
        If strEmployeeId.Length > 0 And strLayoutLeft.Length > 0 Then
            Call UpdateColor()
        End If
    End Sub


    <WebMethod(EnableSession:=True)>
    Public Sub GetClientEmployeeColor(ByVal sColor As String, ByVal nClientEmployeeId As String)
        strClientEmployeeId = nClientEmployeeId
        strColor = sColor
        If strClientEmployeeId.Length > 0 And strColor.Length > 0 Then
            Call UpdateClientEmployeeColor()
        End If
    End Sub

    <WebMethod(EnableSession:=True)>
    Public Sub GetClientEmployeeLayout(ByVal sLayout As String, ByVal nClientEmployeeId As String)
        strClientEmployeeId = nClientEmployeeId
        strLayout = sLayout
        If strClientEmployeeId.Length > 0 And strLayout.Length > 0 Then
            Call UpdateClientEmployeeColor()
        End If
    End Sub

    <WebMethod(EnableSession:=True)>
    Public Sub GetClientEmployeeLayoutTop(ByVal sLayoutTop As String, ByVal nClientEmployeeId As String)
        strClientEmployeeId = nClientEmployeeId
        strLayoutTop = sLayoutTop
        If strClientEmployeeId.Length > 0 And strLayoutTop.Length > 0 Then
            Call UpdateClientEmployeeColor()
        End If
    End Sub

    <WebMethod(EnableSession:=True)>
    Public Sub GetClientEmployeeLayoutLeft(ByVal sLayoutLeft As String, ByVal nClientEmployeeId As String)
        strClientEmployeeId = nClientEmployeeId
        strLayoutLeft = sLayoutLeft
        If strClientEmployeeId.Length > 0 And strLayoutLeft.Length > 0 Then
            Call UpdateClientEmployeeColor()
        End If
    End Sub

    ''' <summary>
    ''' Exits unless a client employee is in the session and the given id parses to the same Guid.
    ''' An id string that is not a valid Guid throws in the New Guid call.
    ''' </summary>
    Private Sub UpdateClientEmployeeColor()
        Dim objClientEmployee As New TTS.ClientEmployee
        Dim objClientEmployees As New TTS.ClientEmployees
        If Session("ses_objClientEmployee") Is Nothing OrElse New Guid(strClientEmployeeId) <> New Guid(Session("ses_objClientEmployee").ClientEmployeeId.ToString) Then Exit Sub
        objClientEmployee = objClientEmployees.GetById(strClientEmployeeId)
        ' The checks run in the order color, layout, top, left, and only the first non-empty field
        ' is saved.
        If strColor.Length > 0 Then
            objClientEmployee.Color = strColor
        ElseIf strLayout.Length > 0 Then
            objClientEmployee.Layout = strLayout
        ElseIf strLayoutTop.Length > 0 Then
            objClientEmployee.LayoutTop = strLayoutTop
        ElseIf strLayoutLeft.Length > 0 Then
            objClientEmployee.LayoutLeft = strLayoutLeft
        End If

        objClientEmployees.Save(objClientEmployee, False, True)
    End Sub

    ''' <summary>
    ''' Same flow as UpdateClientEmployeeColor, checked against the session's employee and saved
    ''' through Employees.
    ''' </summary>
    Private Sub UpdateColor()
        Dim objEmployee As New TTS.Employee
        Dim objEmployees As New TTS.Employees
        If Session("ses_objEmployee") Is Nothing OrElse New Guid(strEmployeeId) <> New Guid(Session("ses_objEmployee").EmployeeId.ToString) Then Exit Sub
        objEmployee = objEmployees.GetById(strEmployeeId)

        If strColor.Length > 0 Then
            objEmployee.Color = strColor
        ElseIf strLayout.Length > 0 Then
            objEmployee.Layout = strLayout
        ElseIf strLayoutTop.Length > 0 Then
            objEmployee.LayoutTop = strLayoutTop
        ElseIf strLayoutLeft.Length > 0 Then
            objEmployee.LayoutLeft = strLayoutLeft
        End If

        objEmployees.Save(objEmployee, False, True)
    End Sub

End Class
