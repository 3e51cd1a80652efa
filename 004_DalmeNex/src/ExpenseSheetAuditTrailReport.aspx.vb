' Shows an audit trail of expense sheets for the signed-in user's account in a locally processed
' RDLC report viewer. Page_Load checks the session, sets the shared page tags and, on first load
' only, fills the employee list according to the user's role. A search click first copies the
' filter controls into the page fields through SetValue, then DataGrid asks GetSQL for a query
' built from those fields and binds the result to the viewer. SetValue must run before DataGrid,
' because GetSQL reads only the fields and never the controls.
Imports System.Drawing.Color
Partial Public Class ExpenseSheetAuditTrailReport
    Inherits System.Web.UI.Page
    Dim ds As DataSet
    Dim strEmployeeId As String = ""
    ''' <summary>
    ''' 1/1/1900 marks a date bound as unset; GetSQL adds no date condition while a field still
    ''' holds it.
    ''' </summary>
    Dim dtStateDate As Date = #1/1/1900#
    Dim dtEndDate As Date = #1/1/1900#

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Without this session value the user goes to the login page, and Response.End stops the
        ' rest of the request.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        ' Runs on every request, postbacks included, so privileges and headers are set each time.
        LoadTag()
        System.Web.UI.ScriptManager.RegisterClientScriptBlock(Me.Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        ' The list is built once on first load, not again on each postback.
        If IsPostBack = False Then
            'Add Navigation
            With CType(Page.FindControl("tagNavigation"), NavigationTag)
                .AddLink("Expense Sheet Audit Trail Report", "ExpenseSheetAuditTrailReport.aspx")
            End With
            'Set menu
            With CType(Page.FindControl("tagMenu"), MenuTag)
                .strMenuId = "0b24c10a-5beb-4e67-b2af-53fbadfcbb0c"
                .strMenuItem = "Audit Trail"
                .strMenuSub = "Expense Sheet Audit Trail Report"
            End With
            EmployeeDropDown()
        End If
    End Sub

#Region "LoadTag"
    Private Sub LoadTag()
        With CType(Page.FindControl("tagStartTags"), StartTags)
            .SetFilePrivileges()
        End With
        With CType(Page.FindControl("tagHeader"), HeaderTag)
            .strHeader = "Expense Sheet Audit Trail Report"
        End With
        With CType(Page.FindControl("tagFormA"), FormTagA)
            .strHeader = "Expense Sheet Audit Trail Report"
        End With
        With CType(Page.FindControl("tagFormC"), FormTagC)
            .strHeader = "Expense Sheet Audit Trail Report"
        End With
    End Sub
#End Region

    ''' <summary>
    ''' Picks one of three employee queries by role. A holder of the first role id passes its own
    ''' EmployeeId as the second argument, and a holder of the second passes it at a later position.
    ''' Any other user gets every employee in the account plus an "&lt;All&gt;" entry at index 0.
    ''' Only that last branch offers "&lt;All&gt;", so the other roles always search one named
    ''' employee.
    ''' </summary>
    Private Sub EmployeeDropDown()
        Dim objEmployee As New TTS.Employee
        Dim objEmployees As New TTS.Employees
        Dim ArryEmployee As New ArrayList

        If Session("ses_objEmployee").IsEmployeeHaveRole("5159c39b-159f-458e-9ea2-e8eb529a728f") Then
            ArryEmployee = objEmployees.GetEmployees(True, Session("ses_objEmployee").EmployeeId.ToString(), "", "", "", "", "", "", "", "", "",
                #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString(), 0,
                "", "", "", "", "", "", "", "", "", "", "",
                #1/1/1900#, #1/1/1900#, False, "", "", "", 0D, "", 0D, #1/1/1900#, #1/1/1900#, "", False, "", "", "",
                #1/1/1900#, "", #1/1/1900#,
                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
        ElseIf Session("ses_objEmployee").IsEmployeeHaveRole("3134980e-432f-4fda-a0b3-8a4196c02d0f") Then
            ArryEmployee = objEmployees.GetEmployees(True, "", "", "", "", "", "", "", "", "", "",
                #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString(), 0,
                "", "", "", "", "", Session("ses_objEmployee").EmployeeId.ToString(), "", "", "", "", "",
                #1/1/1900#, #1/1/1900#, False, "", "", "", 0D, "", 0D, #1/1/1900#, #1/1/1900#, "", False, "", "", "",
                #1/1/1900#, "", #1/1/1900#,
                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
        Else
            ArryEmployee = objEmployees.GetEmployees(True, "", "", "", "", "", "", "", "", "", "",
                #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString(), 0,
                "", "", "", "", "", "", "", "", "", "", "",
                #1/1/1900#, #1/1/1900#, False, "", "", "", 0D, "", 0D, #1/1/1900#, #1/1/1900#, "", False, "", "", "",
                #1/1/1900#, "", #1/1/1900#,
                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
            'Added For All
            With objEmployee
                ' GetSQL compares against this same id, so picking "<All>" drops the employee
                ' condition.
                .EmployeeId = New Guid("00000000-0000-0000-0000-000000000000")
                .FirstName = "<All>"
            End With
            ArryEmployee.Insert(0, objEmployee)
        End If

        ddEmployee.DataSource = ArryEmployee
        ddEmployee.DataValueField = "EmployeeId"
        ddEmployee.DataTextField = "FullName"
        ddEmployee.DataBind()

    End Sub

    Private Sub SetValue()
        ' An empty list gives "", which does not match the "<All>" id, so GetSQL still adds
        ' EmployeeId = ''.
        strEmployeeId = If(ddEmployee.Items.Count > 0, ddEmployee.SelectedItem.Value, "")
        ' An empty or unreadable box becomes 1/1/1900, leaving that end of the range open.
        If Not Date.TryParse(txtStartDate.Text, dtStateDate) Then dtStateDate = #1/1/1900#
        If Not Date.TryParse(TxtEndDate.Text, dtEndDate) Then dtEndDate = #1/1/1900#
    End Sub

    Private Sub DataGrid()
        Dim obj As New DalmeNex.Report
        Try
            rv.ProcessingMode = Microsoft.Reporting.WebForms.ProcessingMode.Local
            ' The report name and "dsReport" below must match the data set defined in the .rdlc
            ' file.
            rv.LocalReport.ReportPath = Server.MapPath("~/ExpenseSheetAuditTrailReport.rdlc")
            ' Dataset
            Dim ds As dsReport = obj.GetData(GetSQL(), "tblExpenseSheetAuditTrailReport")
            Dim rds As New Microsoft.Reporting.WebForms.ReportDataSource("dsReport", ds.Tables("tblExpenseSheetAuditTrailReport"))
            ' Clearing first stops repeated searches from piling up data sources on the viewer.
            rv.LocalReport.DataSources.Clear()
            rv.LocalReport.DataSources.Add(rds)
        Catch ex As Exception
            ' Any failure, including in GetSQL or GetData, stores the exception and shows the
            ' error page.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' The account and status conditions are always appended, so strWhere is never empty and "
    ''' where" is always added. With "&lt;All&gt;" and no dates the result is "SELECT * FROM
    ''' tblExpenseSheetAuditTrailReport where AccountId = '…' and StatusId &lt;&gt; '…'".
    ''' </summary>
    Private Function GetSQL() As String
        Dim str As String = ""
        Dim strWhere As String = ""

        str = "SELECT * FROM   tblExpenseSheetAuditTrailReport"
        If strEmployeeId <> "00000000-0000-0000-0000-000000000000" Then
            strWhere += IIf(strWhere = "", "", " and ")
            ' Doubling single quotes keeps a quote in the value from ending the SQL literal.
            strWhere += " EmployeeId = '" & Replace(strEmployeeId, "'", "''") & "'"
        End If
        If dtStateDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            ' The invariant culture keeps the literal the same whatever the server culture is.
            strWhere += " Date1 >= '" & dtStateDate.ToString("yyyyMMdd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "'"
        End If
        If dtEndDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            ' A date typed with no time parses as midnight, so rows later on the end day with a
            ' time part fall outside the range.
            strWhere += " Date1 <= '" & dtEndDate.ToString("yyyyMMdd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "'"
        End If
        strWhere += IIf(strWhere = "", "", " and ")
        strWhere += " AccountId = '" & Session("ses_objEmployee").AccountId.ToString & "'"

        strWhere += IIf(strWhere = "", "", " and ")
        strWhere += " StatusId <>  '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"

        str += IIf(strWhere = "", "", " where") & strWhere

        ' Assigning to the function name sets the return value.
        GetSQL = str
    End Function

#Region "ClickEvent"
    Private Sub btnsearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnsearch.Click
        ' SetValue has to run first so GetSQL sees the current filters.
        SetValue()
        DataGrid()
    End Sub

    Private Sub btnback_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ' Reloading the page starts it over as a first load, which clears the filters and the
        ' report.
        Response.Redirect("ExpenseSheetAuditTrailReport.aspx")
    End Sub
#End Region

End Class
