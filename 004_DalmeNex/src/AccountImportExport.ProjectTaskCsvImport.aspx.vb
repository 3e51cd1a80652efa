' Imports CSV uploads from FileUpload2 as projects or as tasks of the selected project, all for
' the account of the employee held in Session("ses_objEmployee"). Each import saves the upload
' under a random name in the AppSettings FolderPath folder and reads it with a CsvReader that uses
' the first record as the header row. Each column is mapped by its header name onto one new entity
' per row, and lookup names are turned into ids through DataTable queries. Only rows with a name
' are saved, and a Finally block deletes the saved file. getColumns reads the header line of the
' file named by the shared FileName field, so it depends on an import having set that field to a
' path that still exists.
Imports System
Imports System.IO
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Net.UdpClient
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.Text.Encoding
Imports System.Math
Imports System.Guid
Imports iTextSharp
Imports LumenWorks.Framework.IO.Csv
Imports System.Configuration
Imports TTS

Partial Public Class AccountImportExport
    Inherits System.Web.UI.Page
    'To import Project
    Private Sub Import_CSV_Project()
        ' When no file was posted, the method does nothing and reports nothing.
        If FileUpload2.HasFile Then
            Dim Extension As String
            Dim FileSavePath As String
            Dim dtProjectType As New Data.DataTable
            Dim objProjectTypes As New ProjectTypes
            Dim dtStatus As New Data.DataTable
            Dim objStatuss As New Statuss
            ' The "N" format gives 32 hex digits with no dashes, so the stored file never reuses
            ' the name the client sent.
            FileName = Guid.NewGuid().ToString("N") & ".csv"
            Extension = Path.GetExtension(FileUpload2.PostedFile.FileName)
            ' FolderPath is joined directly to the file name, so it must end with a separator:
            ' "~/Uploads/" gives "~/Uploads/<guid>.csv", and MapPath turns that into a physical
            ' path.
            Dim FolderPath As String = System.Configuration.ConfigurationManager.AppSettings("FolderPath")
            FileSavePath = Server.MapPath(FolderPath + FileName)
            FileUpload2.SaveAs(FileSavePath)
            ' From here FileName holds the full saved path, which is what the CsvReader below opens;
            ' the file itself is deleted when this import finishes.
            FileName = FileSavePath
            Dim FieldCount As Integer
            Dim Headers As String()
            Try
            ' The True argument marks the first record as headers, so ReadNextRecord starts at the
            ' first data row.
            Using reader As New CsvReader(New StreamReader(FileName), True)
                FieldCount = reader.FieldCount
                ' Headers is indexed by column position, so columns may come in any order, and a
                ' column whose header matches no Case below is ignored.
                Headers = reader.GetFieldHeaders()
                'Read Next Record
                While reader.ReadNextRecord()
                    Dim objProject As New TTS.Project
                    ' Session("ses_objEmployee") is used late-bound, so a missing or expired
                    ' session fails here, on the first data row.
                    objProject.AccountId = Session("ses_objEmployee").AccountId
                    objProject.CreatedById = Session("ses_objEmployee").EmployeeId
                    ' FindSystemTimeZoneById throws for an unknown id, which ends the import; the
                    ' Finally block still deletes the file.
                    objProject.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    objProject.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    ' The new ID is one more than IDCheck returns for the account, and it is
                    ' worked out again for every row after the previous Save. If IDCheck returns
                    ' 41, this row gets 42.
                    objProject.ID = objProjects.IDCheck(Session("ses_objEmployee").AccountId.ToString()) + 1
                    objProject.StatusId = Guid.Parse("ac0122d5-3eb2-4d37-adc4-ec6210805968") ''Active
                    ' A property whose column is absent from the file keeps the default it had
                    ' when the object was created.
                    For Col = 0 To FieldCount - 1
                        Dim Field As String = Headers(Col)
                        Select Case Field
                            Case "ProjectName"
                                ' In VB an empty string equals vbNullString, so both an empty cell
                                ' and Nothing become "". IIf evaluates both branches and returns
                                ' an Object, which is converted when assigned.
                                objProject.ProjectName = IIf(reader(Col) = vbNullString, "", reader(Col))
                            Case "ProjectCode"
                                objProject.ProjectCode = IIf(reader(Col) = vbNullString, "", reader(Col))
                            Case "ProjectType"
                                ' Only Nothing skips the lookup here; an empty string is still
                                ' passed to GetProjectTypeDataTable.
                                If Not reader(Col) Is Nothing Then
                                    'convert the project type value to project type id
                                    dtProjectType = objProjectTypes.GetProjectTypeDataTable(True, "", 0, reader(Col), "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", Nothing, Nothing)
                                End If
                                ' The first row returned supplies the id; with no rows, a fixed
                                ' default Guid is assigned.
                                objProject.ProjectTypeId = IIf(dtProjectType.Rows.Count > 0, dtProjectType.Rows(0).Item("ProjectTypeId"), System.Guid.Parse("00000000-0000-0000-0000-000000000000"))
                            Case "ProjectDescription"
                                objProject.ProjectDescription = IIf(reader(Col) = vbNullString, "", reader(Col))
                            Case "StartDate"
                                ' DateTime.Parse follows the current thread culture, and text it
                                ' cannot parse throws and ends the import. Rows saved before that
                                ' point stay saved, and an empty cell gives #1/1/1900#.
                                objProject.StartDate = If(reader(Col) = vbNullString, #1/1/1900#, DateTime.Parse(reader(Col).ToString))
                            Case "DueDate"
                                objProject.DueDate = If(reader(Col) = vbNullString, #1/1/1900#, DateTime.Parse(reader(Col).ToString))
                            Case "Duration"
                                ' CInt rounds fractional text to even, so "2.5" gives 2 and "3.5"
                                ' gives 4; non-numeric text throws InvalidCastException.
                                objProject.Duration = If(reader(Col) = vbNullString, 0, CInt(reader(Col)))
                            Case "ProjectStatus"
                                ' When the cell is empty the lookup is skipped and dtStatus is left
                                ' empty, so the fixed id below is used.
                                dtStatus = New Data.DataTable
                                If reader(Col) <> vbNullString Then
                                    'convert the status of project to its id
                                    dtStatus = objStatuss.GetStatusDataTable(True, "", reader(Col), "", "", True, Nothing, Nothing, "")
                                End If
                                ' When the status name matches several rows, only the first row's
                                ' StatusId is used.
                                objProject.ProjectStatusId = IIf(dtStatus.Rows.Count > 0, dtStatus.Rows(0).Item("StatusId"), System.Guid.Parse("9f1e3063-104b-4e53-b868-5f14445df439"))
                        End Select
                    Next
                    ' Because VB compares Nothing and "" as equal, rows with an empty ProjectName
                    ' or no ProjectName column are skipped silently.
                    If objProject.ProjectName <> "" Then
                        objProjects.Save(objProject, True, True)
                    End If
                End While
            End Using
            Finally
            ' This runs whether or not the loop ends with an exception. It must come after the Using
            ' block so the reader has released the file.
            If System.IO.File.Exists(FileSavePath) Then
                ' Files are saved under a new random name on each import, so every run deletes
                ' only the file it saved.
                System.IO.File.Delete(FileSavePath)
            End If
            End Try
        End If 'End file check
    End Sub
    'to import project task
    Private Sub Import_CSV_ProjectTasks()
        ' Tasks follow the same save, read and delete flow as projects, but every row is attached
        ' to the project chosen in ddProject.
        If FileUpload2.HasFile Then
            Dim Extension As String
            Dim FileSavePath As String
            Dim dtStatus As New Data.DataTable
            Dim objStatuss As New Statuss
            Dim dtPriority As New Data.DataTable
            Dim objPrioritys As New Prioritys
            Dim dtTaskType As New Data.DataTable
            Dim objTaskTypes As New TaskTypes
            Dim dtParentTasks As New Data.DataTable
            FileName = Guid.NewGuid().ToString("N") & ".csv"
            Extension = Path.GetExtension(FileUpload2.PostedFile.FileName)
            Dim FolderPath As String = System.Configuration.ConfigurationManager.AppSettings("FolderPath")
            FileSavePath = Server.MapPath(FolderPath + FileName)
            FileUpload2.SaveAs(FileSavePath)
            FileName = FileSavePath
            Dim FieldCount As Integer
            Dim Headers As String()
            Try
            Using reader As New CsvReader(New StreamReader(FileName), True)
                FieldCount = reader.FieldCount
                Headers = reader.GetFieldHeaders()
                'Read Next Record
                While reader.ReadNextRecord()
                    Dim objTask As New TTS.Task
                    objTask.AccountId = Session("ses_objEmployee").AccountId
                    objTask.CreatedById = Session("ses_objEmployee").EmployeeId
                    objTask.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    objTask.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    ' As with projects, the ID is recalculated from IDCheck for every row, one
                    ' above the value it returns.
                    objTask.ID = objTasks.IDCheck(Session("ses_objEmployee").AccountId.ToString()) + 1
                    objTask.StatusId = System.Guid.Parse("ac0122d5-3eb2-4d37-adc4-ec6210805968") ''Active
                    ' Guid.Parse throws when the dropdown value is not a GUID, so the first row
                    ' fails and no task is saved.
                    objTask.ProjectId = Guid.Parse(ddProject.SelectedValue.ToString)
                    For Col = 0 To FieldCount - 1
                        Dim Field As String = Headers(Col)
                        Select Case Field
                            Case "TaskName"
                                objTask.TaskName = IIf(reader(Col) = vbNullString, "", reader(Col))
                            Case "TaskDescription"
                                objTask.TaskDesciption = IIf(reader(Col) = vbNullString, "", reader(Col))
                            Case "Duration"
                                objTask.Duration = If(reader(Col) = vbNullString, 0, CInt(reader(Col)))
                            Case "CompletedPercentage"
                                ' CByte accepts 0 to 255, so "300" throws OverflowException; an
                                ' empty cell gives 1, not 0.
                                objTask.CompletedPersentage = If(reader(Col) = vbNullString, CByte(1), CByte(reader(Col)))
                            Case "Completed"
                                ' CBool on text accepts "True" and "False" and also numeric text,
                                ' so "1" gives True and "0" gives False.
                                objTask.Completed = If(reader(Col) = vbNullString, False, CBool(reader(Col)))
                            Case "ParentTask"
                                objTask.ParentTask = If(reader(Col) = vbNullString, False, CBool(reader(Col)))
                            Case "AllEmployeeTask"
                                objTask.AllEmployeeTask = If(reader(Col) = vbNullString, False, CBool(reader(Col)))
                            Case "TaskStatus"
                                dtStatus = New Data.DataTable
                                If reader(Col) <> vbNullString Then
                                    'convert the status of task to its id
                                    dtStatus = objStatuss.GetStatusDataTable(True, "", reader(Col), "", "", True, Nothing, Nothing, "")
                                End If
                                ' An empty cell or an unknown status name leaves TaskStatusId at
                                ' the fixed fallback id.
                                objTask.TaskStatusId = IIf(dtStatus.Rows.Count > 0, dtStatus.Rows(0).Item("StatusId"), System.Guid.Parse("9f1e3063-104b-4e53-b868-5f14445df439"))
                            Case "Priority"
                                dtPriority = New Data.DataTable
                                If reader(Col) <> vbNullString Then
                                    'convert the priority name to its id
                                    dtPriority = objPrioritys.GetPriorityDataTable(True, "", 0, reader(Col), 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", Nothing, Nothing)
                                End If
                                ' An empty or unmatched priority leaves PriorityId at a fixed
                                ' default Guid.
                                objTask.PriorityId = IIf(dtPriority.Rows.Count > 0, dtPriority.Rows(0).Item("PriorityId"), System.Guid.Parse("00000000-0000-0000-0000-000000000000"))
                            Case "TaskType"
                                dtTaskType = New Data.DataTable
                                If reader(Col) <> vbNullString Then
                                    'convert tasktype name to its id
                                    dtTaskType = objTaskTypes.GetTaskTypeDataTable(True, "", 0, reader(Col), "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", Nothing, Nothing)
                                End If
                                ' An empty or unmatched task type leaves TaskTypeId at a fixed
                                ' default Guid.
                                objTask.TaskTypeId = IIf(dtTaskType.Rows.Count > 0, dtTaskType.Rows(0).Item("TaskTypeId"), System.Guid.Parse("00000000-0000-0000-0000-000000000000"))
                            Case "EstimatedTime"
                                objTask.EstimatedTime = If(reader(Col) = vbNullString, 0, CInt(reader(Col)))
                            Case "EstimatedCost"
                                objTask.EstimatedCost = If(reader(Col) = vbNullString, 0, CInt(reader(Col)))
                            Case "TaskCode"
                                ' The code is passed through CInt before being stored as text, so
                                ' "007" becomes "7" and non-numeric codes throw.
                                objTask.TaskCode = If(reader(Col) = vbNullString, "", CInt(reader(Col)).ToString)
                            Case "AllProjectTask"
                                objTask.AllProjectTask = If(reader(Col) = vbNullString, False, CBool(reader(Col)))
                            Case "Billable"
                                objTask.Billable = If(reader(Col) = vbNullString, False, CBool(reader(Col)))
                            Case "TaskStartDate"
                                ' The billing rate start date copies the task start date, and the
                                ' history row written after Save reads it. Without a TaskStartDate
                                ' column, BillingRateStartDate keeps its default value.
                                objTask.StartDate = If(reader(Col) = vbNullString, #1/1/1900#, System.Convert.ToDateTime(reader(Col).ToString))
                                objTask.BillingRateStartDate = objTask.StartDate
                                objTask.EmployeeRate = 0.0
                            Case "TaskDueDate"
                                ' The billing rate end date follows the due date in the same way,
                                ' with an empty cell giving #1/1/1900#.
                                objTask.DueDate = If(reader(Col) = vbNullString, #1/1/1900#, System.Convert.ToDateTime(reader(Col).ToString))
                                objTask.BillingRateEndDate = objTask.DueDate
                                objTask.BillingRate = 0.0
                            Case "ParentTaskName"
                                dtParentTasks = New Data.DataTable
                                ' The parent is looked up by name among tasks of the selected
                                ' project, because ddProject.SelectedValue is passed with the
                                ' name.
                                If reader(Col) <> vbNullString Then
                                    'convert the project parent name to its id
                                    dtParentTasks = objTasks.GetTaskDataTable(True, "", 0, ddProject.SelectedValue, "", "", "", reader(Col), "", "", 0, 0, #1/1/1900#, #1/1/1900#, "", "", False, False, False, False, False, 0, 0.0, 0, "", "", 0.0, "", 0.0, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", "", "", Nothing, Nothing, "", "")
                                End If
                                ' If the cell is empty or a name finds no match, ParentTaskId is
                                ' left unset.
                                If dtParentTasks.Rows.Count > 0 Then
                                    ' When several tasks share the parent name, the first row's
                                    ' TaskId is used.
                                    objTask.ParentTaskId = dtParentTasks.Rows(0).Item("TaskId")
                                End If
                        End Select
                    Next
                    If objTask.TaskName <> "" Then
                        ' objTask is replaced by the value Save returns, so the TaskId read for
                        ' the history row comes from the saved task.
                        objTask = objTasks.Save(objTask, True, True)
                        ' Each saved task gets one billing rate history row with zero rates,
                        ' covering the task's billing start and end dates.
                        Dim objTaskBillingRateHistory As New TTS.TaskBillingRateHistory
                        objTaskBillingRateHistory.AccountId = Session("ses_objEmployee").AccountId
                        objTaskBillingRateHistory.CreatedById = Session("ses_objEmployee").EmployeeId
                        objTaskBillingRateHistory.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        objTaskBillingRateHistory.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        objTaskBillingRateHistory.StatusId = System.Guid.Parse("ac0122d5-3eb2-4d37-adc4-ec6210805968") ''Active
                        objTaskBillingRateHistory.BillingRate = 0.0
                        objTaskBillingRateHistory.EmployeeRate = 0.0
                        ' EnadDate is the property name as declared on TaskBillingRateHistory.
                        objTaskBillingRateHistory.EnadDate = objTask.BillingRateEndDate
                        objTaskBillingRateHistory.StartDate = objTask.BillingRateStartDate
                        objTaskBillingRateHistory.TaskId = objTask.TaskId
                        ' The history row is saved only after its task, because it needs the
                        ' TaskId that the task's Save returned.
                        objTaskBillingHistorys.Save(objTaskBillingRateHistory, True, True)
                    End If
                End While
            End Using
            Finally
            ' The file is removed whether the rows all succeed or a conversion error stops the
            ' import.
            If System.IO.File.Exists(FileSavePath) Then
                System.IO.File.Delete(FileSavePath)
            End If
            End Try
        End If 'End file check
    End Sub
    'Method to define header row for grid or dataviewer
    Public Function getColumns(ByVal ColumnNames As Boolean) As String()
        ' FileName must point to an existing file. Any failure, such as a missing file or an empty
        ' one where ReadLine returns Nothing, is swallowed, and the function returns Nothing.
        Try
            Dim reader As StreamReader = New StreamReader(FileName)
            Dim line As String = reader.ReadLine()
            reader.Close()
            Dim columns() As String
            ' This is a plain comma split that ignores CSV quoting, so a header cell holding a
            ' quoted comma becomes two names.
            columns = line.Split(",")
            If ColumnNames = True Then
                Return columns
            Else
                ' When ColumnNames is False, generated names replace the real ones, one per
                ' column: three columns give "column1", "column2" and "column3".
                Dim cntr As Integer = 1
                Dim i As Integer = 0

                ' In VB the array's upper bound is Count - 1, so it holds exactly Count elements.
                Dim newcolumns(columns.Count - 1) As String

                For Each s As String In columns

                    newcolumns(i) = "column" & cntr
                    cntr = cntr + 1
                    i = i + 1
                Next

                Return newcolumns
            End If

        Catch ex As Exception

        End Try

        ' This is reached only when an exception was caught, because both branches above return.
        Return Nothing
    End Function
End Class
