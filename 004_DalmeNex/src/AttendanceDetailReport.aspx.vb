Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Public Class AttendanceDetailReport
    Inherits System.Web.UI.Page
    Dim ds As DataSet
    Dim strEmployeeId As String = ""
    Dim dtStateDate As Date = #1/1/1900#
    Dim dtEndDate As Date = #1/1/1900#

    ''' <summary>
    ''' Runs on every request, postbacks included. Without a session object type it sends the user
    ''' to Login.aspx and ends the response. LoadTag and the client script registration repeat on
    ''' each request. Navigation, menu and the employee list are set only on the first load, so a
    ''' search postback keeps the employee the user picked.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        LoadTag()
        ' Asks the browser to call setupResponsiveTables after each response, so the table layout
        ' script runs again once the report has been re-rendered.
        ScriptManager.RegisterClientScriptBlock(Me.Page, GetType(String), "setupResponsiveTables", _
                                     "setupResponsiveTables();", True)
        If Not IsPostBack Then
            CType(Page.FindControl("tagNavigation"), NavigationTag).AddLink("Detailed Attendance Report", "AttendanceDetailReport.aspx")
            CType(Page.FindControl("tagMenu"), MenuTag).strMenuId = "0b24c10a-5beb-4e67-b2af-53fbadfcbb0c"
            CType(Page.FindControl("tagMenu"), MenuTag).strMenuItem = "User"
            CType(Page.FindControl("tagMenu"), MenuTag).strMenuSub = "Detailed Attendance Report"
            EmployeeDropDown()

        End If
    End Sub

    Private Sub LoadTag()
        CType(Page.FindControl("tagStartTags"), StartTags).SetFilePrivileges()
        CType(Page.FindControl("tagHeader"), HeaderTag).strHeader = "Detailed Attendance Report"
        CType(Page.FindControl("tagFormA"), FormTagA).strHeader = "Detailed Attendance Report"
        CType(Page.FindControl("tagFormC"), FormTagC).strHeader = "Detailed Attendance Report"
    End Sub
    ''' <summary>
    ''' Fills ddEmployee according to the signed-in employee's roles. The first role gets one
    ''' GetEmployees call. The second role gets that call plus a second one with the employee id in
    ''' a later argument, and the two results are appended into one list. Anyone else gets one list
    ''' for the whole account. Only that last branch adds an "&lt;All&gt;" entry, so role holders
    ''' always report on a single employee.
    ''' </summary>
    Private Sub EmployeeDropDown()
        Dim obj = New TTS.Employee
        Dim objs = New TTS.Employees
        Dim objList = New ArrayList
        If Session("ses_objEmployee").IsEmployeeHaveRole("5159c39b-159f-458e-9ea2-e8eb529a728f") Then ' can view all
            objList = objs.GetEmployees(True, Session("ses_objEmployee").EmployeeId.ToString, "", "", "", "", "", "", "", "", "", #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString, 0, "", "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", 0D, "", 0D, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
        ElseIf Session("ses_objEmployee").IsEmployeeHaveRole("3134980e-432f-4fda-a0b3-8a4196c02d0f") Then  ' can view assign only

            objList = objs.GetEmployees(True, Session("ses_objEmployee").EmployeeId.ToString, "", "", "", "", "", "", "", "", "", #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString, 0, "", "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", 0D, "", 0D, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
            'view own and assigned
            objList.AddRange(objs.GetEmployees(True, "", "", "", "", "", "", "", "", "", "", #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString, 0, "", "", "", "", "", Session("ses_objEmployee").EmployeeId.ToString, "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", 0D, "", 0D, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""))
        Else
            objList = objs.GetEmployees(True, "", "", "", "", "", "", "", "", "", "", #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString, 0, "", "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", 0D, "", 0D, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
            ' Inserted at index 0 so that it is selected by default. Its id is the same sentinel
            ' that GetSQL treats as no employee filter.
            obj.EmployeeId = New Guid("00000000-0000-0000-0000-000000000000")
            obj.FirstName = "<All>"
            objList.Insert(0, obj)
        End If
        ddEmployee.DataSource = objList
        ddEmployee.DataValueField = "EmployeeId"
        ddEmployee.DataTextField = "FullName"
        ddEmployee.DataBind()
    End Sub
    Private Sub SetValue()
        ' An empty list falls back to the sentinel, which means no employee condition.
        ' SelectedItem would be Nothing in that case.
        strEmployeeId = If(ddEmployee.Items.Count > 0, ddEmployee.SelectedItem.Value, "00000000-0000-0000-0000-000000000000")
        Dim dtParsed As Date
        ' Blank or unparseable text becomes 1/1/1900, which GetSQL reads as no bound. Text with a
        ' date only parses to midnight of that day.
        dtStateDate = If(Date.TryParse(txtStartDate.Text, dtParsed), dtParsed, #1/1/1900#)
        dtEndDate = If(Date.TryParse(TxtEndDate.Text, dtParsed), dtParsed, #1/1/1900#)
    End Sub
    ''' <summary>
    ''' Renders the report locally from AttendanceDetailReport.rdlc. GetSQL supplies the query and
    ''' Report.GetData fills a table named tblAttendanceDetailReport. The data source name
    ''' "dsReport" is what the report definition binds to.
    ''' </summary>
    Private Sub DataGrid()
        Dim objData As New Report
        Dim dSet As dsReport
        Dim dspcoll As Microsoft.Reporting.WebForms.ReportDataSource

        Try

            rv.ProcessingMode = Microsoft.Reporting.WebForms.ProcessingMode.Local
            rv.LocalReport.ReportPath = Server.MapPath("~/AttendanceDetailReport.rdlc")
            dSet = objData.GetData(GetSQL, "tblAttendanceDetailReport")

            dspcoll = New Microsoft.Reporting.WebForms.ReportDataSource("dsReport", dSet.Tables("tblAttendanceDetailReport"))
            ' Clearing before Add means repeated searches replace the previous data instead of
            ' adding a second source.
            rv.LocalReport.DataSources.Clear()
            rv.LocalReport.DataSources.Add(dspcoll)
        Catch ex As Exception
            ' Any failure is stored in the session for ErrorPage.aspx to read.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub

    ''' <summary>
    ''' Builds the query from the fields that SetValue filled, joining each active condition with "
    ''' and ". The account condition is always appended, so the WHERE clause is never empty. For
    ''' example, with no employee and only a start date set, the query ends in "where Date1 &gt;= '…
    ''' ' and AccountId = '…'".
    ''' </summary>
    Private Function GetSQL() As String

        Dim strSQL As String
        Dim strCondition As String = ""

        strSQL = "SELECT * FROM   tblAttendanceDetailReport"

        If Not strEmployeeId = "00000000-0000-0000-0000-000000000000" Then
            ' Quotes inside the id are doubled before it is embedded in the string literal.
            strCondition += IIf(strCondition = "", "", " and ") + " EmployeeId = '" & strEmployeeId.Replace("'", "''") & "'"
        End If
        If Not dtStateDate = #1/1/1900# Then
            ' The invariant culture and the yyyyMMdd pattern keep the text independent of server
            ' locale. For example, 9:30 on day 5 of month 3 renders as yyyy0305 09:30:00.
            strCondition += IIf(strCondition = "", "", " and ") + " Date1 >= '" & dtStateDate.ToString("yyyyMMdd HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "'"
        End If
        If Not dtEndDate = #1/1/1900# Then
            strCondition += IIf(strCondition = "", "", " and ") + " Date1 <= '" & dtEndDate.ToString("yyyyMMdd HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "'"
        End If
        strCondition += IIf(strCondition = "", "", " and ") + " AccountId = '" & Session("ses_objEmployee").AccountId.ToString() & "'"

        strSQL += IIf(strCondition = "", "", " where") & strCondition

        Return strSQL
    End Function

   Private Sub btnsearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsearch.Click
        ' SetValue must run before DataGrid, because GetSQL reads the fields that SetValue sets.
        SetValue()
        DataGrid()

    End Sub

    Private Sub btnback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Redirecting, rather than posting back, reloads the page fresh, which clears the dates
        ' and rebuilds the employee list.
        Response.Redirect("AttendanceDetailReport.aspx")
    End Sub
End Class
