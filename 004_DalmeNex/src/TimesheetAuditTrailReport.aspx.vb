' Lets a signed-in user pick an employee and a date range, then shows matching timesheet audit
' rows in a local RDLC report viewer. Page_Load sends users without a session object to the login
' page, sets header tags on every request, and fills the navigation, menu and employee list only
' on the first load. A search click copies the control values into the page fields through
' SetValue. DataGrid then builds the query with GetSQL and binds the result to the viewer. The
' fields last for one request only, so SetValue must run before GetSQL on each search.
Imports System
Imports System.Data.SqlClient
Imports LumenWorks.Framework.IO.Csv
Imports System.Data
Imports System.Web.UI.WebControls


Public Class TimesheetAuditTrailReport
    Inherits System.Web.UI.Page
    Private ds As DataSet
    ''' <summary>
    ''' Stays empty until SetValue runs, and GetSQL adds an employee condition only when this
    ''' differs from the zero Guid text.
    ''' </summary>
    Private strEmployeeId As String = ""
    Private dtStateDate As Date = #1/1/1900#
    Private dtEndDate As Date = #1/1/1900#


    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        If (Session("ses_object_type") Is Nothing) Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        ' Runs on postbacks as well, so privileges and headers are set again on every request.
        LoadTag()

        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)


        ' False compares equal to 0, so this block runs only on the first GET; postbacks rely on
        ' the drop-down keeping the items bound here.
        If IsPostBack = 0 Then

            Dim tagNavi As NavigationTag = CType(Page.FindControl("tagNavigation"), NavigationTag)
            With tagNavi

                .AddLink("Timesheet Audit Trail Report", "TimesheetAuditTrailReport.aspx")
            End With

            Dim tagMenu As MenuTag = CType(Page.FindControl("tagMenu"), MenuTag)
            With tagMenu
                .strMenuId = "0b24c10a-5beb-4e67-b2af-53fbadfcbb0c"
                .strMenuItem = "Audit Trail"
                .strMenuSub = "Timesheet Audit Trail Report"
            End With

            EmployeeDropDown()

        End If
    End Sub

    Private Sub LoadTag()
        Dim tagStart As StartTags = CType(Page.FindControl("tagStartTags"), StartTags)
        tagStart.SetFilePrivileges()

        Dim tagHd As HeaderTag = CType(Page.FindControl("tagHeader"), HeaderTag)
        tagHd.strHeader = "Timesheet Audit Trail Report"

        Dim tagA As FormTagA = CType(Page.FindControl("tagFormA"), FormTagA)
        tagA.strHeader = "Timesheet Audit Trail Report"

        Dim tagc As FormTagC = CType(Page.FindControl("tagFormC"), FormTagC)
        tagc.strHeader = "Timesheet Audit Trail Report"

    End Sub

    ''' <summary>
    ''' Chooses one of three employee queries by role. The first two roles pass the current user's
    ''' EmployeeId in different argument positions. Any other user gets the whole account's list
    ''' plus an &lt;All&gt; entry.
    ''' </summary>
    Private Sub EmployeeDropDown()
        Dim employee As New TTS.Employee
        Dim employees As New TTS.Employees

        Dim aryEmployee As New ArrayList

        If Session("ses_objEmployee").IsEmployeeHaveRole("5159c39b-159f-458e-9ea2-e8eb529a728f") Then

            aryEmployee = employees.GetEmployees(True, Session("ses_objEmployee").EmployeeId.ToString(), "", "", "", "", "", "", "", "", "", #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString(), 0, "", "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", 0D, "", 0D, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
        ElseIf Session("ses_objEmployee").IsEmployeeHaveRole("3134980e-432f-4fda-a0b3-8a4196c02d0f") Then

            aryEmployee = employees.GetEmployees(True, "", "", "", "", "", "", "", "", "", "", #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString(), 0, "", "", "", "", "", Session("ses_objEmployee").EmployeeId.ToString(), "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", 0D, "", 0D, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
        Else

            aryEmployee = employees.GetEmployees(True, "", "", "", "", "", "", "", "", "", "", #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString(), 0, "", "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", 0D, "", 0D, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
            ' The <All> entry carries the zero Guid, which GetSQL reads as no employee filter.
            ' Inserting it at index 0 makes it the default selection; the role branches default to
            ' their first listed employee instead.
            employee.EmployeeId = New Guid("00000000-0000-0000-0000-000000000000")
            employee.FirstName = "<All>"
            aryEmployee.Insert(0, employee)
        End If


        ddEmployee.DataSource = aryEmployee
        ddEmployee.DataValueField = "EmployeeId"
        ddEmployee.DataTextField = "FullName"
        ddEmployee.DataBind()

    End Sub

    Private Sub SetValue()

        ' An empty list falls back to the zero Guid, so the search then runs without an employee
        ' condition.
        strEmployeeId = If(ddEmployee.Items.Count > 0, ddEmployee.SelectedItem.Value, "00000000-0000-0000-0000-000000000000")
        ' 1/1/1900 marks a blank or unreadable box; GetSQL treats it as no bound.
        If Not Date.TryParse(txtStartDate.Text, dtStateDate) Then dtStateDate = #1/1/1900#
        If Not Date.TryParse(TxtEndDate.Text, dtEndDate) Then dtEndDate = #1/1/1900#


    End Sub

    ''' <summary>
    ''' Loads the RDLC file and fetches rows under the table name it expects. The ReportDataSource
    ''' name "dsReport" must match the dataset name defined inside the report.
    ''' </summary>
    Private Sub DataGrid()
        Dim wrReport As New Report
        Try
            rv.ProcessingMode = Microsoft.Reporting.WebForms.ProcessingMode.Local
            rv.LocalReport.ReportPath = Server.MapPath("~/TimesheetAuditTrailReport.rdlc")
            Dim ds_temp As dsReport = wrReport.GetData(GetSQL, "tblTimesheetAuditTrailReport")
            Dim rds As New Microsoft.Reporting.WebForms.ReportDataSource("dsReport", ds_temp.Tables("tblTimesheetAuditTrailReport"))
            ' Clearing first stops repeated searches from piling up data sources on the viewer.
            rv.LocalReport.DataSources.Clear()
            rv.LocalReport.DataSources.Add(rds)

        Catch ex As Exception
            ' The exception is kept in session so the error page can read it after the redirect.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub


    ''' <summary>
    ''' Joins conditions with " and ". With only a start date set, the result is SELECT * FROM
    ''' tblTimesheetAuditTrailReport where Date1 &gt;= '…' and AccountId = '…' and StatusId &lt;&gt;
    ''' '…'.
    ''' </summary>
    Private Function GetSQL() As String

        Dim strSQL As String = "SELECT * FROM   tblTimesheetAuditTrailReport"
        Dim strWhere As String = ""

        If Not strEmployeeId = "00000000-0000-0000-0000-000000000000" Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " EmployeeId = '" & strEmployeeId.Replace("'", "''") & "'"
        End If

        If Not dtStateDate = #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            ' The invariant culture keeps the date text independent of server culture. A date
            ' typed without a time parses to midnight, so each bound is the start of its day.
            strWhere += " Date1 >= '" & dtStateDate.ToString("yyyyMMdd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "'"
        End If

        If Not dtEndDate = #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " Date1 <= '" & dtEndDate.ToString("yyyyMMdd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "'"
        End If

        strWhere += IIf(strWhere = "", "", " and ")
        ' This condition is added unconditionally, so strWhere is never empty at the end and the
        ' where keyword is always emitted.
        strWhere += " AccountId = '" & Session("ses_objEmployee").AccountId.ToString & "'"

        strWhere += IIf(strWhere = "", "", " and ")
        strWhere += " StatusId <>  '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"

        ' No space is needed after " where" because each condition text begins with one.
        strSQL += IIf(strWhere = "", "", " where") & strWhere

        Return strSQL

    End Function

    Private Sub btnsearch_Click(sender As Object, e As EventArgs) Handles btnsearch.Click
        ' SetValue must come first because GetSQL reads only the fields it fills.
        SetValue()
        DataGrid()
    End Sub


    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Reloading the page as a fresh GET clears the filters and rebuilds the employee list.
        Response.Redirect("TimesheetAuditTrailReport.aspx")
    End Sub

End Class
