Imports System.Data
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTS
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser
Imports System.Web.UI.HtmlControls
Imports iTextSharp.text.pdf.draw
Imports iTextSharp.text.log

''' <summary>
''' Lists the projects of the account in a paged grid for the employee named by the EmployeeId query
''' string. It lets the user tick which projects, and optionally all of their tasks, that employee
''' belongs to, and exports the list as Word, Excel, PDF or CSV. Each grid bind or export fetches
''' the table again through GetProjectDataTable.
''' </summary>
Public Class ProjectEmployee
    Inherits System.Web.UI.Page


    Private GeneralPreferences As New GeneralPreferences()
    Private GeneralPreferencess As New GeneralPreferencess()
    Public objProjectSetup As New ProjectSetup()
    Public objProjectSetups As New ProjectSetups()
    ''' <summary>
    ''' Copied from the project setup on each load and passed to every fetch except the PDF export,
    ''' which passes False for both.
    ''' </summary>
    Public ShowCompeted As Boolean = False
    Public ShowDisable As Boolean = False
    Private objProjectTeam As New ProjectTeam()
    Private objProjectTeams As New ProjectTeams()
    Private objTaskTeams As New TaskTeams()
    Private objEmployee As New Employee()
    Private objEmployees As New Employees()
    Private bSetStatusEnabeDisable As Boolean = True

    Private objProject As New TTS.Project()
    Private objProjects As New Projects()

    ''' <summary>
    ''' Holds the most recent fetch. Each bind overwrites it, so it never carries data between
    ''' requests.
    ''' </summary>
    Private dt As New DataTable
    ''' <summary>
    ''' Set once per grid row inside btnAssign_Click. The task lookups in that loop depend on it
    ''' holding the current row's project.
    ''' </summary>
    Private strProjectId As String = ""
    Private strEmployeeId As String = ""


    ''' <summary>
    ''' Columns for the on-screen grid and the search. ProjectId is included for the rows'
    ''' lblProjectId labels, and the aliases ClientName and ProjectStatusName are what the search
    ''' RowFilter names. Style 107 gives a 12-character month-abbreviation, day and year text, so
    ''' LEFT 12 keeps it whole, and search matches against that text.
    ''' </summary>
    Private strField() As String = {"tblProject.ProjectId", "tblProject.ID", "tblProject.ProjectCode", "tblProject.ProjectName", "tblClient.ClientName as ClientName", "  LEFT(CONVERT(VARCHAR,tblProject.StartDate, 107), 12) as StartDate", "tblStatus.Name as ProjectStatusName", "tblClientDepartment.DepartmentName"}
    ''' <summary>
    ''' Column list used only by the exports. It leaves out ProjectId and takes tblClient.Name and
    ''' the alias ProjectStatus, so export headers differ from the grid's.
    ''' </summary>
    Private strFieldWithoutId() As String = {"tblProject.ID", "tblProject.ProjectCode", "tblProject.ProjectName", "tblClient.Name as ClientName", "  LEFT(CONVERT(VARCHAR,tblProject.StartDate, 107), 12) as StartDate", "tblStatus.Name as ProjectStatus", "tblClientDepartment.DepartmentName"}
    ''' <summary>
    ''' Outer joins keep projects that have no client, status or department; those columns come back
    ''' null.
    ''' </summary>
    Private strJoin() As String = {" LEFT OUTER JOIN tblClient on tblProject.ClientId = tblClient.ClientId",
                                    " LEFT OUTER JOIN tblStatus on tblProject.ProjectStatusId = tblStatus.StatusId", " LEFT OUTER JOIN tblClientDepartment on tblProject.ClientDepartmentId = tblClientDepartment.ClientDepartmentId"}


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load


        ' Runs before anything reads Session("ses_objEmployee"), which every later step
        ' dereferences.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        strEmployeeId = Request.QueryString("EmployeeId")
        ' The setup is keyed by the signed-in user's account. Its flags drive the
        ' completed/disabled filters and the department column.
        objProjectSetup = objProjectSetups.GetById(Session("ses_objEmployee").AccountId.ToString())

        If (objProjectSetup.ShowCompletedProjectInProjectList) Then
            ShowCompeted = True
        End If

        If (objProjectSetup.ShowDisableProjectInReport) Then
            ShowDisable = True
        End If

        ' In VB a string compared to Nothing is also equal when it is empty, so a missing or empty
        ' EmployeeId both stop here.
        If strEmployeeId = Nothing Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        Try
            ' GetById failing sends the exception to ErrorPage.aspx through the session.
            objEmployee = objEmployees.GetById(strEmployeeId)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' An employee from a different account gets the refusal text and the response ends. The
        ' page never shows another account's employee.
        If objEmployee.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        ' Must follow the employee lookup, because the headers are built from
        ' objEmployee.FullName.
        LoadTag()
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString())
        ' Preferences are reloaded on every request, but page size, navigation, menu and the first
        ' bind happen only on the first load. Postbacks rebind in their own handlers.
        If Page.IsPostBack = False Then

            Grd.PageSize = GeneralPreferences.PageSize.Size

            Dim tagNavigation_ As NavigationTag = Page.FindControl("tagNavigation")


            With tagNavigation_
                .AddLink("Employee", "Employees.aspx")
                ' The breadcrumb carries the EmployeeId so the link returns to this same employee.
                .AddLink("Employee Project", "ProjectEmployee.aspx?EmployeeId=" + strEmployeeId)
            End With

            Dim tagMenu_ As MenuTag = Page.FindControl("tagMenu")
            With tagMenu_
                .strMenuId = "f07577ad-5e6d-49cc-a2e8-c4545860786f"
                .strMenuItem = "Employee"
            End With

            DataGrid()
        End If
    End Sub

    ''' <summary>
    ''' Applies file privileges and writes the employee's name into both the header and the form
    ''' header.
    ''' </summary>
    Private Sub LoadTag()
        Dim tagStartTags_ As StartTags = Page.FindControl("tagStartTags")
        tagStartTags_.SetFilePrivileges()

        Dim tagHeader_ As HeaderTag = Page.FindControl("tagHeader")

        tagHeader_.strHeader = objEmployee.FullName + " - Project"

        Dim tagFormC_ As FormTagC = Page.FindControl("tagFormC")

        tagFormC_.strHeader = objEmployee.FullName + " - Project"
    End Sub

    ''' <summary>
    ''' True when GetProjectTeams returns at least one team row for this project, the query-string
    ''' employee and the account, filtered on the fixed status GUID that btnAssign_Click writes for
    ''' checked projects. The empty strings and #1/1/1900# dates are what this page passes for every
    ''' filter it does not set.
    ''' </summary>
    Public Function IsMappedWithProject(strProjectSearchId As Guid) As Boolean

        Dim objProjectTeams_ As ArrayList = objProjectTeams.GetProjectTeams(True, "", strProjectSearchId.ToString, strEmployeeId, "ac0122d5-3eb2-4d37-adc4-ec6210805968", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "")

        If objProjectTeams_.Count > 0 Then
            Return True
        End If


        Return False

    End Function

    ''' <summary>
    ''' Same check against task teams. The project id goes in the last argument, not the third, and
    ''' it uses the same fixed status GUID.
    ''' </summary>
    Public Function IsMappedWithTask(strProjectSearchId As Guid) As Boolean

        Dim objTaskTeams_ As ArrayList = objTaskTeams.GetTaskTeams(True, "", "", strEmployeeId, "ac0122d5-3eb2-4d37-adc4-ec6210805968", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", strProjectSearchId.ToString())

        If objTaskTeams_.Count > 0 Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' First-load bind with no sort or search. The department column is hidden after binding
    ''' whenever the setup flag is off.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = objProjects.GetProjectDataTable(True, "", 0, "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0, False, 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "", strField, strJoin, "", ShowCompeted, ShowDisable)

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Grd.DataSource = dt
        Grd.DataBind()

        If (objProjectSetup.ShowClientDepartmentInProject = False) Then
            ' Index 7 is the grid's eighth declared column. Every handler that rebinds repeats
            ' this check.
            Grd.Columns(7).Visible = False
        End If

        ' Zero rows shows the "No Project found" label; any row hides it again.
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Project found)"
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub

    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As GridViewSortEventArgs) Handles Grd.Sorting
        ' The first click on a column sorts " ASC", and clicking the same column again flips
        ' between " ASC" and " DESC". The leading space matters because the two values are
        ' concatenated directly, for example "ProjectName" & " DESC".
        If ViewState("sortExpr") = e.SortExpression Then
            'sort expressions match, probably on a change of sort direction.
            If Not (ViewState("sortExprType") Is Nothing) Then
                If ViewState("sortExprType") = " DESC" Then

                    ViewState("sortExprType") = " ASC"
                ElseIf ViewState("sortExprType") = " ASC" Then

                    ViewState("sortExprType") = " DESC"

                End If

            End If
        Else
            'sort expressions do not match - it is a 'new' column.

            ViewState("sortExprType") = " ASC"
        End If

        ' Save new values in ViewState.
        ViewState("sortExpr") = e.SortExpression

        ' Rebinds from a fresh fetch with the stored sort. It ignores any search text, which is
        ' why the box is cleared afterwards.
        Grd.DataSource = BindGrid()
        Grd.DataBind()

        If (objProjectSetup.ShowClientDepartmentInProject = False) Then
            Grd.Columns(7).Visible = False
        End If

        txtSearch.Text = ""

    End Sub

    ''' <summary>
    ''' Fetches the table again and, when a sort expression is stored in ViewState, wraps it in a
    ''' DataView sorted by expression plus direction. Otherwise it returns the table's DefaultView
    ''' unsorted.
    ''' </summary>
    Private Shadows Function BindGrid() As DataView

        Dim dv As New DataView
        Try
            dt = objProjects.GetProjectDataTable(True, "", 0, "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0, False, 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "", strField, strJoin, "", ShowCompeted, ShowDisable)


        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        If Not (ViewState("sortExpr") Is Nothing) Then
            dv = New DataView()
            dv.Table = dt
            dv.Sort = ViewState("sortExpr") & ViewState("sortExprType")

        Else
            dv = dt.DefaultView

        End If

        Return dv

    End Function

    ''' <summary>
    ''' Fetches the table again and returns a view filtered by the search text. Sort is set empty,
    ''' so a stored sort is dropped while searching.
    ''' </summary>
    Private Shadows Function BindGrid(ByVal strSearch As String) As DataView
        Dim dv As New DataView
        Dim iNumber As Integer

        Try
            dt = objProjects.GetProjectDataTable(True, "", 0, "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0, False, 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "", strField, strJoin, "", ShowCompeted, ShowDisable)

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        dv = New DataView
        dv.Table = dt
        dv.Sort = String.Empty

        Dim strSearchNumber As String
        strSearchNumber = strSearch

        ' Keeps only the digits so the text can also match the numeric ID. For example, "PRJ-12a"
        ' becomes "12" and matches ID 12, and "1-2" becomes 12 as well.
        Dim objRegEx As New Regex("[^0-9]")
        strSearchNumber = objRegEx.Replace(strSearchNumber, "")

        ' If no digits remain, or more than fit an Int32, TryParse fails and iNumber stays 0. The
        ' filter then ends with ID in (0).
        Int32.TryParse(strSearchNumber, iNumber)

        ' Single quotes are doubled and [, ], * and % are wrapped in brackets so the RowFilter
        ' treats them literally. For example, "50%" becomes "50[%]" and O'Neil becomes O''Neil.
        Dim strFilter As String = Regex.Replace(strSearch.Replace("'", "''"), "[\[\]\*%]", "[$0]")

        ' Any one match across code, name, client, start-date text or status, or an exact ID
        ' match, keeps the row. DepartmentName is not searched.
        dv.RowFilter = "ProjectCode LIKE '%" & strFilter & "%' Or ProjectName LIKE '%" & strFilter & "%' Or ClientName LIKE '%" & strFilter & "%' Or StartDate LIKE '%" & strFilter & "%' Or ProjectStatusName LIKE '%" & strFilter & "%' Or ID in (" & iNumber & ")"


        Return dv
    End Function

    ''' <summary>
    ''' Empty text falls back to the sorted full list; otherwise the filtered view is bound.
    ''' </summary>
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        Dim strSearch As String
        strSearch = txtSearch.Text.ToString()

        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()

        End If

        Grd.DataBind()

        If (objProjectSetup.ShowClientDepartmentInProject = False) Then
            Grd.Columns(7).Visible = False
        End If
    End Sub

    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click

        Response.Redirect("Employees.aspx")

    End Sub

    ''' <summary>
    ''' Saves whatever objProjectTeam holds at the time of the call, so callers must set that field
    ''' first. Only TSException is redirected to the error page; other exceptions propagate.
    ''' </summary>
    Private Sub SaveValues()
        Try
            objProjectTeams.Save(objProjectTeam, False, True)

        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Saves the given task team, with the same TSException-only handling.
    ''' </summary>
    Private Sub SaveValues(ByVal objTaskTeam As TaskTeam)
        Try
            objTaskTeams.Save(objTaskTeam, False, True)

        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Renders a freshly fetched, unsorted and unfiltered DataGrid to HTML and sends that markup as
    ''' a .doc download. Response.End stops the rest of the page from being appended to the file.
    ''' </summary>
    Private Sub btnWord_Click(sender As Object, e As ImageClickEventArgs) Handles btnWord.Click
        Dim curContext As HttpContext = HttpContext.Current
        Dim objResponse As HttpResponse = curContext.Response

        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-word "

        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")

        Using stringBuilders As New StringWriter()
            Using htmlTextWriter As New HtmlTextWriter(stringBuilders)
                Dim datagridview As New DataGrid()
                Try
                    datagridview.DataSource = objProjects.GetProjectDataTable(True, "", 0, "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0, False, 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin, "", ShowCompeted, ShowDisable)

                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try

                datagridview.DataBind()
                datagridview.RenderControl(htmlTextWriter)
                objResponse.Write(stringBuilders.ToString())

                objResponse.[End]()

            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Same HTML rendering as the Word export, sent under the Excel content type and a .xls name.
    ''' </summary>
    Private Sub btnExcel_Click(sender As Object, e As ImageClickEventArgs) Handles btnExcel.Click
        Dim curContext As HttpContext = HttpContext.Current
        Dim objResponse As HttpResponse = curContext.Response

        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-excel"

        objResponse.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")

        Using stringBuilders As New StringWriter()
            Using htmlTextWriter As New HtmlTextWriter(stringBuilders)
                Dim datagridview As New DataGrid()
                Try
                    datagridview.DataSource = objProjects.GetProjectDataTable(True, "", 0, "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0, False, 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin, "", ShowCompeted, ShowDisable)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try

                datagridview.DataBind()
                datagridview.RenderControl(htmlTextWriter)
                objResponse.Write(stringBuilders.ToString())

                objResponse.[End]()

            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Renders the grid to HTML, then HTMLWorker parses that markup into an A4 iTextSharp document.
    ''' Margins are 10 points on the left, right and top and 0 at the bottom.
    ''' </summary>
    Private Sub btnPDF_Click(sender As Object, e As ImageClickEventArgs) Handles btnPDF.Click
        Dim curContext As HttpContext = HttpContext.Current
        Dim objResponse As HttpResponse = curContext.Response

        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/pdf"

        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")

        Using stringBuilders As New StringWriter()
            Using htmlTextWriter As New HtmlTextWriter(stringBuilders)
                Dim datagridview As New DataGrid()

                Try
                    ' Passes False, False for the completed and disabled flags instead of
                    ' ShowCompeted and ShowDisable.
                    datagridview.DataSource = objProjects.GetProjectDataTable(True, "", 0, "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0, False, 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin, "", False, False)

                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try

                datagridview.DataBind()
                datagridview.RenderControl(htmlTextWriter)

                Dim stringReader As New StringReader(stringBuilders.ToString())
                Dim document As New iTextSharp.text.Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlWorker As New HTMLWorker(document)

                ' The writer must be attached before Open so the PDF bytes stream straight into
                ' the response.
                PdfWriter.GetInstance(document, objResponse.OutputStream)
                document.Open()

                htmlWorker.Parse(stringReader)
                document.Close()

                objResponse.[End]()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Builds CSV text by hand from a fresh fetch, with CRLF line endings.
    ''' </summary>
    Private Sub btnCSV_Click(sender As Object, e As ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True

        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        Dim gv As New DataTable


        Dim strBuilder As New StringBuilder()
        Try

            gv = objProjects.GetProjectDataTable(True, "", 0, "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0, False, 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin, "", ShowCompeted, ShowDisable)

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        For i As Integer = 0 To gv.Columns.Count - 1
            ' Header names are not quoted, and every header and data line ends with a trailing
            ' comma.
            strBuilder.Append(gv.Columns(i).ColumnName + ",")
        Next
        strBuilder.Append(vbCr & vbLf)
        For j As Integer = 0 To gv.Rows.Count - 1
            For k As Integer = 0 To gv.Columns.Count - 1
                ' Each value is quoted with inner quotes doubled. For example, ab"c is written as
                ' "ab""c",.
                strBuilder.Append("""" & gv.Rows(j)(k).ToString().Replace("""", """""") & """,")
            Next
            strBuilder.Append(vbCr & vbLf)
        Next
        Response.Output.Write(strBuilder.ToString())
        Response.Flush()
        Response.End()
    End Sub

    ''' <summary>
    ''' For every row on the current grid page, it reconciles the employee's project team and task
    ''' teams with the two checkboxes, then returns to Employees.aspx. An existing team that is
    ''' unchecked gets the other fixed status, as do its task teams. A checked project is written
    ''' with the status IsMappedWithProject looks for. An unchecked project with no team is left
    ''' alone.
    ''' </summary>
    Private Sub btnAssign_Click(sender As Object, e As EventArgs) Handles btnAssign.Click

        Dim objProjectTeams_ As New ArrayList()
        Dim objTaskTeams_ As New ArrayList()

        Dim i As Integer = 0

        For i = 0 To Grd.Rows.Count - 1
            strProjectId = DirectCast(Grd.Rows(i).FindControl("lblProjectId"), Label).Text

            ' No status filter here, so a team row in either status is found and reused instead of
            ' duplicated.
            objProjectTeams_ = objProjectTeams.GetProjectTeams(True, "", strProjectId, strEmployeeId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "")

            Dim chkProject As Boolean = DirectCast(Grd.Rows(i).FindControl("chkProject"), CheckBox).Checked
            Dim chkAllTask As Boolean = DirectCast(Grd.Rows(i).FindControl("chkAllTask"), CheckBox).Checked

            If objProjectTeams_.Count > 0 Then
                ' Only the first match is used when several exist. objProjectTeam must be set
                ' before SaveValues(), which reads the field.
                objProjectTeam = objProjectTeams_(0)
            Else
                objProjectTeam = New ProjectTeam()
            End If

            If objProjectTeams_.Count > 0 And chkProject = False Then
                objProjectTeam.StatusId = New Guid("30c0ecbb-ef4c-405f-96c1-e18f5be92439")
                ' Each timestamp is the server clock converted to the signed-in employee's time
                ' zone. The separate calls can differ by a few ticks.
                objProjectTeam.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

                objProjectTeam.ModificationDate = TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

                objProjectTeam.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString())

                SaveValues()

                ' Task teams of this employee under the project all take the project's unchecked
                ' status.
                objTaskTeams_ = objTaskTeams.GetTaskTeams(True, "", "", strEmployeeId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", strProjectId)

                For Each objTaskTeam As TaskTeam In objTaskTeams_
                    objTaskTeam.StatusId = New Guid("30c0ecbb-ef4c-405f-96c1-e18f5be92439")
                    objTaskTeam.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    objTaskTeam.ModificationDate = TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    objTaskTeam.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString())
                    SaveValues(objTaskTeam)
                Next

            ElseIf chkProject = True Then
                ' For an existing team this also overwrites CreatedById and CreationDate, and
                ' ProjectId, EmployeeId and AccountId are set again.
                objProjectTeam.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
                objProjectTeam.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

                objProjectTeam.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString())
                objProjectTeam.CreationDate = TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

                objProjectTeam.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString())
                objProjectTeam.ProjectId = New Guid(strProjectId)
                objProjectTeam.EmployeeId = New Guid(strEmployeeId)
                SaveValues()

                ' Project kept but "all tasks" unchecked: existing task teams under it are given
                ' the other status.
                If chkAllTask = False Then
                    objTaskTeams_ = objTaskTeams.GetTaskTeams(True, "", "", strEmployeeId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", strProjectId)

                    For Each objTaskTeam As TaskTeam In objTaskTeams_
                        objTaskTeam.StatusId = New Guid("30c0ecbb-ef4c-405f-96c1-e18f5be92439")
                        objTaskTeam.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        objTaskTeam.ModificationDate = TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        objTaskTeam.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString())
                        SaveValues(objTaskTeam)
                    Next
                ElseIf chkProject = True Then
                    Dim arrTasks As New ArrayList()
                    Dim objTasks As New Tasks()
                    ' Fetches the project's tasks filtered on the same fixed status GUID. A new
                    ' TaskTeam is saved for each one, without looking up existing task team rows
                    ' first.
                    arrTasks = objTasks.GetTasks(True, "", 0, strProjectId, "", "", "", "", "", "", 0, 0, #1/1/1900#, #1/1/1900#, "", "", False, False, False, False, False, 0, 0, 0, "", "", 0, "", 0, #1/1/1900#, #1/1/1900#, "ac0122d5-3eb2-4d37-adc4-ec6210805968", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "")
                    For Each objTask As TTS.Task In arrTasks
                        Dim objTaskTeam As New TaskTeam()
                        objTaskTeam.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
                        objTaskTeam.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
                        objTaskTeam.CreationDate = TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        objTaskTeam.EmployeeId = New Guid(strEmployeeId)
                        objTaskTeam.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        objTaskTeam.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
                        objTaskTeam.TaskId = objTask.TaskId
                        SaveValues(objTaskTeam)
                    Next
                End If

            End If
        Next

        ' Runs after all rows are handled, so an error redirect inside a save ends the request
        ' before this line.
        Response.Redirect("Employees.aspx")
    End Sub

End Class
