Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.Reporting.WebForms
Imports TTS

Public Class EmployeeAttendanceSummaryReport
    Inherits System.Web.UI.Page

    Dim ds As New DataSet
    Dim strEmployeeId As String = ""
    Dim strReportTypeId As String = ""
    Dim dtStateDate As Date = #1/1/1900#
    Dim dtEndDate As Date = #1/1/1900#

    ''' <summary>
    ''' Runs on every request. Without the session object the user is sent to the login page before
    ''' any control lookups happen. LoadTag and the script registration run on postbacks too.
    ''' Navigation, menu and the employee list are set only on the first load and rely on view state
    ''' to persist across postbacks.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        LoadTag()
        ' Registered on each load, postbacks included, so the client-side table setup runs again
        ' after every round trip that re-renders the report.
        System.Web.UI.ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        If Not IsPostBack Then

            Dim ucTagNavigation As UserControl = Me.Page.FindControl("tagNavigation")
            ' Assigning the UserControl to the specific tag type is an implicit conversion; it
            ' fails at run time if the control with this ID is of another type.
            Dim tagNavigation As NavigationTag = ucTagNavigation
            With tagNavigation
                .AddLink("Employee Attendance Summary Report", "EmployeeAttendanceSummaryReport.aspx")
            End With

            Dim ucTagMenu As UserControl = Me.Page.FindControl("tagMenu")
            Dim tagMenu As MenuTag = ucTagMenu
            tagMenu.strMenuId = "0b24c10a-5beb-4e67-b2af-53fbadfcbb0c"
            tagMenu.strMenuItem = "User"
            tagMenu.strMenuSub = "Employee Attendance Summary Report"

            EmployeeDropDown()
            FillStatusReportTypeRadioList()
        End If
    End Sub

    Private Sub LoadTag()
        Dim ucTagStartTags As UserControl = Me.Page.FindControl("tagStartTags")
        Dim tagStartTags As StartTags = ucTagStartTags
        tagStartTags.SetFilePrivileges()

        Dim ucTagHeader As UserControl = Me.Page.FindControl("tagHeader")
        Dim tagHeader As HeaderTag = ucTagHeader
        tagHeader.strHeader = "Employee Attendance Summary Report"

        Dim ucTagFormA As UserControl = Me.Page.FindControl("tagFormA")
        Dim tagFormA As FormTagA = ucTagFormA
        tagFormA.strHeader = "Employee Attendance Summary Report"

        Dim ucTagFormC As UserControl = Me.Page.FindControl("tagFormC")
        Dim tagFormC As FormTagC = ucTagFormC
        tagFormC.strHeader = "Employee Attendance Summary Report"
    End Sub

    ''' <summary>
    ''' Fills the employee list according to the user's role. ElseIf means the first matching role
    ''' wins. The first role lists only the current employee. The second role lists the current
    ''' employee, plus whoever GetEmployees returns when the current id goes in a later argument.
    ''' Everyone else sees all employees of the account with an extra entry at the top. Every call
    ''' is scoped to the session account.
    ''' </summary>
    Private Sub EmployeeDropDown()
        Dim objEmployee As New Employee
        Dim objEmployees As New Employees
        Dim arrList As New ArrayList

        If Session("ses_objEmployee").IsEmployeeHaveRole("5159c39b-159f-458e-9ea2-e8eb529a728f") Then
            arrList = objEmployees.GetEmployees(True, Session("ses_objEmployee").EmployeeId.ToString, _
                                                "", "", "", "", "", "", "", "", "", #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString, _
                                                0, "", "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", _
                                                0, "", 0, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, _
                                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
        ElseIf Session("ses_objEmployee").IsEmployeeHaveRole("3134980e-432f-4fda-a0b3-8a4196c02d0f") Then
            arrList = objEmployees.GetEmployees(True, Session("ses_objEmployee").EmployeeId.ToString, _
                                                "", "", "", "", "", "", "", "", "", #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString, _
                                                0, "", "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", _
                                                0, "", 0, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, _
                                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
            arrList.AddRange(objEmployees.GetEmployees(True, "", _
                                           "", "", "", "", "", "", "", "", "", #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString, _
                                           0, "", "", "", "", "", Session("ses_objEmployee").EmployeeId.ToString, "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", _
                                           0, "", 0, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, _
                                           "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""))
        Else
            arrList = objEmployees.GetEmployees(True, "", _
                                           "", "", "", "", "", "", "", "", "", #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString, _
                                           0, "", "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", _
                                           0, "", 0, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, _
                                           "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
            ' This entry's EmployeeId equals the id GetSQL compares against to skip the employee
            ' condition, so choosing it reports on every employee.
            With objEmployee
                .EmployeeId = New Guid("00000000-0000-0000-0000-000000000000")
                .FirstName = "<All>"
            End With
            'insert at 1 th position
            arrList.Insert(0, objEmployee)
        End If

        ddEmployee.DataSource = arrList
        ddEmployee.DataValueField = "EmployeeId"
        ddEmployee.DataTextField = "FullName"
        ddEmployee.DataBind()
    End Sub

    Private Sub FillStatusReportTypeRadioList()

    End Sub

    ''' <summary>
    ''' Copies the form inputs into the page fields that GetSQL reads. An empty list yields ""
    ''' rather than the skip id, so GetSQL then filters on EmployeeId = ''. A date that fails to
    ''' parse becomes the 1/1/1900 sentinel, and GetSQL treats that as no bound.
    ''' </summary>
    Private Sub SetValue()
        strEmployeeId = If(ddEmployee.Items.Count > 0, ddEmployee.SelectedItem.Value, "")
        If Not Date.TryParse(txtStartDate.Text, dtStateDate) Then dtStateDate = #1/1/1900#
        If Not Date.TryParse(TxtEndDate.Text, dtEndDate) Then dtEndDate = #1/1/1900#
    End Sub

#Region "Report Section"

    ''' <summary>
    ''' Points the viewer at the local report definition and feeds it the query result. The
    ''' ReportDataSource name "dsReport" must match the dataset name declared inside the .rdlc, or
    ''' the report finds no data. Clearing first keeps repeated searches from stacking data sources.
    ''' Any failure is stored in the session and shown on the error page.
    ''' </summary>
    Private Sub DataGrid()
        Dim objReport As New Report
        Try
            'Set the processing mode for the ReportViewer to Local  
            rv.ProcessingMode = ProcessingMode.Local
            rv.LocalReport.ReportPath = Server.MapPath("~/EmployeeAttendanceSummaryReport.rdlc")

            Dim ds As DataSet = objReport.GetData(GetSQL, "tblEmployeeAttendanceSummaryReport")
            Dim rptDatasource As New ReportDataSource("dsReport", ds.Tables("tblEmployeeAttendanceSummaryReport"))

            rv.LocalReport.DataSources.Clear()
            rv.LocalReport.DataSources.Add(rptDatasource)

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the query by appending each condition, prefixed with " and " unless it is the first.
    ''' The account and absence type conditions are always appended, so the WHERE clause is never
    ''' empty. With "&lt;All&gt;" and both dates blank, the result is "... where AccountId =
    ''' '&lt;account&gt;' and AbsenceTypeId = '&lt;fixed id&gt;'".
    ''' </summary>
    Private Function GetSQL() As String
        Dim strSQL = "SELECT * FROM   tblEmployeeAttendanceSummaryReport"
        Dim strWhere As String = ""

        If strEmployeeId <> "00000000-0000-0000-0000-000000000000" Then
            strWhere += IIf(strWhere = "", "", " and ")
            ' Single quotes are doubled so the value stays inside the SQL string literal.
            strWhere += " EmployeeId = '" & strEmployeeId.Replace("'", "''") & "'"
        End If

        If dtStateDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            ' Invariant culture keeps this format independent of the server's regional settings. A
            ' date typed without a time parses to midnight.
            strWhere += "  Date1 >= '" & dtStateDate.ToString("yyyyMMdd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "'"
        End If

        If dtEndDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            ' A date entered without a time parses to midnight, so this upper bound excludes later
            ' times on that same day.
            strWhere += " Date1 <= '" & dtEndDate.ToString("yyyyMMdd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "'"
        End If

        strWhere += IIf(strWhere = "", "", " and ")
        strWhere += " AccountId = '" & Session("ses_objEmployee").AccountId.ToString & "'"

        strWhere += IIf(strWhere = "", "", " and ")
        strWhere += " AbsenceTypeId = '" & "63beb4c0-89db-4ca2-a94d-a52a7f010c06" & "'"

        strSQL += IIf(strWhere = "", "", " where") & strWhere
        Return strSQL
    End Function

#End Region

    ''' <summary>
    ''' SetValue must run before DataGrid because GetSQL reads the fields it fills. The fields start
    ''' from their defaults on every request, since a new page instance handles each one.
    ''' </summary>
    Private Sub btnsearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnsearch.Click
        SetValue()
        DataGrid()
    End Sub

    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    ''' <summary>
    ''' Redirecting to the page itself produces a fresh GET, so IsPostBack is false and the form and
    ''' report start over.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Response.Redirect("EmployeeAttendanceSummaryReport.aspx")
    End Sub
End Class
