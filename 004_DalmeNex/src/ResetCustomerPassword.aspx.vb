' Lets a logged-in user pick a client employee belonging to their account and give that employee a
' new, encrypted password. Page_Load sends visitors without a session object type to the login
' page, then sets up the header, form and privilege tags and loads the account's general
' preferences. Only the first request fills the navigation link, the menu and the employee
' dropdown. The update click validates the page, loads the chosen employee into objClientEmployee,
' sets its password and hands that same object to SaveValues. The confirmation label is hidden on
' every load and shown again only by the update click.
Option Explicit On
Imports TTS.Utilities
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Collections
Imports System.Web

Imports TTS
Imports System.Web.HttpServerUtility
Imports Encryption

Public Class ResetCustomerPassword
    Inherits System.Web.UI.Page
    Private GeneralPreferences As New GeneralPreferences
    Private GeneralPreferencess As New GeneralPreferencess
    Private objClientEmployee As New TTS.ClientEmployee
    Private objClientEmployees As New ClientEmployees
    Dim Encryption As New Encryption.RijndaelEnhancedEncryptionForPassword
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' With no session object type there is no login, so the request is sent away before later
        ' lines read session values such as ses_objEmployee.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        LoadTag()
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        ' Preferences are looked up by the account id of the employee held in session, so the
        ' session must contain that object.
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)

        ' On postback the dropdown keeps its items and selection from view state, whereas
        ' rebinding it would lose the user's choice.
        If Not IsPostBack Then
            Dim ctrl As UserControl
            Dim tagNavigation2 As NavigationTag
            Dim tagMenu As MenuTag

            ctrl = Page.FindControl("tagNavigation")
            tagNavigation2 = ctrl
            With tagNavigation2
                .AddLink("Client Reset Password", "ResetCustomerPassword.aspx")
            End With

            ctrl = Page.FindControl("tagMenu")
            tagMenu = ctrl
            tagMenu.strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
            tagMenu.strMenuItem = "Application Setup"
            tagMenu.strMenuSub = "Client Reset Password"
            ClientEmployeeDropDown()
        End If
        ' Click handlers run after Page_Load, so the label stays hidden unless an update completes
        ' in this same request.
        labupdate.Visible = False
    End Sub
    Private Sub LoadTag()
        Dim cntrl As UserControl
        Dim tagstart As StartTags
        cntrl = Page.FindControl("tagStartTags")
        tagstart = cntrl
        tagstart.SetFilePrivileges()

        Dim tag As HeaderTag
        cntrl = Page.FindControl("tagHeader")
        tag = cntrl
        tag.strHeader = "Client Reset Password"

        Dim tagFormA As FormTagA
        Dim ctrl As UserControl
        ctrl = Page.FindControl("tagFormA")
        tagFormA = ctrl
        tagFormA.strHeader = "Client Reset Password"

    End Sub
    Private Sub ClientEmployeeDropDown()

        Dim ClientEmployeeList As New System.Collections.ArrayList
        ' The list is scoped to the signed-in employee's account through its AccountId.
        ClientEmployeeList = objClientEmployees.GetClientEmployees(True, "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "")
        ddClientEmployee.DataSource = ClientEmployeeList
        ddClientEmployee.DataValueField = "ClientEmployeeId"
        ddClientEmployee.DataTextField = "FullName"

        If ClientEmployeeList.Count > 0 Then
            ddClientEmployee.SelectedIndex = 0
        End If
        ddClientEmployee.DataBind()
    End Sub

    Private Sub imgupdate_Click(sender As Object, e As EventArgs) Handles imgupdate.Click
        If Not Page.IsValid Then Exit Sub

        Try
            ' With an empty list SelectedItem is Nothing, so the lookup fails and the exception is
            ' stored in session for ErrorPage.
            objClientEmployee = objClientEmployees.GetById(ddClientEmployee.SelectedItem.Value)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' Surrounding spaces are trimmed before encryption, so they never become part of the
        ' stored password.
        objClientEmployee.Password = Encryption.PerformEncryption(Trim(TxtNewPassword.Text.ToString))
        SaveValues()
        labupdate.Visible = True
        labupdate.Text = objClientEmployee.FullName + " password has been successfully changed."
        labupdate.ToolTip = objClientEmployee.FullName + " password has been successfully changed."
    End Sub

    Private Sub SaveValues()
        Try
            ' Only TSException is sent to ErrorPage; any other exception propagates out of the
            ' click handler.
            objClientEmployees.Save(objClientEmployee, False, True)
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Leaves without saving anything entered on the form.
    ''' </summary>
    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub
End Class
