Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports TTS
Partial Class ClientEmployeeChangePassword
    Inherits System.Web.UI.Page

#Region "Public Variables"

    ''' <summary>
    ''' Each field starts as a fresh instance on every request; Page_Load swaps in the session copy
    ''' that matches the logged-in object type, and only that one is edited and saved.
    ''' </summary>
    Private objEmployee As New Employee
    Private objEmployees As New Employees
    Private objClientEmployee As New TTS.ClientEmployee
    Private objClientEmployees As New ClientEmployees
    ''' <summary>
    ''' Used both ways: it decrypts the stored password for comparison and encrypts the new one
    ''' before it is saved.
    ''' </summary>
    Private objEncryption As New Encryption.RijndaelEnhancedEncryptionForPassword

#End Region

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Without a session object type, the user is sent to the login page before any control
        ' setup runs.
        If Session.Item("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        LoadTag()
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        Try
            ' The ses_object_type value decides which account kind is loaded. Any other value
            ' leaves both fields as new, empty instances.
            If Session.Item("ses_object_type") = TTS.Utilities.object_type_employee Then
                objEmployee = CType(Session.Item("ses_objEmployee"), Employee)
            ElseIf Session.Item("ses_object_type") = TTS.Utilities.object_type_client_employee Then
                objClientEmployee = DirectCast(Session.Item("ses_objClientEmployee"), TTS.ClientEmployee)
            End If
        Catch ex As Exception
            ' The exception is put in session so the error page can read it after the redirect.
            Session.Add("ses_objException", ex)
            Response.Redirect("ErrorPage.aspx")
        End Try

        If Not IsPostBack Then
            Dim ctrlNavigaton As UserControl = DirectCast(Page.FindControl("tagNavigation"), UserControl)
            Dim tagNavigation As NavigationTag = DirectCast(ctrlNavigaton, NavigationTag)
            With tagNavigation
                .AddLink("Change Password", "ChangePassword.aspx")
            End With
        End If

        ' Both messages are hidden on every load. The click handler runs after Page_Load and
        ' re-shows the one that applies, so a message lasts only for the postback that produced
        ' it.
        LabCurrent.Visible = False
        labupdate.Visible = False

    End Sub

    ''' <summary>
    ''' Finds the shared user controls by ID and casts them. If a control is missing, the cast gives
    ''' Nothing and the next member access throws.
    ''' </summary>
    Private Sub LoadTag()
        Dim ctrlStartTags As UserControl = DirectCast(Page.FindControl("tagStartTags"), UserControl)
        Dim tagStartTags As StartTags = DirectCast(ctrlStartTags, StartTags)

        tagStartTags.SetFilePrivileges()

        Dim ctrlHeader As UserControl = DirectCast(Page.FindControl("tagHeader"), UserControl)

        Dim tagHeader As HeaderTag = DirectCast(ctrlHeader, HeaderTag)
        tagHeader.strHeader = "Change Password"

        Dim ctrlForm As UserControl = DirectCast(Page.FindControl("tagFormA"), UserControl)

        Dim tagForm As FormTagA = DirectCast(ctrlForm, FormTagA)

        tagForm.strHeader = "Change Password"
    End Sub

    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgupdate.Click
        ' Stops here if any validator on the page failed.
        If Not Page.IsValid Then Exit Sub

        If Session.Item("ses_object_type") = TTS.Utilities.object_type_employee Then

            ' The trimmed input must exactly match the decrypted stored password. For example, "
            ' abc " matches a stored "abc", but "ABC" does not.
            If Trim(txtCurrentPassword.Text.ToString) = objEncryption.PerformDecryption(objEmployee.Password) Then
                objEmployee.Password = objEncryption.PerformEncryption(Trim(TxtNewPassword.Text.ToString))

                SaveValues()

                labupdate.Visible = True

                ' The session is refreshed with the object that SaveValues returned, so later
                ' requests see the new password.
                Session.Item("ses_objEmployee") = objEmployee
            Else
                ' If the current password is wrong, nothing is saved and only the mismatch label
                ' is shown.
                LabCurrent.Visible = True
            End If

        ElseIf Session.Item("ses_object_type") = TTS.Utilities.object_type_client_employee Then

            If Trim(txtCurrentPassword.Text.ToString) = objEncryption.PerformDecryption(objClientEmployee.Password) Then
                objClientEmployee.Password = objEncryption.PerformEncryption(Trim(TxtNewPassword.Text.ToString))

                SaveValues()

                labupdate.Visible = True

                Session.Item("ses_objClientEmployee") = objClientEmployee
            Else
                LabCurrent.Visible = True
            End If

        End If
    End Sub

    ''' <summary>
    ''' Saves the object that matches the session type and replaces the field with the one Save
    ''' returns. Only TSException is caught; other exceptions propagate.
    ''' </summary>
    Private Sub SaveValues()

        Try
            If Session.Item("ses_object_type") = TTS.Utilities.object_type_employee Then
                objEmployee = objEmployees.Save(objEmployee, True, True)

            ElseIf Session.Item("ses_object_type") = TTS.Utilities.object_type_client_employee Then
                objClientEmployee = objClientEmployees.Save(objClientEmployee, True, True)

            End If
        Catch tex As TTS.TSException
            Session.Add("ses_objException", tex)
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub

    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        ' Leaves without saving anything.
        Response.Redirect("Dashboard.aspx")
    End Sub
End Class
