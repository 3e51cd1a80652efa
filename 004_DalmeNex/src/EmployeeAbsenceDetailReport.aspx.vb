' Serves a report page that takes an employee and an optional date range and shows matching rows
' of tblEmployeeAbsenceDetailReport in a local ReportViewer. Page_Load checks the session and sets
' the shared header controls. On the first request only, it also fills the employee list according
' to the signed-in employee's roles. A search postback runs SetValue, which copies the inputs into
' page fields, then DataGrid, which builds the query through GetSQL and binds the result to the
' report. The fields start at their defaults on every request, so SetValue must run before GetSQL
' in the same request.
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient

Public Class EmployeeAbsenceDetailReport
    Inherits System.Web.UI.Page
    Protected WithEvents hd As Global.System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents frm As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents ToolkitScriptManager1 As Global.AjaxControlToolkit.ToolkitScriptManager
    Protected WithEvents panelUpdateProgress As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents UpdateProg1 As Global.System.Web.UI.UpdateProgress
    Protected WithEvents ModalProgress As Global.AjaxControlToolkit.ModalPopupExtender
    Protected WithEvents tagStartTags As Global.DalmeNex.StartTags
    Protected WithEvents tagMenu As Global.DalmeNex.MenuTag
    Protected WithEvents tagLeftMenu1 As Global.DalmeNex.LeftMenu
    Protected WithEvents tagHeader As Global.DalmeNex.HeaderTag
    Protected WithEvents tagNavigation As Global.DalmeNex.NavigationTag
    Protected WithEvents upAdd As Global.System.Web.UI.UpdatePanel
    Protected WithEvents tagFormA As Global.DalmeNex.FormTagA
    Protected WithEvents ddEmployee As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtStartDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CalendarExtender_txtStartDate As Global.AjaxControlToolkit.CalendarExtender
    Protected WithEvents cv_txtStartDate As Global.System.Web.UI.WebControls.CompareValidator
    Protected WithEvents TxtEndDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CalendarExtender_TxtEndDate As Global.AjaxControlToolkit.CalendarExtender
    Protected WithEvents cv_TxtEndDate As Global.System.Web.UI.WebControls.CompareValidator
    Protected WithEvents cvToDate As Global.System.Web.UI.WebControls.CompareValidator
    Protected WithEvents btnsearch As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnCancel As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnback As Global.System.Web.UI.WebControls.Button
    Protected WithEvents tagFormB As Global.DalmeNex.FormTagB
    Protected WithEvents tagFormC As Global.DalmeNex.FormTagC
    Protected WithEvents rv As Global.Microsoft.Reporting.WebForms.ReportViewer
    Protected WithEvents FormTagD As Global.DalmeNex.FormTagD
    Dim ds As New DataSet
    Dim strEmployeeId As String = ""
    Dim strReportTypeId As String = ""
    ''' <summary>
    ''' dtStateDate and dtEndDate use 1/1/1900 as the no-limit value that GetSQL tests for, so a
    ''' date typed as exactly that day is also treated as no limit.
    ''' </summary>
    Dim dtStateDate As Date = #1/1/1900#
    Dim dtEndDate As Date = #1/1/1900#
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Without ses_object_type in session the user is sent to Login.aspx and nothing below
        ' runs.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        ' This runs before the IsPostBack test, so privileges and the three headers are set on
        ' every request, search postbacks included. The client script below is likewise registered
        ' each time.
        LoadTag()
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        ' Navigation, menu and the employee list are set only on the first request. On postbacks
        ' the drop-down keeps its items and selection through view state, and rebinding it here
        ' would reset the chosen employee.
        If Not IsPostBack Then
            Dim ucNavigation As UserControl
            Dim NavigationTag As NavigationTag
            ucNavigation = DirectCast(Page.FindControl("tagNavigation"), UserControl)
            NavigationTag = DirectCast(ucNavigation, NavigationTag)
            With NavigationTag
                .AddLink("Employee Absence Detailed Report", "EmployeeAbsenceDetailReport.aspx")
            End With
            Dim ucMenu As UserControl
            Dim tagMenu As MenuTag
            ucMenu = DirectCast(Page.FindControl("tagMenu"), UserControl)
            tagMenu = DirectCast(ucMenu, MenuTag)
            With tagMenu
                .strMenuId = "0b24c10a-5beb-4e67-b2af-53fbadfcbb0c"
                .strMenuItem = "User"
                .strMenuSub = "Employee Absence Detail Report"

            End With
            EmployeeDropDown()
            FillStatusReportTypeRadioList()

        End If
    End Sub
    Private Sub LoadTag()
        Dim ucStartTags As UserControl = DirectCast(Page.FindControl("tagStartTags"), UserControl)
        Dim StartTags As StartTags = DirectCast(ucStartTags, StartTags)
        StartTags.SetFilePrivileges()
        Dim ucHeader As UserControl = DirectCast(Page.FindControl("tagHeader"), UserControl)
        Dim tagHeader As HeaderTag = DirectCast(ucHeader, HeaderTag)
        With tagHeader
            .strHeader = "Employee Absence Detailed Report"
        End With

        Dim ucFormTagA As UserControl = DirectCast(Page.FindControl("tagFormA"), UserControl)
        Dim tagFormTagA As FormTagA = DirectCast(ucFormTagA, FormTagA)
        With tagFormTagA
            .strHeader = "Employee Absence Detailed Report"
        End With

        Dim ucFormTagC As UserControl = DirectCast(Page.FindControl("tagFormC"), UserControl)
        Dim tagFormTagC As FormTagC = DirectCast(ucFormTagC, FormTagC)
        With tagFormTagC
            .strHeader = "Employee Absence Detailed Report"

        End With
    End Sub
    Private Sub EmployeeDropDown()
        Dim objEmployee As New TTS.Employee
        Dim objEmployees As New TTS.Employees
        Dim objEmployeeList As New ArrayList

        ' Role tests run in order, so an employee holding both roles gets only the first branch.
        ' The first branch uses only the list GetEmployees returns for the employee's own id in
        ' the second argument. The second branch appends a further call that passes that id in a
        ' later argument position. Neither branch adds an <All> entry.
        If Session("ses_objEmployee").IsEmployeeHaveRole("5159c39b-159f-458e-9ea2-e8eb529a728f") Then
            objEmployeeList = objEmployees.GetEmployees(True, Session("ses_objEmployee").EmployeeId.ToString, "", "", "", "", "", "", "", "", "", #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString, 0, "", "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", 0D, "", 0D, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
        ElseIf Session("ses_objEmployee").IsEmployeeHaveRole("3134980e-432f-4fda-a0b3-8a4196c02d0f") Then
            objEmployeeList = objEmployees.GetEmployees(True, Session("ses_objEmployee").EmployeeId.ToString, "", "", "", "", "", "", "", "", "", #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString, 0, "", "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", 0D, "", 0D, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
            objEmployeeList.AddRange(objEmployees.GetEmployees(True, "", "", "", "", "", "", "", "", "", "", #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString, 0, "", "", "", "", "", Session("ses_objEmployee").EmployeeId.ToString, "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", 0D, "", 0D, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""))
        Else
            ' All other users get every employee returned for their account, with an <All> entry
            ' inserted at position 0 so it is the default selection.
            objEmployeeList = objEmployees.GetEmployees(True, "", "", "", "", "", "", "", "", "", "", #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString, 0, "", "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", 0D, "", 0D, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
            With objEmployee
                .EmployeeId = New Guid("00000000-0000-0000-0000-000000000000")
                .FirstName = "<All>"
            End With
            objEmployeeList.Insert(0, objEmployee)
        End If
        ' The value is EmployeeId and the text is FullName. SetValue reads the value back on
        ' search.
        ddEmployee.DataSource = objEmployeeList
        ddEmployee.DataValueField = "EmployeeId"
        ddEmployee.DataTextField = "FullName"
        ddEmployee.DataBind()

    End Sub
    Private Sub FillStatusReportTypeRadioList()
    End Sub
    Private Sub SetValue()
        ' With no items SelectedItem would be Nothing, so an empty id is used. GetSQL still adds
        ' an EmployeeId condition for it, because an empty string differs from the id it skips.
        strEmployeeId = If(ddEmployee.Items.Count > 0, ddEmployee.SelectedItem.Value, "")
        ' An empty or unreadable box becomes the 1/1/1900 value, which GetSQL reads as no limit on
        ' that side of the range.
        If Not Date.TryParse(txtStartDate.Text, dtStateDate) Then dtStateDate = #1/1/1900#
        ' txtEndDate and TxtEndDate name the same control, since Visual Basic ignores case.
        ' Date.TryParse uses the server's current culture, so that culture decides the day and
        ' month order expected in the boxes.
        If Not Date.TryParse(txtEndDate.Text, dtEndDate) Then dtEndDate = #1/1/1900#

    End Sub

    Private Sub DataGrid()
        Dim objReport As New Report
        Try
            ' Local mode renders EmployeeAbsenceDetailReport.rdlc in process, so the data must be
            ' supplied here rather than fetched by a report server.
            rv.ProcessingMode = Microsoft.Reporting.WebForms.ProcessingMode.Local
            rv.LocalReport.ReportPath = Server.MapPath("~/EmployeeAbsenceDetailReport.rdlc")
            Dim dsReport As dsReport = objReport.GetData(GetSQL(), "tblEmployeeAbsenceDetailReport")
            ' The name dsReport must match the dataset name declared in the .rdlc, or the viewer
            ' cannot find its data. Clearing the sources first keeps repeated searches from
            ' stacking them.
            Dim ReportDataSource As New Microsoft.Reporting.WebForms.ReportDataSource("dsReport", dsReport.Tables("tblEmployeeAbsenceDetailReport"))
            rv.LocalReport.DataSources.Clear()
            rv.LocalReport.DataSources.Add(ReportDataSource)

        Catch ex As Exception
            'ensure that all Session set in this catch block too, so that display error properly
            Session("ses_objException") = ex
            ' Any failure while building or loading the report is stored in session for
            ' ErrorPage.aspx to display.
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
    Private Function GetSQL() As String
        ' Clauses are joined with the IIf prefix pattern, which adds " and " only when something
        ' is already present. Because the AccountId and absence-type clauses are always added, the
        ' query always has a WHERE. For example, with <All> and both boxes empty the result is
        ' SELECT * FROM tblEmployeeAbsenceDetailReport where AccountId = '<account>' and
        ' AbsenceTypeId <> '<fixed id>'.
        Dim strSQL As String = "SELECT * FROM   tblEmployeeAbsenceDetailReport"
        Dim strCriterion As String = ""

        ' The id is quoted as text with single quotes doubled, so an id containing ' stays inside
        ' the literal. The <All> entry from EmployeeDropDown carries this same id, so choosing it
        ' leaves out the employee condition.
        If strEmployeeId <> "00000000-0000-0000-0000-000000000000" Then
            strCriterion += IIf(strCriterion = "", "", " and ")
            strCriterion += " EmployeeId = '" & strEmployeeId.Replace("'", "''") & "'"
        End If
        If dtStateDate <> #1/1/1900# Then
            strCriterion += IIf(strCriterion = "", "", " and ")
            ' yyyyMMdd with the invariant culture gives an eight-digit, year-first literal that
            ' does not depend on server settings. Both bounds are inclusive, using >= here and <=
            ' below.
            strCriterion += " Date1 >= '" & dtStateDate.ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture) & "'"
        End If
        If dtEndDate <> #1/1/1900# Then
            strCriterion += IIf(strCriterion = "", "", " and ")
            strCriterion += " Date1 <= '" & dtEndDate.ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture) & "'"
        End If

        strCriterion += IIf(strCriterion = "", "", " and ")
        ' Every query is limited to the signed-in employee's account, read from session at search
        ' time.
        strCriterion += " AccountId = '" & Session("ses_objEmployee").AccountId.ToString & "'"
        strCriterion += IIf(strCriterion = "", "", " and ")
        ' One absence type is excluded whatever the inputs.
        strCriterion += " AbsenceTypeId <> '63beb4c0-89db-4ca2-a94d-a52a7f010c06'"

        ' Each criterion begins with a space, so " where" produces "where  EmployeeId = ...",
        ' which is valid SQL despite the double space.
        strSQL += IIf(strCriterion = "", "", " where") & strCriterion

        Return strSQL
    End Function
    Private Sub btnsearch_Click(sender As Object, e As EventArgs) Handles btnsearch.Click
        ' SetValue must come first. Otherwise GetSQL sees the field defaults: an empty employee id
        ' and no date limits.
        SetValue()
        DataGrid()
    End Sub

    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        ' Leaves for Dashboard.aspx without running a search.
        Response.Redirect("Dashboard.aspx")
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Redirecting to the page itself starts a fresh first request, which clears the inputs and
        ' rebuilds the employee list.
        Response.Redirect("EmployeeAbsenceDetailReport.aspx")
    End Sub


End Class
