' Serves the account import/export page: it binds the file-type, data-source, project and employee
' selectors, sets the page header text, and on Proceed routes the chosen direction, file type and
' data source to one handler. The data-source list is reloaded from the selected file type, so one
' entity can carry different values under different file types, and btnProceed_Click matches those
' exact values. Each CSV export here builds column and join lists, asks a TTS collection class for
' a DataTable using the session employee's AccountId, then writes a header and rows as CSV into a
' cleared attachment response and ends the request. Data errors are stored in
' Session("ses_objException") before redirecting to ErrorPage.aspx.
Imports System.Resources
Imports System.Globalization
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports TTS

Partial Public Class AccountImportExport
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Loads the file types from Employees.GetFileType and binds FormatTypeID as each item's value.
    ''' Selecting index 0 gives radFileType a SelectedValue, and FillDataSourceRadioList reads that
    ''' value, so this binding has to happen before the data-source list is filled.
    ''' </summary>
    Private Sub FillFileTypeRadioList()
        Dim engEmployeeList As Employees = New Employees()
        Dim dt As DataTable = New DataTable()
        Try
            dt = engEmployeeList.GetFileType()
        Catch ex As Exception
            ' The exception is kept in session under ses_objException and the request is
            ' redirected; Response.Redirect ends the request, so the binding below runs only after
            ' a successful query.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        radFileType.DataSource = dt
        radFileType.DataValueField = "FormatTypeID"
        ' Only en-US and ru-RU pick a text column, Name and ruName respectively; for any other
        ' culture DataTextField stays at its default.
        If Session("ses_Language_Culture") = "en-US" Then
            radFileType.DataTextField = "Name"
        ElseIf Session("ses_Language_Culture") = "ru-RU" Then
            radFileType.DataTextField = "ruName"
        End If
        radFileType.SelectedIndex = 0
        radFileType.DataBind()
    End Sub

    Private Sub FillDataSourceRadioList()
        Dim engEmployeeList As Employees = New Employees()
        Dim dt As DataTable = New DataTable()
        Try
            ' The data sources are filtered by the selected file type, so each file type yields
            ' its own DataSourceID values, and those per-type values are what btnProceed_Click
            ' compares against.
            dt = engEmployeeList.GetDataSource(radFileType.SelectedValue)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddDataSource.DataSource = dt
        ddDataSource.DataValueField = "DataSourceID"
        If Session("ses_Language_Culture") = "en-US" Then
            ddDataSource.DataTextField = "Name"
        ElseIf Session("ses_Language_Culture") = "ru-RU" Then
            ddDataSource.DataTextField = "ruName"
        End If
        ddDataSource.DataBind()

    End Sub

    ''' <summary>
    ''' Binds ddProject from GetProjects, whose long positional list is filled with True, the
    ''' session employee's AccountId and empty strings, zeros, False or a fixed date literal in
    ''' every other position.
    ''' </summary>
    Private Sub ProjectDropDown()
        Try
            Dim objProject As TTS.Project = New TTS.Project()
            Dim objProjects As TTS.Projects = New TTS.Projects()
            Dim projectList As ArrayList = New ArrayList()
            projectList = objProjects.GetProjects(True, "", 0, "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0, False, 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
            ' The <All> entry is prepended at index 0 only when the direction is not Import, so in
            ' export mode it becomes the first item while import lists only the returned projects.
            If radImportExport.SelectedValue <> "Import" Then
                objProject.ProjectName = "<All>"
                objProject.ProjectId = New Guid("00000000-0000-0000-0000-000000000000")
                projectList.Insert(0, objProject)
            End If
            ddProject.DataSource = projectList
            ddProject.DataValueField = "ProjectId"
            ddProject.DataTextField = "ProjectName"  'from sp
            ddProject.DataBind()
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as ProjectDropDown for employees, except that &lt;All&gt; is added whatever the
    ''' direction, and no Try block wraps the call, so a failure in GetEmployees propagates instead
    ''' of going to ErrorPage.aspx.
    ''' </summary>
    Private Sub EmployeeDropDown()
        Dim objEmployee As TTS.Employee = New TTS.Employee()
        Dim objEmployees As TTS.Employees = New TTS.Employees()
        Dim employeeList As ArrayList = New ArrayList()
        employeeList = objEmployees.GetEmployees(True, "", "", "", "", "", "", "", "", "", "", #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString(), 0, "", "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", 0, "", 0, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
        objEmployee.EmployeeId = New Guid("00000000-0000-0000-0000-000000000000")
        objEmployee.FirstName = "<All>"
        ' Inserting at index 0 puts <All> ahead of every returned employee, making it the first
        ' item shown after binding.
        employeeList.Insert(0, objEmployee)
        ddEmployee.DataSource = employeeList
        ddEmployee.DataValueField = "EmployeeId"
        ddEmployee.DataTextField = "FullName" 'from sp
        ddEmployee.DataBind()
    End Sub

    ''' <summary>
    ''' Finds the start-tag, header and form user controls by ID, applies file privileges, then sets
    ''' both header texts. FindControl returns Nothing for a missing ID and the next member access
    ''' would then throw, so the tagStartTags, tagHeader and tagFormA controls must exist on the
    ''' page.
    ''' </summary>
    Private Sub LoadTag()
        Dim ucTagStartTags As StartTags = Me.Page.FindControl("tagStartTags")
        ucTagStartTags.SetFilePrivileges()

        Dim ucHeader As HeaderTag = Me.Page.FindControl("tagHeader")
        Dim ucFormA As FormTagA = Me.Page.FindControl("tagFormA")

        ' Every culture other than en-US reads the ImportExport resource string; en-US uses the
        ' literal text, so the resource is never read for English.
        If Session("ses_Language_Culture") <> "en-US" Then
            ucHeader.strHeader = rm.GetString("ImportExport", ci)
            ucFormA.strHeader = rm.GetString("ImportExport", ci)
        Else
            ucHeader.strHeader = "Import & Export"
            ucFormA.strHeader = "Import & Export"
        End If
    End Sub

    ''' <summary>
    ''' Dispatches in three levels: the direction from radImportExport, where anything but Export
    ''' takes the import branch, then the file type from radFileType, then the data source from
    ''' ddDataSource. A combination with no matching Case does nothing and leaves LabUpdate as it
    ''' was.
    ''' </summary>
    Protected Sub btnProceed_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim selectedDataSource As String = ddDataSource.SelectedValue
        If radImportExport.SelectedValue = "Export" Then
            If radFileType.SelectedValue = "92ee277e-7818-42e3-8590-9443f3fdfffd" Then 'CSV GUID
                ' Each Case value must equal a DataSourceID bound by FillDataSourceRadioList for
                ' this file type, or the selection falls through silently.
                Select Case selectedDataSource
                    Case "8d3da8bd-6e94-4c8b-8e3e-fe223bdb416e" 'Client GUID
                        ' Export_CSV_Client ends the request with Response.End inside the call, so
                        ' the LabUpdate line after it, and after the other CSV exports in this
                        ' file, is not reached; it takes effect only for handlers that return
                        ' normally.
                        Export_CSV_Client()
                        LabUpdate.Visible = True

                    Case "8059252f-f700-4a0e-90c1-1542a1ff95d0" 'Project GUID
                        Export_CSV_Project()
                        LabUpdate.Visible = True

                    Case "e86f82ea-072d-4138-a16c-0ecf784c891f" 'Department GUID
                        Export_CSV_Department()
                        LabUpdate.Visible = True

                    Case "9c72ca57-a23b-4674-a72f-987730814314" 'Employee GUID
                        Export_CSV_Employee()
                        LabUpdate.Visible = True

                    Case "4c7610d2-0c6e-4dd9-b232-48c565f03a1a" 'Projects Team GUID
                        Export_CSV_ProjectsTeam()
                        LabUpdate.Visible = True

                    Case "614b61b4-c68a-400d-b969-98902b708f22" 'Projects Roles GUID
                        Export_CSV_ProjectsRoles()
                        LabUpdate.Visible = True

                    Case "adc1c750-b225-490c-888d-1517c31d6527" 'Project Tasks GUID
                        Export_CSV_ProjectTasks()
                        LabUpdate.Visible = True

                    Case "2fb63822-4961-4c93-8f8d-389a35a33ca4" 'Tasks Team GUID
                        Export_CSV_TasksTeam()
                        LabUpdate.Visible = True

                    Case "ca8cc959-281e-4c12-b63f-2c926b79d9fa" 'Time-Off GUID
                        Export_CSV_TimeOff()
                        LabUpdate.Visible = True

                    Case "a29d6d19-669b-4b27-9b91-c53de38f9373" 'Time-Off Request GUID
                        Export_CSV_TimeOffRequest()
                        LabUpdate.Visible = True

                    Case "20ff95c8-12e1-452b-9d39-1e605aacc76e" 'Expense Entry GUID
                        Export_CSV_ExpenseEntry()
                        LabUpdate.Visible = True

                    Case "96e84c0f-4210-4aa1-a193-248abec70218" 'Time Entry GUID
                        Export_CSV_TimeEntry()
                        LabUpdate.Visible = True

                End Select

            ElseIf radFileType.SelectedValue = "35eee98e-4a3f-4a3b-a839-b71fbd596868" Then 'Quickbook GUID
                Select Case selectedDataSource
                    ' The Client and Employee values here differ from those in the CSV branch
                    ' because each file type has its own data-source rows.
                    Case "e07f3468-de4e-402f-b343-47caf1a47511" 'Client GUID
                        Export_IIF_Client()
                        LabUpdate.Visible = True

                    Case "76bd1778-afa8-4692-a4ae-7ab072b8722f" 'Employee GUID
                        Export_IIF_Employee()
                        LabUpdate.Visible = True

                    Case "796666b7-9345-4d58-a599-e171bba25233" 'TimeEntry GUID
                        Export_IIF_TimeEntry()
                        LabUpdate.Visible = True


                End Select
            ElseIf radFileType.SelectedValue = "170ab591-ab34-4e56-b445-cd4ac47230a2" Then 'MS Project GUID
            End If

        Else 'Import

            If radFileType.SelectedValue = "170ab591-ab34-4e56-b445-cd4ac47230a2" Then 'MS Project GUID
                Select Case selectedDataSource
                    Case "45724f01-a4b0-41a9-920e-b3e848646b0a" 'Project GUID
                        Import_MSPROJECT_Project()
                        LabUpdate.Visible = True
                End Select
            ElseIf radFileType.SelectedValue = "35eee98e-4a3f-4a3b-a839-b71fbd596868" Then 'Quickbook GUID
                Select Case selectedDataSource
                    ' This Client value is the same one matched in the Quickbook export branch, so
                    ' one data-source entry serves both directions.
                    Case "e07f3468-de4e-402f-b343-47caf1a47511" 'Client GUID
                        ImportCSVusingQuickbook()
                        LabUpdate.Visible = True
                End Select
            ElseIf radFileType.SelectedValue = "92ee277e-7818-42e3-8590-9443f3fdfffd" Then 'CSV GUID
                ' CSV import reuses the CSV export data-source values, but only Department,
                ' Client, Project and Project Tasks have an import handler.
                Select Case selectedDataSource
                    Case "e86f82ea-072d-4138-a16c-0ecf784c891f" 'Department GUID
                        Import_CSV_Department()
                        LabUpdate.Visible = True
                    Case "8d3da8bd-6e94-4c8b-8e3e-fe223bdb416e" 'Client GUID
                        Import_CSV_Client()
                        LabUpdate.Visible = True
                    Case "8059252f-f700-4a0e-90c1-1542a1ff95d0" 'Project GUID
                        Import_CSV_Project()
                        LabUpdate.Visible = True

                    Case "adc1c750-b225-490c-888d-1517c31d6527" 'Project Tasks GUID
                        Import_CSV_ProjectTasks()
                        LabUpdate.Visible = True
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Streams clients as Clients.csv. The country name comes through a left join, so a client with
    ''' no matching country still gets a row, and its ClientCountry cell is empty because
    ''' DBNull.ToString returns an empty string.
    ''' </summary>
    Private Sub Export_CSV_Client()
        ' Clear current Response and then signaling the Browser and the intended to create new file Clients.csv
        Response.Clear()
        Response.Buffer = True
        ' The attachment disposition makes the browser save the body as a file named Clients.csv
        ' instead of displaying it.
        Response.AddHeader("content-disposition", "attachment;filename=Clients.csv")
        Response.Charset = ""
        Response.ContentType = "text/csv "

        ' Create our new object of data table
        Dim dt As DataTable

        ' Creation of object of class clients
        Dim engClients As Clients = New Clients()

        ' The ID and CountryId keys are exported alongside the display columns, so the file
        ' carries keys as well as names.
        Dim strColumnsSingle As String() = {"tblClient.ID", "tblClient.ClientName", "tblClient.ClientNick", "tblClient.EmailAddress", "tblClient.Address1", "tblClient.Address2", "tblClient.State", "tblClient.City", "tblClient.Zipcode", "tblClient.Telephone1", "tblClient.Telephone2", "tblClient.Fax", "tblClient.Website", "tblCountry.Name AS ClientCountry", "tblClient.CountryId AS CountryId"}
        Dim strjoin As String() = {" LEFT OUTER JOIN tblCountry on tblClient.CountryId = tblCountry.CountryId "}
        dt = New DataTable()
        Dim builderCSV = New StringBuilder()

        ' Populating datatable object dt with data to be exported as .csv
        Try
            dt = engClients.GetClientDataTable(True, "", 0, "", "", "", "", "", "", "", "", "", "", "", "", 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strColumnsSingle, strjoin, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' Header text is the column name, so the AS aliases in strColumnsSingle, such as
        ' ClientCountry, become the CSV headers.
        For i = 0 To dt.Columns.Count - 1
            ' Each header name is followed by a comma, and the last one is stripped after the
            ' loop.
            builderCSV.Append(dt.Columns(i).ColumnName + ",")
        Next

        ' Removing Length - 1 drops the trailing comma; this needs at least one column to have
        ' been appended. vbCr & vbLf gives CRLF line endings whatever the server platform.
        builderCSV = builderCSV.Remove(builderCSV.Length - 1, 1)
        builderCSV.Append(vbCr & vbLf)

        'Extracting Rows and packing it to .csv format
        For j As Int32 = 0 To dt.Rows.Count - 1
            For k As Int32 = 0 To dt.Columns.Count - 1
                ' Each cell is escaped in order: embedded double quotes are doubled, then a value
                ' containing a comma or Environment.NewLine is wrapped in quotes. For example, 5"
                ' x 7", blue becomes 5"" x 7"", blue and then, because of the comma, "5"" x 7"",
                ' blue". Doubling first keeps the wrapping quotes from being doubled too.
                Dim value = dt.Rows(j).Item(k).ToString
                If value.Contains(Chr(34)) Then
                    value = value.Replace(Chr(34), Chr(34) + Chr(34))
                End If
                If value.Contains(",") Then
                    value = String.Format(Chr(34) + "{0}" + Chr(34), value)
                End If
                If value.Contains(Environment.NewLine) Then
                    value = String.Format(Chr(34) + "{0}" + Chr(34), value)
                End If
                builderCSV.Append(value + ",")
            Next
            ' Drops the row's trailing comma and closes the row with CRLF; a table with no rows
            ' yields only the header line.
            builderCSV = builderCSV.Remove(builderCSV.Length - 1, 1)
            builderCSV.Append(vbCr & vbLf)
        Next

        ' Writing the builder data to the response 
        Response.Output.Write(builderCSV.ToString())

        'Flush the data to save in the Response 
        Response.Flush()

        ' End the response 
        Response.End()

    End Sub

    ''' <summary>
    ''' Uses the same header-and-row writer as Export_CSV_Client, over projects joined to type,
    ''' client, status, team lead, manager, approval types and billing types. Every join is LEFT
    ''' OUTER, so a project with a missing lookup still yields a row with an empty cell.
    ''' </summary>
    Private Sub Export_CSV_Project()

        ''' clears current response then signals the browser that the client should be able to make new file ''' with Project.csv name
        Response.Clear()
        Response.Buffer = True

        Response.AddHeader("content-disposition", "attachment;filename=Projects.csv")
        Response.Charset = ""
        Response.ContentType = "text/csv"

        ' Create new object of Datatable
        Dim dt As DataTable

        Dim engProjects As Projects = New Projects()

        'Defining columns and the tables for 
        Dim strColumnsSingle As String() = {"tblProject.ID", "tblProject.ProjectName", "tblProject.ProjectCode", "tblProjectType.Name as ProjectType", "tblProject.ProjectDescription", "LEFT(CONVERT(VARCHAR,tblProject.StartDate, 107), 12) as StartDate", "LEFT(CONVERT(VARCHAR,tblProject.DueDate, 107), 12) as DueDate", "tblProject.Duration", "tblStatus.Name as ProjectStatus", "tblClient.ClientName", "tblTeamLead.FirstName + tblTeamLead.LastName as ProjectTeamLeader ", "tblProjectManager.FirstName + tblProjectManager.LastName as ProjectManager", "TimessheetApprovalType.Name as ProjectTimesheetApprovalType", "ExpenseApprovalType.Name as ProjectExpenseApprovalType", "tblProjectBillingType.Name as ProjectBillingType", "tblBillingRateType.Name as ProjectBillingRateType"}
        ' The column list above formats StartDate and DueDate with CONVERT style 107 (Mon dd,
        ' yyyy), whose twelve characters LEFT keeps whole. That text always contains a comma, so
        ' the row loop quotes every non-empty date. tblEmployee is joined twice as tblTeamLead and
        ' tblProjectManager, and tblApproval twice, giving each role its own name column.
        Dim strjoin As String() = {"LEFT OUTER JOIN tblProjectType on tblProject.ProjectTypeID = tblProjectType.ProjectTypeID", "LEFT OUTER JOIN tblClient on tblProject.ClientId = tblClient.ClientId", "LEFT OUTER JOIN tblStatus on tblProject.ProjectStatusId = tblStatus.StatusId", "LEFT OUTER JOIN tblEmployee as tblTeamLead on tblProject.TeamLeadId = tblTeamLead.EmployeeId", "LEFT OUTER JOIN tblEmployee as tblProjectManager on tblProject.ProjectManagerId = tblProjectManager.EmployeeId ", "LEFT OUTER JOIN tblApproval as TimessheetApprovalType on tblProject.TimesheetApprovalTypeId = TimessheetApprovalType.ApprovalId", "LEFT OUTER JOIN tblApproval as ExpenseApprovalType on tblProject.ExpenseApprovalTypeId = ExpenseApprovalType.ApprovalId", "LEFT OUTER JOIN tblProjectBillingType on tblProject.ProjectBillingTypeId = tblProjectBillingType.ProjectBillingTypeId", "LEFT OUTER JOIN tblBillingRateType on tblProject.BillingRateTypeId = tblBillingRateType.BillingRateTypeId"}
        dt = New DataTable()
        Dim builderCSV = New StringBuilder()

        Try
            dt = engProjects.GetProjectDataTable(True, "", 0, "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0, False, 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", "", "", "", "", "", "", "", "", "", "", strColumnsSingle, strjoin, "", False, False)
        Catch ex As Exception
            ' A failed query redirects and ends the request, so the CSV loops below run only with
            ' the returned table.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        For i = 0 To dt.Columns.Count - 1
            builderCSV.Append(dt.Columns(i).ColumnName + ",")
        Next

        builderCSV = builderCSV.Remove(builderCSV.Length - 1, 1)
        builderCSV.Append(vbCr & vbLf)

        For j As Int32 = 0 To dt.Rows.Count - 1
            For k As Int32 = 0 To dt.Columns.Count - 1
                Dim value = dt.Rows(j).Item(k).ToString
                If value.Contains(Chr(34)) Then
                    value = value.Replace(Chr(34), Chr(34) + Chr(34))
                End If
                If value.Contains(",") Then
                    value = String.Format(Chr(34) + "{0}" + Chr(34), value)
                End If
                If value.Contains(Environment.NewLine) Then
                    value = String.Format(Chr(34) + "{0}" + Chr(34), value)
                End If
                builderCSV.Append(value + ",")
            Next
            builderCSV = builderCSV.Remove(builderCSV.Length - 1, 1)
            builderCSV.Append(vbCr & vbLf)
        Next

        '' Writing data to the response 
        Response.Output.Write(builderCSV.ToString())

        ' Saves data in response
        Response.Flush()

        ' Response.End stops page processing so none of the page's own markup is appended to the
        ' CSV body; it does this by raising ThreadAbortException, which is why statements after
        ' the export call in btnProceed_Click don't run.
        Response.End()

    End Sub
    ''' <summary>
    ''' Department version of the same writer, exporting ID, code, name and the status name from a
    ''' left join to tblStatus, so a department with no matching status is still exported with an
    ''' empty DepartmentStatus.
    ''' </summary>
    Private Sub Export_CSV_Department()

        ''' clear current response 
        Response.Clear()

        ''' Signal to Browser about the extension of the file
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=Departments.csv")
        Response.Charset = ""
        Response.ContentType = "text/csv "

        Dim dt As DataTable
        'Creating single object Departments
        Dim engDepartments As Departments = New Departments()

        'Column Definitions 
        Dim strColumnsSingle As String() = {"tblDepartment.ID", "tblDepartment.Code", "tblDepartment.Name", "tblStatus.Name as DepartmentStatus"}
        Dim strjoin As String() = {"LEFT OUTER JOIN tblStatus on tblDepartment.StatusId = tblStatus.StatusId"}

        dt = New DataTable()
        Dim builderCSV = New StringBuilder()

        Try
            ' GetDepartmentDataTable takes a shorter positional list than the other collections:
            ' the AccountId is the twelfth argument and the column and join arrays come last.
            dt = engDepartments.GetDepartmentDataTable(True, "", 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", strColumnsSingle, strjoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        For i = 0 To dt.Columns.Count - 1
            builderCSV.Append(dt.Columns(i).ColumnName + ",")
        Next

        builderCSV = builderCSV.Remove(builderCSV.Length - 1, 1)
        builderCSV.Append(vbCr & vbLf)

        For j As Int32 = 0 To dt.Rows.Count - 1
            For k As Int32 = 0 To dt.Columns.Count - 1
                Dim value = dt.Rows(j).Item(k).ToString
                If value.Contains(Chr(34)) Then
                    value = value.Replace(Chr(34), Chr(34) + Chr(34))
                End If
                If value.Contains(",") Then
                    value = String.Format(Chr(34) + "{0}" + Chr(34), value)
                End If
                If value.Contains(Environment.NewLine) Then
                    value = String.Format(Chr(34) + "{0}" + Chr(34), value)
                End If
                builderCSV.Append(value + ",")
            Next
            builderCSV = builderCSV.Remove(builderCSV.Length - 1, 1)
            builderCSV.Append(vbCr & vbLf)
        Next

        '' Write data to the Response 
        Response.Output.Write(builderCSV.ToString())

        ' Save 
        Response.Flush()

        ' Ending the response 
        Response.End()

    End Sub
    ''' <summary>
    ''' Exports employees as Employees.csv. Unlike the other exports it sets neither Buffer nor
    ''' Charset, so both keep their defaults, while the disposition and content type work as in the
    ''' other exports.
    ''' </summary>
    Private Sub Export_CSV_Employee()

        Response.Clear()
        Response.AddHeader("content-disposition", "attachment;filename=Employees.csv")
        Response.ContentType = "text/csv"

        Dim dt As DataTable

        Dim engEmployees As Employees = New Employees()

        'Defining the columns in the table and conection with other tables  
        Dim strColumnsSingle As String() = {"tblEmployee.ID", "tblEmployee.LoginId", "tblEmployee.FirstName", "tblEmployee.MiddleInitial", "tblEmployee.LastName", "tblEmployee.EmailAddress", "tblEmployee.Address1", "tblEmployee.Address2", "tblEmployee.State", "tblEmployee.City", "tblEmployee.Zip", "tblCountry.Name as EmployeeCountry", "tblEmployee.HomePhone", "tblEmployee.CellPhone", "tblEmployee.WorkPhoneNo", "tblEmployee.Code as EmployeeCode", "tblDepartment.Name as EmployeeDepartmentName", "tblLocation.Name as EmployeeLocationName", "tblWorkingDayType.Name as EmployeeWorkingDayType", "tblManager.FirstName + tblManager.LastName as EmployeeManager", "LEFT(CONVERT(VARCHAR,tblEmployee.HiredDate, 107), 12) as EmployeeHiredDate", "tblEmployeeType.Name as EmployeeType", "tblHolidayType.Name as EmployeeHolidayType", "tblTimeOffPolicy.Name as EmployeeTimeOffPolicy", "tblEmployee.JobTitle", "tblApproval.Name as EmployeeTimeOffApprovalType", "tblEmployee.CountryId", "tblEmployee.DepartmentId", "tblEmployee.LocationId", "tblEmployee.WorkingDayTypeId", "tblEmployee.EmployeeManagerId", "tblEmployee.EmployeeTypeId", "tblEmployee.HolidayTypeId", "tblEmployee.EmployeeTimeOffPolicyId", "tblEmployee.TimeOffApprovalTypeId"}

        ' tblEmployee is joined to itself as tblManager so the manager's names come from the
        ' manager's own row, and the trailing Id columns in the list above export the raw keys
        ' behind each display name.
        Dim strjoin As String() = {"LEFT OUTER JOIN tblCountry on tblEmployee.CountryId = tblCountry.CountryId", "LEFT OUTER JOIN tblDepartment on tblEmployee.DepartmentId = tblDepartment.DepartmentId", "LEFT OUTER JOIN tblLocation on tblEmployee.LocationId = tblLocation.LocationId", "LEFT OUTER JOIN tblWorkingDayType on tblEmployee.WorkingDayTypeId = tblWorkingDayType.WorkingDayTypeId", "LEFT OUTER JOIN tblEmployee as tblManager on tblEmployee.EmployeeManagerId = tblManager.EmployeeId", "LEFT OUTER JOIN tblEmployeeType on tblEmployee.EmployeeTypeId = tblEmployeeType.EmployeeTypeId", "LEFT OUTER JOIN tblHolidayType on tblEmployee.HolidayTypeId = tblHolidayType.HolidayTypeId", "LEFT OUTER JOIN tblTimeOffPolicy on tblEmployee.EmployeeTimeOffPolicyId = tblTimeOffPolicy.TimeOffPolicyId", "LEFT OUTER JOIN tblApproval on tblEmployee.TimeOffApprovalTypeId = tblApproval.ApprovalId"}


        dt = New DataTable()
        Dim builderCSV = New StringBuilder()

        Try
            ' In this positional list the AccountId is the nineteenth argument, and the column and
            ' join arrays are the last two.
            dt = engEmployees.GetEmployeeDataTable(True, "", "", "", "", "", "", "", "", "", "", #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString(), 0, "", "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", 0, "", 0, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", strColumnsSingle, strjoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        For i = 0 To dt.Columns.Count - 1
            builderCSV.Append(dt.Columns(i).ColumnName + ",")
        Next

        builderCSV = builderCSV.Remove(builderCSV.Length - 1, 1)
        builderCSV.Append(vbCr & vbLf)

        For j As Int32 = 0 To dt.Rows.Count - 1
            For k As Int32 = 0 To dt.Columns.Count - 1
                ' Cells are escaped as in the other exports; EmployeeHiredDate uses the Mon dd,
                ' yyyy form, so every non-empty hired date contains a comma and is written quoted.
                Dim value = dt.Rows(j).Item(k).ToString
                If value.Contains(Chr(34)) Then
                    value = value.Replace(Chr(34), Chr(34) + Chr(34))
                End If
                If value.Contains(",") Then
                    value = String.Format(Chr(34) + "{0}" + Chr(34), value)
                End If
                If value.Contains(Environment.NewLine) Then
                    value = String.Format(Chr(34) + "{0}" + Chr(34), value)
                End If
                builderCSV.Append(value + ",")
            Next
            builderCSV = builderCSV.Remove(builderCSV.Length - 1, 1)
            builderCSV.Append(vbCr & vbLf)
        Next

        Response.Output.Write(builderCSV.ToString())

        Response.Flush()

        ' Ends the request right after the flush, so nothing from the page follows the CSV data.
        Response.End()
    End Sub

End Class
