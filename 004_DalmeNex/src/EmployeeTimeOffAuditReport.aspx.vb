' Shows a page where a signed-in user picks an employee and a date range, then sees the matching
' time-off audit rows in a local report viewer. Page_Load checks the session and sets up the
' shared layout controls. On the first request it also fills the employee list according to the
' caller's roles. The search button runs SetValue to copy the inputs into page fields, then
' DataGrid, which gets a query from GetSQL and binds the result to the report. These fields reset
' on every request, so SetValue must run before GetSQL in the same postback.
Imports AjaxControlToolkit
Imports System.Collections
Imports System.Data
Imports System.Web.UI
Imports Microsoft.Reporting.WebForms

Public Class EmployeeTimeOffAuditReport
    Inherits System.Web.UI.Page

    Dim ds As DataSet

    ''' <summary>
    ''' Filter values are filled by SetValue and read by GetSQL, and they last only for the current
    ''' request.
    ''' </summary>
    Dim strEmployeeId As String = ""
    Dim strDepartmentId As String = ""
    Dim strLocationId As String = ""
    Dim strRoleId As String = ""
    Dim strTimeOffPolicyId As String = ""
    Dim strTimeOffTypeId As String = ""
    Dim strReportTypeId As String = ""
    ''' <summary>
    ''' The default date acts as a no-bound sentinel: GetSQL adds a date condition only when the
    ''' value differs from it.
    ''' </summary>
    Dim dtStateDate As Date = #1/1/1900#
    Dim dtEndDate As Date = #1/1/1900#

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' A request without this session value goes to the login page and stops there, so none of
        ' the code below runs.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        ' This runs on postbacks too, so the layout controls get their headers on every request.
        LoadTag()
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        If Not IsPostBack Then

            Dim tagNavigation As NavigationTag = DirectCast(Page.FindControl("tagNavigation"), NavigationTag)
            tagNavigation.AddLink("Employee Time Off Audit Report", "EmployeeTimeOffAuditReport.aspx")

            Dim tagMenu As MenuTag = DirectCast(Page.FindControl("tagMenu"), MenuTag)
            tagMenu.strMenuId = "0b24c10a-5beb-4e67-b2af-53fbadfcbb0c"
            tagMenu.strMenuItem = "User"
            tagMenu.strMenuSub = "Employee Time Off Audit Report"

            EmployeeDropDown()
        End If
    End Sub

    Private Sub LoadTag()
        Dim tagStartTags As StartTags = DirectCast(Page.FindControl("tagStartTags"), StartTags)
        tagStartTags.SetFilePrivileges()

        Dim tagHeader As HeaderTag = DirectCast(Page.FindControl("tagHeader"), HeaderTag)
        tagHeader.strHeader = "Employee Time Off Audit Report"

        Dim tagFormA As FormTagA = DirectCast(Page.FindControl("tagFormA"), FormTagA)
        tagFormA.strHeader = "Employee Time Off Audit Report"

        Dim tagFormC As FormTagC = DirectCast(Page.FindControl("tagFormC"), FormTagC)
        tagFormC.strHeader = "Employee Time Off Audit Report"

    End Sub

    Private Sub EmployeeDropDown()
        Dim objEmployee As New TTS.Employee
        Dim objEmployees As New TTS.Employees
        Dim arrList As New ArrayList
        ' The first matching role decides the list. The first branch passes the caller's own id as
        ' the second argument and the second branch passes it as a later argument. Only callers
        ' with neither role get an <All> entry at the top.
        If Session("ses_objEmployee").IsEmployeeHaveRole("5159c39b-159f-458e-9ea2-e8eb529a728f") Then
            arrList = objEmployees.GetEmployees(True, Session("ses_objEmployee").EmployeeId.ToString, , , , , , , , , , , , , , , , , Session("ses_objEmployee").AccountId.ToString)
        ElseIf Session("ses_objEmployee").IsEmployeeHaveRole("3134980e-432f-4fda-a0b3-8a4196c02d0f") Then
            arrList = objEmployees.GetEmployees(True, , , , , , , , , , , , , , , , , , Session("ses_objEmployee").AccountId.ToString, , , , , , , Session("ses_objEmployee").EmployeeId.ToString)
        Else
            arrList = objEmployees.GetEmployees(True, , , , , , , , , , , , , , , , , , Session("ses_objEmployee").AccountId.ToString)
            With objEmployee
                ' GetSQL treats this placeholder id as meaning no employee condition.
                .EmployeeId = New Guid("00000000-0000-0000-0000-000000000000")
                .FirstName = "<All>"
            End With
            arrList.Insert(0, objEmployee)
        End If
        ddEmployee.DataSource = arrList
        ddEmployee.DataValueField = "EmployeeId"
        ddEmployee.DataTextField = "FullName"
        ddEmployee.DataBind()
    End Sub

    Private Sub SetValue()

        ' An empty list falls back to the same placeholder id, so the query then covers every
        ' employee.
        strEmployeeId = If(ddEmployee.Items.Count > 0, ddEmployee.SelectedItem.Value, "00000000-0000-0000-0000-000000000000")

        ' Blank or unparseable text resets the value to the sentinel, which drops that bound from
        ' the query.
        If Not Date.TryParse(txtStartDate.Text, dtStateDate) Then dtStateDate = #1/1/1900#
        If Not Date.TryParse(TxtEndDate.Text, dtEndDate) Then dtEndDate = #1/1/1900#


    End Sub

    Private Sub DataGrid()
        Dim objReports As New Report

        Try

            rv.ProcessingMode = ProcessingMode.Local
            rv.LocalReport.ReportPath = Server.MapPath("~/EmployeeTimeOffAuditReport.rdlc")


            Dim dsr As dsReport = objReports.GetData(GetSQL, "tblEmployeeTimeOffAuditReport")
            Dim rds As New ReportDataSource("dsReport", dsr.Tables("tblEmployeeTimeOffAuditReport"))

            ' Clearing first stops a repeated search from adding a second data source to the
            ' report.
            rv.LocalReport.DataSources.Clear()
            rv.LocalReport.DataSources.Add(rds)
        Catch ex As Exception
            ' The error page receives the exception through the session.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    Private Function GetSQL() As String

        Dim strSQL As String = "SELECT * FROM   tblEmployeeTimeOffAuditReport"
        Dim strWhere As String = ""

        If strEmployeeId <> "00000000-0000-0000-0000-000000000000" Then
            ' This adds " and " only when a condition already exists. For example, an employee
            ' plus a start date with no end date gives EmployeeId = '…' and Date1 >= '…', followed
            ' by the account and status terms.
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " EmployeeId = '" & Replace(strEmployeeId, "'", "''") & "'"
        End If

        If dtStateDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            ' The invariant yyyyMMdd HH:mm:ss format keeps the date text the same whatever the
            ' server culture is.
            strWhere += " Date1 >= '" & dtStateDate.ToString("yyyyMMdd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "'"
        End If

        If dtEndDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " Date1 <= '" & dtEndDate.ToString("yyyyMMdd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "'"
        End If

        ' The account and status conditions are always added, so the where clause is never empty
        ' and rows stay within the caller's account.
        strWhere += IIf(strWhere = "", "", " and ")
        strWhere += " AccountId = '" & Session("ses_objEmployee").AccountId.ToString & "'"

        strWhere += IIf(strWhere = "", "", " and ")
        strWhere += " StatusId <>  '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"

        ' Each condition starts with a space, so " where" joins it without running words together.
        strSQL = strSQL + IIf(strWhere = "", "", " where") + strWhere
        Return strSQL
    End Function

    Private Sub btnsearch_Click(sender As Object, e As EventArgs) Handles btnsearch.Click
        SetValue()
        DataGrid()

    End Sub

    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Redirecting to the page itself discards postback state and gives a fresh first load with
        ' the default list.
        Response.Redirect("EmployeeTimeOffAuditReport.aspx")

    End Sub

End Class
