' Web Forms page that shows absence rows for one employee or a whole account in a local RDLC
' report, filtered by an optional date range. Page_Load sends requests without a session object
' type to the login page, sets the shared header tags on every request, and fills the breadcrumb,
' menu and employee list only on the first load. The search button runs SetValue and then
' DataGrid. SetValue copies the form choices into page fields, GetSQL reads those fields to build
' the query text, and DataGrid hands that text to Report.GetData and binds the result to the
' viewer.
Imports System.Web.UI.WebControls
Imports System.Web.UI
Public Class AbsenceSummaryReport
    Inherits System.Web.UI.Page

    Dim ds As New DataSet
    Dim strEmployeeId As String = ""
    Dim strReportTypeId As String = ""
    ''' <summary>
    ''' 1/1/1900 means "no date" for both fields; GetSQL leaves out the matching bound when a field
    ''' still holds it.
    ''' </summary>
    Dim dtStateDate As Date = #1/1/1900#
    Dim dtEndDate As Date = #1/1/1900#

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        ' Runs on postbacks too, outside the IsPostBack check, so the header and privilege tags
        ' are set on every request.
        LoadTag()

        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        If (Not IsPostBack) Then
            ' A missing tagNavigation control gives Nothing here, and AddLink then throws.
            Dim tagNavigation As NavigationTag = CType(Page.FindControl("tagNavigation"), Global.System.Web.UI.UserControl)
            tagNavigation.AddLink("Absence Summary Report", "AbsenceSummaryReport.aspx")

            Dim tagMenu As MenuTag = CType(Page.FindControl("tagMenu"), Global.System.Web.UI.UserControl)
            tagMenu.strMenuId = "0b24c10a-5beb-4e67-b2af-53fbadfcbb0c"
            tagMenu.strMenuItem = "User"
            tagMenu.strMenuSub = "Absence Summary Report"

            ' Bound only on the first load; on postbacks the list and its selection come back from
            ' view state.
            EmployeeDropDown()

            FillStatusReportTypeRadioList()

        End If

    End Sub

    Private Sub LoadTag()
        Dim tagStartTags As StartTags = CType(Page.FindControl("tagStartTags"), Global.System.Web.UI.UserControl)
        tagStartTags.SetFilePrivileges()
        Dim tagHeader As HeaderTag = CType(Page.FindControl("tagHeader"), Global.System.Web.UI.UserControl)
        tagHeader.strHeader = "Absence Summary Report"

        Dim tagFormA As FormTagA = CType(Page.FindControl("tagFormA"), Global.System.Web.UI.UserControl)
        tagFormA.strHeader = "Absence Summary Report"

        Dim tagFormC As FormTagC = CType(Page.FindControl("tagFormC"), Global.System.Web.UI.UserControl)
        tagFormC.strHeader = "Absence Summary Report"

    End Sub

    Private Sub EmployeeDropDown()

        Dim objEmployee As New TTS.Employee
        Dim objEmployees As New TTS.Employees
        Dim ary1 As New ArrayList

        ' Three cases. The first role gets only the user's own row. The second role gets the
        ' user's own row plus a second call that passes the user's id in a later argument. Any
        ' other user gets every employee of the account plus an "<All>" entry.
        If Session("ses_objEmployee").IsEmployeeHaveRole("5159c39b-159f-458e-9ea2-e8eb529a728f") Then
            ary1 = objEmployees.GetEmployees(True, Session("ses_objEmployee").EmployeeId.ToString(), "", "", "", "", "", "", "", "", "", #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString(), 0, "", "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", Nothing, "", Nothing, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
        ElseIf Session("ses_objEmployee").IsEmployeeHaveRole("3134980e-432f-4fda-a0b3-8a4196c02d0f") Then
            ary1 = objEmployees.GetEmployees(True, Session("ses_objEmployee").EmployeeId.ToString(), "", "", "", "", "", "", "", "", "", #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString(), 0, "", "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", Nothing, "", Nothing, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
            ary1.AddRange(objEmployees.GetEmployees(True, "", "", "", "", "", "", "", "", "", "", #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString(), 0, "", "", "", "", "", Session("ses_objEmployee").EmployeeId.ToString(), "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", Nothing, "", Nothing, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""))
        Else
            ary1 = objEmployees.GetEmployees(True, "", "", "", "", "", "", "", "", "", "", #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString(), 0, "", "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", Nothing, "", Nothing, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")

            Dim drEmp As TTS.Employee = objEmployee
            ' This is the same all-zero Guid text that GetSQL tests, so choosing "<All>" drops the
            ' employee filter.
            drEmp.EmployeeId = New System.Guid("00000000-0000-0000-0000-000000000000")
            drEmp.FirstName = "<All>"
            ary1.Insert(0, drEmp)
        End If

        ddEmployee.DataSource = ary1
        ddEmployee.DataValueField = "EmployeeId"
        ddEmployee.DataTextField = "FullName"
        ddEmployee.DataBind()

    End Sub

    Private Sub FillStatusReportTypeRadioList()

    End Sub

    Private Sub SetValue()
        ' An empty list gives "", which is not the all-zero text, so GetSQL still adds the filter
        ' EmployeeId = ''.
        strEmployeeId = If(ddEmployee.Items.Count > 0, ddEmployee.SelectedItem.Value, "")
        ' The text is read as a Date in the current culture; a blank or unreadable box gives 1/1/1900.
        If Not Date.TryParse(txtStartDate.Text, dtStateDate) Then dtStateDate = #1/1/1900#
        If Not Date.TryParse(TxtEndDate.Text, dtEndDate) Then dtEndDate = #1/1/1900#
    End Sub

    Private Sub DataGrid()
        Dim objReport As New Report
        Try
            rv.ProcessingMode = Microsoft.Reporting.WebForms.ProcessingMode.Local
            ' The data source name "dsReport" below must match the dataset name defined in this
            ' RDLC file.
            rv.LocalReport.ReportPath = Server.MapPath("~/AbsenceSummaryReport.rdlc")

            Dim RptDataSource As Microsoft.Reporting.WebForms.ReportDataSource
            Dim dsReport As dsReport
            dsReport = objReport.GetData(GetSQL, "tblAbsenceSummaryReport")
            RptDataSource = New Microsoft.Reporting.WebForms.ReportDataSource("dsReport", dsReport.Tables("tblAbsenceSummaryReport"))

            ' Clearing first keeps a repeated search from adding a second source under the same
            ' name.
            rv.LocalReport.DataSources.Clear()
            rv.LocalReport.DataSources.Add(RptDataSource)
        Catch ex As Exception
            ' Any failure while building the query or loading data is stored in the session and
            ' shown by ErrorPage.aspx.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub

    ''' <summary>
    ''' A clause is prefixed with " and " only when strWhere already holds text. For example, with
    ''' "&lt;All&gt;" and only a start date, the result is " Date1 &gt;= '...' and  AccountId =
    ''' '...' and  StatusId &lt;&gt;  '...'".
    ''' </summary>
    Private Function GetSQL() As String
        Dim strSQL As String = "SELECT * " &
                                "FROM   tblAbsenceSummaryReport"
        Dim strWhere As String = ""

        If strEmployeeId <> "00000000-0000-0000-0000-000000000000" Then
            strWhere &= IIf(strWhere = "", "", " and ")
            ' Single quotes are doubled so the id stays inside its string literal.
            strWhere &= " EmployeeId = '" & strEmployeeId.Replace("'", "''") & "'"
        End If
        If dtStateDate <> #1/1/1900# Then
            strWhere &= IIf(strWhere = "", "", " and ")
            ' yyyyMMdd HH:mm:ss is read the same whatever the culture or the database's language.
            strWhere &= " Date1 >= '" & dtStateDate.ToString("yyyyMMdd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "'"
        End If
        If dtEndDate <> #1/1/1900# Then
            strWhere &= IIf(strWhere = "", "", " and ")
            ' Both bounds are inclusive, and a date typed without a time compares as midnight.
            strWhere &= " Date1 <= '" & dtEndDate.ToString("yyyyMMdd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "'"
        End If

        ' The AccountId test is always added, so strWhere is never empty below and the query
        ' always gets a WHERE clause.
        strWhere &= IIf(strWhere = "", "", " and ")
        strWhere &= " AccountId = '" & Session("ses_objEmployee").AccountId.ToString & "'"

        strWhere &= IIf(strWhere = "", "", " and ")
        strWhere &= " StatusId <>  '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"

        ' strWhere begins with a space, so " where" needs no trailing space.
        strSQL &= IIf(strWhere = "", "", " where") & strWhere

        Return strSQL
    End Function


    Private Sub btnsearch_Click(sender As Object, e As EventArgs) Handles btnsearch.Click
        ' SetValue must come first, because the page fields reset on each request and GetSQL reads
        ' them.
        SetValue()
        DataGrid()
    End Sub

    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Redirecting to the same page makes a fresh GET, so IsPostBack is False and the form
        ' starts over.
        Response.Redirect("AbsenceSummaryReport.aspx")

    End Sub


End Class
