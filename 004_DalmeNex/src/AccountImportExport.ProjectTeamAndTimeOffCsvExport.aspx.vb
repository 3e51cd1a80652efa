' Builds six CSV downloads for the signed-in account: project teams, project role rates, project
' tasks, task teams, time off and time-off requests. Each export method takes the same path. It
' resets and buffers the Response with attachment headers, then builds SQL select expressions and
' join clauses as strings. It passes those to a data object together with the AccountId of the
' ses_objEmployee session object and an optional drop-down filter, turns the returned DataTable
' into CSV text, and ends the response. A failure while loading data stores the exception in
' session under ses_objException and redirects to ErrorPage.aspx. The methods share no state
' beyond Response, Session and the ddProject, ddEmployee, txtStartDate and txtDueDate controls.
Imports System.Data
Imports System.Data.OleDb
Imports System.Collections.Generic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports System.Net.Mail
Imports LumenWorks.Framework.IO.Csv
Imports System.Text
Imports TTS
Imports System.Web.UI.HtmlControls


Partial Public Class AccountImportExport
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Writes the account's project-team rows, optionally narrowed to the ddProject selection, as
    ''' ProjectTeam.csv, and ends the request at the final Response.End.
    ''' </summary>
    Private Sub Export_CSV_ProjectsTeam()
        ' Clear drops anything already buffered for the page, and Buffer holds output in memory
        ' until Flush, so the headers below can still be set and the download carries only the CSV
        ' text.
        Response.Clear()
        Response.Buffer = True
        ' The attachment disposition makes the browser offer the body as a file named
        ' ProjectTeam.csv instead of rendering it.
        Response.AddHeader("content-disposition", "attachment;filename=ProjectTeam.csv")
        Response.Charset = ""
        Response.ContentType = "text/csv"
        Dim objTable As New DataTable
        Dim objProjectTeams As New ProjectTeams
        Dim objStr As New StringBuilder
        ' These are SQL select expressions, and each alias or column name becomes a CSV header;
        ' here the header line is "ProjectName,EmployeeName,EmailAddress". First and last names
        ' are joined with a space, so "Ann" and "Lee" give "Ann Lee".
        Dim DefaultColumns() As String = {"tblProject.ProjectName", "tblEmployee.FirstName + ' ' + tblEmployee.LastName as EmployeeName", "tblEmployee.EmailAddress"}
        ' LEFT OUTER joins keep a team row even when its project or employee row is missing; those
        ' cells then come back as DBNull and end up as empty fields.
        Dim Join() As String = {"LEFT OUTER JOIN tblProject on tblProjectTeam.ProjectId = tblProject.ProjectId", "LEFT OUTER JOIN tblEmployee on tblProjectTeam.EmployeeId = tblEmployee.EmployeeId"}

        Try
            ' The two calls differ only in the third argument: an empty string when ddProject
            ' holds the all-zero GUID value, otherwise the selected value.
            If ddProject.SelectedValue = "00000000-0000-0000-0000-000000000000" Then
                ' Apart from the leading True, the project value, the AccountId, the columns and
                ' the joins, every argument here is an empty string or 1/1/1900.
                objTable = objProjectTeams.GetProjectTeamDataTable(True, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", DefaultColumns, Join)
            Else
                objTable = objProjectTeams.GetProjectTeamDataTable(True, "", ddProject.SelectedValue.ToString, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", DefaultColumns, Join)
            End If
        Catch ex As Exception
            ' A missing ses_objEmployee entry also fails inside this Try and lands here.
            ' Response.Redirect with only a URL ends the response, so the CSV code below is not
            ' reached after a failure.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' Header names are written as they come back, without the quoting applied to data cells
        ' below.
        For i As Integer = 0 To objTable.Columns.Count - 1
            objStr.Append(objTable.Columns(i).ColumnName + ",")
        Next
        ' Removing the last character drops the trailing comma. This needs at least one column:
        ' with none the builder is empty and Remove receives a start index of -1, which raises
        ' ArgumentOutOfRangeException outside the Try.
        objStr = objStr.Remove(objStr.Length - 1, 1)
        ' Every line, header included, ends in CR LF.
        objStr.Append(vbCr & vbLf)
        For j As Integer = 0 To objTable.Rows.Count - 1
            For k As Integer = 0 To objTable.Columns.Count - 1
                ' DBNull values, for example from an unmatched LEFT OUTER JOIN, give an empty
                ' string from ToString, so they become empty fields.
                Dim Str As String = objTable.Rows(j)(k).ToString()
                ' Quoting is decided on the unmodified value: a double quote, a comma or the full
                ' Environment.NewLine sequence forces the field into quotes.
                Dim NeedsQuotes As Boolean = Str.Contains(Chr(34)) OrElse Str.Contains(",") OrElse Str.Contains(Environment.NewLine)
                If Str.Contains(Chr(34)) Then
                    ' Embedded quotes are doubled before wrapping, so the value Say "hi", Bob is
                    ' written as "Say ""hi"", Bob".
                    Str = Str.Replace(Chr(34), Chr(34) & Chr(34))
                End If
                If NeedsQuotes Then
                    Str = String.Format("""{0}""", Str)
                End If

                objStr.Append(Str + ",")
            Next k
            ' Drops the comma after the last field, so each data line has as many fields as the
            ' header.
            objStr = objStr.Remove(objStr.Length - 1, 1)
            objStr.Append(vbCr & vbLf)
        Next j
        ' Flush sends the buffered CSV, and End stops the rest of the page lifecycle so no page
        ' markup is appended to the downloaded file.
        Response.Output.Write(objStr.ToString())
        Response.Flush()
        Response.End()
    End Sub
    ''' <summary>
    ''' Writes role rate details for the account as ProjectRoles.csv, optionally narrowed to the
    ''' ddProject selection. It produces one line per combination of rate detail, role and assigned
    ''' employee that the joins produce.
    ''' </summary>
    Private Sub Export_CSV_ProjectsRoles()
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=ProjectRoles.csv")
        Response.Charset = ""
        Response.ContentType = "text/csv"
        Dim objTable As New DataTable
        Dim objProjectRoleRates As New ProjectRoleRates
        Dim objStr As New StringBuilder
        ' BillingRate and NumberOfResources come from the detail rows. BillingType is looked up
        ' through the project's BillingRateTypeId, so all roles of one project show the same
        ' billing type.
        Dim DefaultColumns() As String = {"tblProjectRole.Name as Role", "tblProject.ProjectName", "tblEmployee.FirstName + ' ' + tblEmployee.LastName as EmployeeName", "tblEmployee.EmailAddress", "tblBillingRateType.Name as BillingType", "tblProjectRoleRateDetail.BillingRate", "tblProjectRoleRateDetail.NumberOfResources"}
        ' The INNER JOINs drop rate rows with no detail, no role or no role employee, so a role
        ' with nobody assigned does not appear at all, while a role with three employees yields
        ' three lines. The LEFT OUTER joins only blank out a missing project, employee or billing
        ' type.
        Dim Join() As String = {"INNER JOIN tblProjectRoleRateDetail on tblProjectRoleRate.ProjectRoleRateId = tblProjectRoleRateDetail.ProjectRoleRateId", "INNER JOIN tblProjectRole on tblProjectRoleRateDetail.ProjectRoleId = tblProjectRole.ProjectRoleId ", "LEFT OUTER JOIN tblProject on tblProjectRoleRate.ProjectId = tblProject.ProjectId", "INNER JOIN tblProjectRoleEmployee on tblProjectRole.ProjectRoleId = tblProjectRoleEmployee.ProjectRoleId", "LEFT OUTER JOIN tblEmployee on tblProjectRoleEmployee.EmployeeId = tblEmployee.EmployeeId", "LEFT OUTER JOIN tblBillingRateType on tblProject.BillingRateTypeId = tblBillingRateType.BillingRateTypeId"}

        Try
            ' Same branching as the team export; the project value again goes in the third
            ' argument, and this data method takes one empty string fewer before the column list.
            If ddProject.SelectedValue = "00000000-0000-0000-0000-000000000000" Then
                objTable = objProjectRoleRates.GetProjectRoleRateDataTable(True, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", DefaultColumns, Join)
            Else
                objTable = objProjectRoleRates.GetProjectRoleRateDataTable(True, "", ddProject.SelectedValue.ToString, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", DefaultColumns, Join)
            End If
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        For i As Integer = 0 To objTable.Columns.Count - 1
            objStr.Append(objTable.Columns(i).ColumnName + ",")
        Next
        objStr = objStr.Remove(objStr.Length - 1, 1)
        objStr.Append(vbCr & vbLf)
        ' Cells are quoted by the same rule as the team export. BillingRate text comes from the
        ' .NET ToString under the server culture, so a culture that writes decimals with a comma
        ' gets that field quoted.
        For j As Integer = 0 To objTable.Rows.Count - 1
            For k As Integer = 0 To objTable.Columns.Count - 1
                Dim Str As String = objTable.Rows(j)(k).ToString()
                Dim NeedsQuotes As Boolean = Str.Contains(Chr(34)) OrElse Str.Contains(",") OrElse Str.Contains(Environment.NewLine)
                If Str.Contains(Chr(34)) Then
                    Str = Str.Replace(Chr(34), Chr(34) & Chr(34))
                End If
                If NeedsQuotes Then
                    Str = String.Format("""{0}""", Str)
                End If

                objStr.Append(Str + ",")
            Next k
            objStr = objStr.Remove(objStr.Length - 1, 1)
            objStr.Append(vbCr & vbLf)
        Next j
        Response.Output.Write(objStr.ToString())
        Response.Flush()
        Response.End()
    End Sub
    ''' <summary>
    ''' Writes the account's tasks with looked-up status, priority, type, milestone, project, parent
    ''' and user names as ProjectTasks.csv, optionally narrowed to the ddProject selection.
    ''' </summary>
    Private Sub Export_CSV_ProjectTasks()

        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=ProjectTasks.csv")
        Response.Charset = ""
        Response.ContentType = "text/csv "
        Dim objTable As New DataTable
        Dim objTasks As New Tasks
        Dim objStr As New StringBuilder
        ' Aliases set the header names, so tblTask.TaskDesciption is output as TaskDescription.
        ' CreatedBy and ModifiedBy join first and last name without a separator, so Ann and Lee
        ' give AnnLee. CONVERT style 107 yields 12 characters of month abbreviation, day, comma
        ' and year, which LEFT keeps whole. Because that text holds a comma, non-null task dates
        ' are written quoted.
        Dim DefaultColumns() As String = {"tblTask.Id", "tblTask.TaskName", "tblTask.TaskDesciption as TaskDescription", "tblTask.Duration", "tblTask.CompletedPersentage as CompletedPercentage", "tblTask.Completed", "tblTask.ParentTask", "tblTask.AllEmployeeTask", "tblStatus.Name as TaskStatus", "tblCreatedBy.FirstName + tblCreatedBy.LastName as CreatedBy", "tblPriority.Name as Priority", "tblProject.ProjectName", "tblProject.ProjectCode", "tblTaskType.Name as TaskType", "tblProjectMilestone.MilestoneDescription", "tblModifiedBy.FirstName + tblModifiedBy.LastName as ModifiedBy", "tblTask.EstimatedTime", "tblTask.EstimatedCost", "tblTask.TaskCode", "tblParentTask.TaskName as ParentTaskName", "tblTask.AllProjectTask", "tblTask.Billable", "LEFT(CONVERT(VARCHAR,tblTask.StartDate, 107), 12) as TaskStartDate", "LEFT(CONVERT(VARCHAR,tblTask.DueDate, 107), 12) as TaskDueDate"}
        ' tblEmployee is joined twice under the aliases tblCreatedBy and tblModifiedBy, and
        ' tblTask joins itself as tblParentTask. DefaultColumns must use these aliases exactly as
        ' declared here.
        Dim Join() As String = {"LEFT OUTER JOIN tblStatus on tblTask.TaskStatusId = tblStatus.StatusId", "LEFT OUTER JOIN tblEmployee as tblCreatedBy on tblTask.CreatedById =tblCreatedBy.EmployeeId", "LEFT OUTER JOIN tblPriority on tblTask.PriorityId = tblPriority.PriorityId", "LEFT OUTER JOIN tblProject on tblTask.ProjectId = tblProject.ProjectId", "LEFT OUTER JOIN tblTaskType on tblTask.TaskTypeId = tblTaskType.TaskTypeId", "LEFT OUTER JOIN tblProjectMilestone on tblTask.MilestoneId = tblProjectMilestone.ProjectMilestoneId", "LEFT OUTER JOIN tblEmployee as tblModifiedBy on tblTask.ModifyById = tblModifiedBy.EmployeeId", "LEFT OUTER JOIN tblTask as tblParentTask on tblTask.ParentTaskId = tblParentTask.TaskId"}
        Try
            ' GetTaskDataTable takes a long positional list; the two branches differ only in the
            ' fourth argument, which is an empty string or the ddProject value.
            If ddProject.SelectedValue = "00000000-0000-0000-0000-000000000000" Then
                objTable = objTasks.GetTaskDataTable(True, "", 0, "", "", "", "", "", "", "", 0, 0, #1/1/1900#, #1/1/1900#, "", "", False, False, False, False, False, 0, Nothing, 0, "", "", Nothing, "", Nothing, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", DefaultColumns, Join, "", "")
            Else
                objTable = objTasks.GetTaskDataTable(True, "", 0, ddProject.SelectedValue.ToString, "", "", "", "", "", "", 0, 0, #1/1/1900#, #1/1/1900#, "", "", False, False, False, False, False, 0, Nothing, 0, "", "", Nothing, "", Nothing, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", DefaultColumns, Join, "", "")
            End If
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        For i As Integer = 0 To objTable.Columns.Count - 1
            objStr.Append(objTable.Columns(i).ColumnName + ",")
        Next
        objStr = objStr.Remove(objStr.Length - 1, 1)
        objStr.Append(vbCr & vbLf)
        ' Values such as Completed and Billable are written with their .NET ToString text, and the
        ' quoting rule then applies to every cell in the same way.
        For j As Integer = 0 To objTable.Rows.Count - 1
            For k As Integer = 0 To objTable.Columns.Count - 1
                Dim Str As String = objTable.Rows(j)(k).ToString()
                Dim NeedsQuotes As Boolean = Str.Contains(Chr(34)) OrElse Str.Contains(",") OrElse Str.Contains(Environment.NewLine)
                If Str.Contains(Chr(34)) Then
                    Str = Str.Replace(Chr(34), Chr(34) & Chr(34))
                End If
                If NeedsQuotes Then
                    Str = String.Format("""{0}""", Str)
                End If

                objStr.Append(Str + ",")
            Next k
            objStr = objStr.Remove(objStr.Length - 1, 1)
            objStr.Append(vbCr & vbLf)
        Next j
        Response.Output.Write(objStr.ToString())
        Response.Flush()
        Response.End()
    End Sub
    ''' <summary>
    ''' Writes task-team membership as TasksTeam.csv. The INNER JOIN to tblTaskTeam yields one line
    ''' per task and team member, and tasks without team members are left out.
    ''' </summary>
    Private Sub Export_CSV_TasksTeam()
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=TasksTeam.csv")
        Response.Charset = ""
        Response.ContentType = "text/csv "
        Dim objTable As New DataTable
        Dim objTasks As New Tasks
        Dim objStr As New StringBuilder
        ' The employee columns here come through tblTaskTeam, so they name team members, not the
        ' task's creator or modifier.
        Dim DefaultColumns() As String = {"tblTask.TaskName", "tblProject.ProjectName", "tblEmployee.FirstName + ' ' + tblEmployee.LastName as EmployeeName", "tblEmployee.EmailAddress"}
        Dim Join() As String = {"LEFT OUTER JOIN tblProject on tblTask.ProjectId = tblProject.ProjectId", "INNER JOIN tblTaskTeam on tblTask.TaskId = tblTaskTeam.TaskId", "LEFT OUTER JOIN tblEmployee on tblTaskTeam.EmployeeId = tblEmployee.EmployeeId"}

        Try
            ' Same GetTaskDataTable call and project branching as Export_CSV_ProjectTasks; only
            ' the column and join lists differ, and they alone change what comes back.
            If ddProject.SelectedValue = "00000000-0000-0000-0000-000000000000" Then
                objTable = objTasks.GetTaskDataTable(True, "", 0, "", "", "", "", "", "", "", 0, 0, #1/1/1900#, #1/1/1900#, "", "", False, False, False, False, False, 0, Nothing, 0, "", "", Nothing, "", Nothing, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", DefaultColumns, Join, "", "")
            Else
                objTable = objTasks.GetTaskDataTable(True, "", 0, ddProject.SelectedValue.ToString, "", "", "", "", "", "", 0, 0, #1/1/1900#, #1/1/1900#, "", "", False, False, False, False, False, 0, Nothing, 0, "", "", Nothing, "", Nothing, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", DefaultColumns, Join, "", "")
            End If
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        For i As Integer = 0 To objTable.Columns.Count - 1
            objStr.Append(objTable.Columns(i).ColumnName + ",")
        Next
        objStr = objStr.Remove(objStr.Length - 1, 1)
        objStr.Append(vbCr & vbLf)
        ' The row loop, quoting and CR LF endings are the same as in the other exports, so the
        ' file layout matches them.
        For j As Integer = 0 To objTable.Rows.Count - 1
            For k As Integer = 0 To objTable.Columns.Count - 1
                Dim Str As String = objTable.Rows(j)(k).ToString()
                Dim NeedsQuotes As Boolean = Str.Contains(Chr(34)) OrElse Str.Contains(",") OrElse Str.Contains(Environment.NewLine)
                If Str.Contains(Chr(34)) Then
                    Str = Str.Replace(Chr(34), Chr(34) & Chr(34))
                End If
                If NeedsQuotes Then
                    Str = String.Format("""{0}""", Str)
                End If

                objStr.Append(Str + ",")
            Next k
            objStr = objStr.Remove(objStr.Length - 1, 1)
            objStr.Append(vbCr & vbLf)
        Next j
        Response.Output.Write(objStr.ToString())
        Response.Flush()
        Response.End()
    End Sub
    ''' <summary>
    ''' Writes time-off entries of the account between the dates in txtStartDate and txtDueDate as
    ''' TimeOff.csv. This export filters by the employee chosen in ddEmployee, not by project.
    ''' </summary>
    Private Sub Export_CSV_TimeOff()
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=TimeOff.csv")
        Response.Charset = ""
        Response.ContentType = "text/csv "
        Dim objTable As New DataTable
        Dim objTimeOffs As New EmployeeTimeOffs
        Dim objStr As New StringBuilder
        ' TimeEntryDate is the raw CreationDate, so its text comes from DateTime.ToString under
        ' the server culture rather than a fixed SQL format, unlike the style 107 dates in the
        ' task export.
        Dim DefaultColumns() As String = {"tblEmployee.FirstName + ' ' + tblEmployee.LastName as EmployeeName", "tblEmployeeTimeOff.CreationDate as TimeEntryDate", "tblEmployeeTimeOff.Description", "tblEmployeeTimeOff.DayOff", "tblEmployeeTimeOff.HoursOff", "tblStatus.Name as Status", "tblProject.ProjectName"}
        Dim Join() As String = {"LEFT OUTER JOIN tblEmployee on tblEmployeeTimeOff.EmployeeId = tblEmployee.EmployeeId", "LEFT OUTER JOIN tblStatus on tblEmployeeTimeOff.StatusId = tblStatus.StatusId", "LEFT OUTER JOIN tblProject on tblEmployeeTimeOff.ProjectId = tblProject.ProjectId"}

        Try
            ' Convert.ToDateTime runs inside the Try, so empty or unparseable date text raises
            ' FormatException and leads to the error page instead of an export. The branches
            ' differ only in the ninth argument: empty, or the ddEmployee value.
            If ddEmployee.SelectedValue = "00000000-0000-0000-0000-000000000000" Then
                objTable = objTimeOffs.GetEmployeeTimeOffDataTableForCSVExport(True, "", "", Convert.ToDateTime(txtStartDate.Text), Convert.ToDateTime(txtDueDate.Text), 0, Nothing, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, #1/1/1900#, "", "", "", "", "", "", "", "", DefaultColumns, Join)
            Else
                objTable = objTimeOffs.GetEmployeeTimeOffDataTableForCSVExport(True, "", "", Convert.ToDateTime(txtStartDate.Text), Convert.ToDateTime(txtDueDate.Text), 0, Nothing, "", ddEmployee.SelectedValue, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, #1/1/1900#, "", "", "", "", "", "", "", "", DefaultColumns, Join)
            End If
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        For i As Integer = 0 To objTable.Columns.Count - 1
            objStr.Append(objTable.Columns(i).ColumnName + ",")
        Next
        objStr = objStr.Remove(objStr.Length - 1, 1)
        objStr.Append(vbCr & vbLf)
        ' Each DataTable row becomes one CSV line, with cells quoted by the rule described in
        ' Export_CSV_ProjectsTeam.
        For j As Integer = 0 To objTable.Rows.Count - 1
            For k As Integer = 0 To objTable.Columns.Count - 1
                Dim Str As String = objTable.Rows(j)(k).ToString()
                Dim NeedsQuotes As Boolean = Str.Contains(Chr(34)) OrElse Str.Contains(",") OrElse Str.Contains(Environment.NewLine)
                If Str.Contains(Chr(34)) Then
                    Str = Str.Replace(Chr(34), Chr(34) & Chr(34))
                End If
                If NeedsQuotes Then
                    Str = String.Format("""{0}""", Str)
                End If

                objStr.Append(Str + ",")
            Next k
            objStr = objStr.Remove(objStr.Length - 1, 1)
            objStr.Append(vbCr & vbLf)
        Next j
        Response.Output.Write(objStr.ToString())
        Response.Flush()
        Response.End()
    End Sub
    ''' <summary>
    ''' Writes time-off requests as TimeOffRequests.csv through the same data method, date range and
    ''' employee filter as Export_CSV_TimeOff; the difference lies entirely in the columns and
    ''' joins.
    ''' </summary>
    Private Sub Export_CSV_TimeOffRequest()
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=TimeOffRequests.csv")
        Response.Charset = ""
        Response.ContentType = "text/csv "
        Dim objTable As New DataTable
        Dim objTimeOffs As New EmployeeTimeOffs
        Dim objStr As New StringBuilder
        ' StartDate and EndDate are reformatted with style 107 and keep their source names as
        ' aliases, so non-null values hold a comma and get quoted. RequestSubmittedDate stays a
        ' raw date.
        Dim DefaultColumns() As String = {"tblEmployee.FirstName + ' ' + tblEmployee.LastName as EmployeeName", "tblTimeOffPolicy.Name as TimeOffPolicy", "tblEmployeeTimeOff.Description", "LEFT(CONVERT(VARCHAR,tblEmployeeTimeOff.StartDate, 107), 12) as StartDate", "LEFT(CONVERT(VARCHAR,tblEmployeeTimeOff.EndDate, 107), 12) as EndDate", "tblEmployeeTimeOff.DayOff", "tblEmployeeTimeOff.HoursOff", "tblStatus.Name as Status", "tblProject.ProjectName", "tblEmployeeTimeOff.SubmittedDate as RequestSubmittedDate"}
        ' The INNER JOIN to tblEmployeeTimeOffAproval keeps only entries that have at least one
        ' row there, and an entry with two such rows is written twice.
        Dim Join() As String = {"INNER JOIN tblEmployeeTimeOffAproval on tblEmployeeTimeOff.EmployeeTimeOffId = tblEmployeeTimeOffAproval.EmployeeTimeOffId", "LEFT OUTER JOIN tblEmployee on tblEmployeeTimeOff.EmployeeId = tblEmployee.EmployeeId", "LEFT OUTER JOIN tblStatus on tblEmployeeTimeOff.StatusId = tblStatus.StatusId", "LEFT OUTER JOIN tblProject on tblEmployeeTimeOff.ProjectId = tblProject.ProjectId", "LEFT OUTER JOIN tblTimeOffPolicy on tblEmployeeTimeOff.TimeOffPolicyId = tblTimeOffPolicy.TimeOffPolicyId"}
        Try
            If ddEmployee.SelectedValue = "00000000-0000-0000-0000-000000000000" Then
                objTable = objTimeOffs.GetEmployeeTimeOffDataTableForCSVExport(True, "", "", Convert.ToDateTime(txtStartDate.Text), Convert.ToDateTime(txtDueDate.Text), 0, Nothing, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, #1/1/1900#, "", "", "", "", "", "", "", "", DefaultColumns, Join)
            Else
                objTable = objTimeOffs.GetEmployeeTimeOffDataTableForCSVExport(True, "", "", Convert.ToDateTime(txtStartDate.Text), Convert.ToDateTime(txtDueDate.Text), 0, Nothing, "", ddEmployee.SelectedValue, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, #1/1/1900#, "", "", "", "", "", "", "", "", DefaultColumns, Join)
            End If
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        For i As Integer = 0 To objTable.Columns.Count - 1
            objStr.Append(objTable.Columns(i).ColumnName + ",")
        Next
        objStr = objStr.Remove(objStr.Length - 1, 1)
        objStr.Append(vbCr & vbLf)
        For j As Integer = 0 To objTable.Rows.Count - 1
            For k As Integer = 0 To objTable.Columns.Count - 1
                Dim Str As String = objTable.Rows(j)(k).ToString()
                Dim NeedsQuotes As Boolean = Str.Contains(Chr(34)) OrElse Str.Contains(",") OrElse Str.Contains(Environment.NewLine)
                If Str.Contains(Chr(34)) Then
                    Str = Str.Replace(Chr(34), Chr(34) & Chr(34))
                End If
                If NeedsQuotes Then
                    Str = String.Format("""{0}""", Str)
                End If

                objStr.Append(Str + ",")
            Next k
            objStr = objStr.Remove(objStr.Length - 1, 1)
            objStr.Append(vbCr & vbLf)
        Next j
        ' As in the other exports, End after Flush stops page processing, so nothing follows the
        ' last CSV line.
        Response.Output.Write(objStr.ToString())
        Response.Flush()
        Response.End()
    End Sub
End Class
