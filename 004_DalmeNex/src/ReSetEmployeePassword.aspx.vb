' Lets a signed-in user pick an employee from the session's account and replace that employee's
' password with an encrypted form of the entered text. Page_Load rejects requests without a
' session and sets up the header and privilege controls on every request. On the first load only,
' it also fills the navigation, the menu and the employee dropdown. The update button then loads
' the chosen employee, encrypts the new password, saves it through Employees and shows a
' confirmation. Failures store the exception in Session("ses_objException") and redirect to
' ErrorPage.aspx.
Imports TTS
Imports Encryption
Imports System.Web.UI

Public Class ReSetEmployeePassword
    Inherits System.Web.UI.Page
    Dim GeneralPreferences As New TTS.GeneralPreferences
    Dim GeneralPreferencess As New TTS.GeneralPreferencess
    Dim objEmployee As New TTS.Employee
    Dim objEmployees As New TTS.Employees
    Dim objEncryption As New Encryption.RijndaelEnhancedEncryptionForPassword


    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Any request without ses_object_type in session is sent to the login page, and
        ' Response.End stops the rest of the load.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        ' Runs on postbacks too, so privileges and headers are set on every request.
        LoadTag()

        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        ' Reads AccountId late-bound from the session employee object.
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)

        If Not IsPostBack Then

            'Insert Menu into Navigation


            Dim UcNavigation As UserControl = DirectCast(Page.FindControl("tagNavigation"), UserControl)
            Dim NavigationTag As NavigationTag = DirectCast(UcNavigation, NavigationTag)

            With NavigationTag
                .AddLink("Reset Emplpoyee Password", "ReSetEmployeePassword.aspx")
            End With


            'SET DEFAULT MENU USER CONTROL FROM DATABASE
            Dim UcMenu As UserControl
            Dim tagMenu As MenuTag
            UcMenu = DirectCast(Page.FindControl("tagMenu"), UserControl)
            tagMenu = DirectCast(UcMenu, MenuTag)
            tagMenu.strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
            tagMenu.strMenuItem = "Application Setup"
            tagMenu.strMenuSub = "Employee Reset Password"


            ' Bound only on the first load, so a postback does not rebind the list and reset the
            ' user's selection.
            EmployeeDropDown()

        End If

        ' Hidden on every load; the click handler runs after Page_Load and shows it again, so the
        ' message appears only on the request that saved.
        labupdate.Visible = False
    End Sub
    Private Sub LoadTag()

        'SET PRIVILEGES
        Dim UcStartTags As UserControl = DirectCast(Page.FindControl("tagStartTags"), UserControl)
        Dim StartTag As StartTags = DirectCast(UcStartTags, StartTags)
        StartTag.SetFilePrivileges()


        'LOAD HEADER
        Dim UcHeader As UserControl = DirectCast(Page.FindControl("tagHeader"), UserControl)
        Dim HeaderTag As HeaderTag = DirectCast(UcHeader, HeaderTag)
        HeaderTag.strHeader = "Employee Reset Password"

        'SET TITLE BOXED CONTROL FROM DATABASE
        Dim UcFormTagA As UserControl = DirectCast(Page.FindControl("tagFormA"), UserControl)
        Dim tagFormA As FormTagA = DirectCast(UcFormTagA, FormTagA)
        tagFormA.strHeader = "Employee Reset Password"


    End Sub
    Private Sub EmployeeDropDown()

        Dim arrEmployee As New ArrayList

        ' The only argument taken from state is the session account id; every other argument is
        ' blank, zero, False or 1/1/1900.
        arrEmployee = objEmployees.GetEmployees(True, "", "", "", "", "", "", "", "", "", "", #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString, 0, "", "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", 0, "", 0, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")

        ddEmployee.DataSource = arrEmployee
        ddEmployee.DataValueField = "EmployeeId"
        ddEmployee.DataTextField = "FullName"

        If arrEmployee.Count > 0 Then
            ddEmployee.SelectedIndex = 0
        End If
        ddEmployee.DataBind()

    End Sub

    Private Sub imgupdate_Click(sender As Object, e As EventArgs) Handles imgupdate.Click
        ' Stops when any validator on the page failed.
        If Not Page.IsValid Then Exit Sub
        Try
            objEmployee = objEmployees.GetById(ddEmployee.SelectedItem.Value)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' Overwrites the loaded employee's password with the encrypted text before saving.
        objEmployee.Password = objEncryption.PerformEncryption(TxtNewPassword.Text.ToString)

        ' SaveValues saves the objEmployee field set above, so this call must follow the lookup
        ' and the encryption.
        SaveValues()
        labupdate.Visible = True
        labupdate.Text = objEmployee.FullName & " password has been successfully changed."
        labupdate.ToolTip = objEmployee.FullName & " password has been successfully changed."

    End Sub
    Private Sub SaveValues()

        Try
            ' Only TSException is caught here; any other exception from Save propagates.
            objEmployees.Save(objEmployee, False, True)
        Catch ex As TSException

            '' Exception -------------------------------
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try


    End Sub

    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub
End Class
