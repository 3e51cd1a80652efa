' Loads, on each load of the menu control, the timesheet setup of the signed-in user's account
' into a public field. It picks the employee or client-employee session object by the stored
' object type, and sends visitors without a type to the login page.
Imports TTS

Public Class LeftMenu
    Inherits System.Web.UI.UserControl
    Public objTimesheetSetup As New TimesheetSetup
    Public objTimesheetSetups As New TimesheetSetups
    Private strErrorMessage As String = ""
    Private strMenuGroupId As String = ""
    Private objMenuItems As New MenuItems
    Public strId As String = ""
    Public strMenuId As String = ""
    Public strMenuSub As String = ""
    Public strMenuItem As String = ""
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Without an object type in session there is no account to read, so the request is
        ' redirected before any session object is dereferenced.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()

        End If

        ' An object type matching neither constant leaves objTimesheetSetup as the empty instance
        ' created with the field.
        If Session("ses_object_type") = TTS.Utilities.object_type_employee Then
            '+++++++++++++++++++++ OBJECT TYPE EMPLOYEE ++++++++++++++++++++++++++++++++++
            objTimesheetSetup = CType(objTimesheetSetups.GetById(CType(Session("ses_objEmployee"), Object).AccountId.ToString), TimesheetSetup)
        ElseIf Session("ses_object_type") = TTS.Utilities.object_type_client_employee Then
            '+++++++++++++++++++++ OBJECT TYPE Manager/Acount Admin ++++++++++++++++++++++++++++++++++
            objTimesheetSetup = CType(objTimesheetSetups.GetById(CType(Session("ses_objClientEmployee"), Object).AccountId.ToString), TimesheetSetup)
        End If
    End Sub
End Class
