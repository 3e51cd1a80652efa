Imports System.Web.UI

''' <summary>
''' Page where a signed-in employee or client employee changes their own password, picking which
''' object to use from the session's object type.
''' </summary>
Public Class ChangePassword
    Inherits System.Web.UI.Page

    Dim GeneralPreferences As New TTS.GeneralPreferences
    Dim GeneralPreferencess As New TTS.GeneralPreferencess
    Dim objEmployee As New TTS.Employee
    Dim objEmployees As New TTS.Employees
    Dim objClientEmployee As New TTS.ClientEmployee
    Dim objClientEmployees As New TTS.ClientEmployees
    ''' <summary>
    ''' One instance both decrypts the stored password for comparison and encrypts the new one
    ''' before saving.
    ''' </summary>
    Dim Decryption As New Encryption.RijndaelEnhancedEncryptionForPassword

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Without a session object type the user is sent to Login.aspx, and Response.End stops the
        ' rest of the page from running.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        LoadTag()
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        Try
            ' Page fields are rebuilt on every request, so the session's user object is copied
            ' into the page field on each load, postbacks included; imgupdate_Click and SaveValues
            ' then work on that copy.
            If Session("ses_object_type") = TTS.Utilities.object_type_employee Then
                objEmployee = CType(Session("ses_objEmployee"), TTS.Employee)
                ' Once one type matches, the jump to lup skips the second type check.
                GoTo lup
            End If
            If Session("ses_object_type") = TTS.Utilities.object_type_client_employee Then
                objClientEmployee = CType(Session("ses_objClientEmployee"), TTS.ClientEmployee)
                GoTo lup
            End If
        Catch ex As Exception
            ' The exception is kept in the session so ErrorPage.aspx can read it after the
            ' redirect.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
lup:
        ' Preferences are fetched by the AccountId of whichever user object the session holds.
        If Session("ses_object_type") = TTS.Utilities.object_type_employee Then
            GeneralPreferences = CType(GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString), TTS.GeneralPreferences)
        ElseIf Session("ses_object_type") = TTS.Utilities.object_type_client_employee Then
            GeneralPreferences = CType(GeneralPreferencess.GetById(Session("ses_objClientEmployee").AccountId.ToString), TTS.GeneralPreferences)
        End If

        ' The breadcrumb link is added only on the first load, not on postbacks.
        If Not IsPostBack Then
            Dim tagNavigation As NavigationTag
            tagNavigation = Page.FindControl("tagNavigation")
            With tagNavigation
                .AddLink("Change Password", "ChangePassword.aspx")
            End With
        End If
        ' Both message labels are hidden on every load, so a message shows only on the postback
        ' that set it.
        LabCurrent.Visible = False

        labupdate.Visible = False
    End Sub

    Private Sub LoadTag()

        Dim tagStartTags As StartTags
        tagStartTags = Page.FindControl("tagStartTags")
        With tagStartTags
            .SetFilePrivileges()
        End With

        Dim tagHeader As HeaderTag
        tagHeader = Page.FindControl("tagHeader")
        tagHeader.strHeader = "Change Password"

        Dim tagFormA As FormTagA
        tagFormA = Page.FindControl("tagFormA")
        tagFormA.strHeader = "Change Password"
    End Sub


    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgupdate.Click
        ' Page validators must pass before any password is compared.
        Page.Validate()
        If Not Page.IsValid Then
            Exit Sub
        End If
        If Session("ses_object_type") = TTS.Utilities.object_type_employee Then
            ' The stored password is decrypted and compared with the trimmed input, so a typed "
            ' abc " matches a stored "abc"; the new password is encrypted exactly as typed,
            ' without trimming.
            Dim strCurrentPassword As String = Decryption.PerformDecryption(objEmployee.Password)
            If Trim(txtCurrentPassword.Text.ToString) = strCurrentPassword Then
                objEmployee.Password = Decryption.PerformEncryption(TxtNewPassword.Text.ToString)
                SaveValues()
                labupdate.Visible = True
                ' The session is refreshed with the saved object so later requests see the new
                ' password.
                Session("ses_objEmployee") = objEmployee
            Else
                LabCurrent.Visible = True
            End If
        ElseIf Session("ses_object_type") = TTS.Utilities.object_type_client_employee Then
            Dim strCurrentPassword As String = Decryption.PerformDecryption(objClientEmployee.Password)
            If Trim(txtCurrentPassword.Text.ToString) = strCurrentPassword Then
                objClientEmployee.Password = Decryption.PerformEncryption(TxtNewPassword.Text.ToString)
                SaveValues()
                labupdate.Visible = True
                Session("ses_objClientEmployee") = objClientEmployee
            Else
                LabCurrent.Visible = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Save returns an object that replaces the page field; only TSException is caught here, so any
    ''' other exception propagates.
    ''' </summary>
    Private Sub SaveValues()
        Try
            If Session("ses_object_type") = TTS.Utilities.object_type_employee Then
                objEmployee = objEmployees.Save(objEmployee, True, True)
            ElseIf Session("ses_object_type") = TTS.Utilities.object_type_client_employee Then
                objClientEmployee = objClientEmployees.Save(objClientEmployee, True, True)
            End If
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    Private Sub btnback_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnback.Click
        ' The back button's destination depends on the user type: Dashboard for employees,
        ' TimesheetApproval for client employees.
        If Session("ses_object_type") = TTS.Utilities.object_type_employee Then
            Response.Redirect("Dashboard.aspx")
        ElseIf Session("ses_object_type") = TTS.Utilities.object_type_client_employee Then
            Response.Redirect("TimesheetApproval.aspx")
        End If

    End Sub
End Class
