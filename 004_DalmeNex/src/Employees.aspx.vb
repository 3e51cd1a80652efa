
''' <summary>
''' Employees.aspx, the employee list that EmployeeRoles, ProjectEmployee, EmployeeBillingRateHistory
''' and EmployeeTimeOffStatus return to: the account's employees with links to those pages, Add
''' (checked against the licence's user count, the login and the employee number) and Edit, both with
''' the employee's time-off approval (one of the account's time-off approvals) and time-off policy.
''' The class is not named Employees, which would hide TTS.Employees in pages that import TTS.
''' </summary>
Public Class EmployeeList
    Inherits System.Web.UI.Page

    Protected WithEvents Grd As GridView
    Protected WithEvents upAddIn, panNew As Panel
    Protected WithEvents ddTimeOffApproval, ddTimeOffPolicy As DropDownList
    Protected WithEvents txtID, txtFirstName, txtLastName, txtLoginId, txtPassword As TextBox
    Protected WithEvents LabID, LabLoginId, labUsers As Label
    Protected WithEvents imgSave, imgupdate, btnCancel, btnback, btnAdd As Button

    Dim objEmployees As New TTS.Employees

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        CType(Page.FindControl("tagStartTags"), StartTags).SetFilePrivileges()
        CType(Page.FindControl("tagHeader"), HeaderTag).strHeader = "Employees"
        CType(Page.FindControl("tagFormA"), FormTagA).strHeader = "Employee"
        CType(Page.FindControl("tagFormC"), FormTagC).strHeader = "Employees"
        If Not IsPostBack Then
            CType(Page.FindControl("tagNavigation"), NavigationTag).AddLink("Employees", "Employees.aspx")
            DataGrid()
        End If
    End Sub

    Private Sub DataGrid()
        Try
            Grd.DataSource = objEmployees.GetEmployees(True, "", "", "", "", "", "", "", "", "", "", #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Grd.DataBind()
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        If Not objEmployees.NumberOFEmployeeCreatationAllow(Session("ses_objEmployee").AccountId.ToString) Then
            labUsers.Visible = True
            Exit Sub
        End If
        txtID.Text = objEmployees.IDCheck(Session("ses_objEmployee").AccountId.ToString) + 1
        ShowForm(True)
    End Sub

    Private Sub Grd_SelectedIndexChanging(sender As Object, e As GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString()
        Dim objEmployee As TTS.Employee = objEmployees.GetById(ViewState("IDExpr").ToString())
        ShowForm(False)
        ddTimeOffApproval.SelectedIndex = ddTimeOffApproval.Items.IndexOf(ddTimeOffApproval.Items.FindByValue(objEmployee.TimeOffApprovalTypeId.ToString()))
        ddTimeOffPolicy.SelectedIndex = ddTimeOffPolicy.Items.IndexOf(ddTimeOffPolicy.Items.FindByValue(objEmployee.EmployeeTimeOffPolicyId.ToString()))
    End Sub

    ' The form for a new employee (bNew) or for the time-off choices of the employee in IDExpr.
    Private Sub ShowForm(ByVal bNew As Boolean)
        TimeOffDropDowns()
        panNew.Visible = bNew : imgSave.Visible = bNew : imgupdate.Visible = Not bNew
        upAddIn.Visible = True
    End Sub

    ' The account's active time-off approvals (Approval.IsTimeOff) and time-off policies.
    Private Sub TimeOffDropDowns()
        Dim objApprovals As New TTS.Approvals
        Dim objTimeOffPolicys As New TTS.TimeOffPolicys
        ddTimeOffApproval.Items.Clear()
        Try
            For Each objApproval As TTS.Approval In objApprovals.GetApprovals(True, "", False, "", "ac0122d5-3eb2-4d37-adc4-ec6210805968", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "")
                If objApproval.IsTimeOff Then ddTimeOffApproval.Items.Add(New ListItem(objApproval.Name, objApproval.ApprovalId.ToString))
            Next
            ddTimeOffPolicy.DataSource = objTimeOffPolicys.GetTimeOffPolicys(True, "", "", "ac0122d5-3eb2-4d37-adc4-ec6210805968", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddTimeOffPolicy.DataValueField = "TimeOffPolicyId"
        ddTimeOffPolicy.DataTextField = "Name"
        ddTimeOffPolicy.DataBind()
    End Sub

    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        If dd.Items.Count > 0 Then
            Return New Guid(dd.SelectedItem.Value)
        End If
    End Function

    Private Sub imgSave_Click(sender As Object, e As EventArgs) Handles imgSave.Click
        Dim strAccountId As String = Session("ses_objEmployee").AccountId.ToString
        LabID.Visible = objEmployees.EmployeeNumberCheck(txtID.Text, strAccountId)
        LabLoginId.Visible = objEmployees.LoginIdCheck(txtLoginId.Text)
        labUsers.Visible = Not objEmployees.NumberOFEmployeeCreatationAllow(strAccountId)
        If LabID.Visible Or LabLoginId.Visible Or labUsers.Visible Or Not IsNumeric(txtID.Text) Then Exit Sub
        ' The new employee starts from the signed-in employee's record (account, time zone, country,
        ' working days, dates) with its own key, number, names, login and password.
        Dim objEmployee As TTS.Employee = objEmployees.GetById(Session("ses_objEmployee").EmployeeId.ToString)
        objEmployee.EmployeeId = Guid.NewGuid()
        objEmployee.ID = CInt(txtID.Text)
        objEmployee.FirstName = txtFirstName.Text : objEmployee.MiddleInitial = "" : objEmployee.LastName = txtLastName.Text
        objEmployee.LoginId = txtLoginId.Text : objEmployee.EmailAddress = txtLoginId.Text
        objEmployee.Password = New Encryption.RijndaelEnhancedEncryptionForPassword().PerformEncryption(Trim(txtPassword.Text))
        objEmployee.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        objEmployee.StatusChangeDate = Now : objEmployee.CreationDate = Now : objEmployee.ModificationDate = Now
        objEmployee.CreatedById = Session("ses_objEmployee").EmployeeId
        objEmployee.ShowPic = False
        objEmployee.TimeOffApprovalTypeId = DropDownValue(ddTimeOffApproval)
        objEmployee.EmployeeTimeOffPolicyId = DropDownValue(ddTimeOffPolicy)
        Try
            objEmployees.Save(objEmployee, False, True)
            ' The employee's time-off balances from the chosen policy, as account creation makes them.
            Call New TTS.Accounts().SaveSetEmployeeTimeOffStatusRecords(objEmployee)
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        upAddIn.Visible = False
        DataGrid()
    End Sub

    Private Sub imgupdate_Click(sender As Object, e As EventArgs) Handles imgupdate.Click
        Dim objEmployee As TTS.Employee = objEmployees.GetById(ViewState("IDExpr").ToString())
        objEmployee.TimeOffApprovalTypeId = DropDownValue(ddTimeOffApproval)
        objEmployee.EmployeeTimeOffPolicyId = DropDownValue(ddTimeOffPolicy)
        objEmployee.ModificationDate = Now : objEmployee.ModifyById = Session("ses_objEmployee").EmployeeId
        Try
            objEmployees.Save(objEmployee, False, True)
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        upAddIn.Visible = False
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        upAddIn.Visible = False
    End Sub

    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub
End Class
