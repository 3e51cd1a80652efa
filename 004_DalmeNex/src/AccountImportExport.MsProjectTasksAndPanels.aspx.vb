' Imports MS Project task trees into account tasks with billing history, builds new project codes,
' writes an MPX export, and sets which of the page's import/export panels are shown.
' ImportChildTasks walks an MPXJ task hierarchy depth-first. For each task it saves the task
' through objTasks and a matching billing-rate record through objTaskBillingHistorys, and only
' then descends, so a saved parent's TaskId is ready for its children. It reads the current
' employee from the ses_objEmployee session entry and uses the page fields objProjectforMS and
' objProjectMilestone, which must be set before it runs. The three selection handlers all end in
' HandlingUpdatePanels, which works out panel visibility from the direction, file type and data
' source selections.
Imports System.Threading

''' <summary>
''' Manage Import and Export
''' </summary>
Partial Public Class AccountImportExport
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Creates one TTS.Task for each element of CHILD under ParentTask. ParentTask must already be
    ''' saved, because its TaskId becomes each child's ParentTaskId. Each element is cast to an MPXJ
    ''' task, so the array must hold only those. An empty array does nothing.
    ''' </summary>
    Public Sub ImportChildTasks(ByVal CHILD() As Object, ByVal ParentTask As TTS.Task)
        ' Declared outside the loop, so a child whose duration unit is not "w", "d", "h" or "m"
        ' keeps the previous sibling's Duration, or 0 for the first child.
        Dim Duration As Double = 0
        For co As Integer = 0 To CHILD.Length - 1
            Dim objPlanTask As net.sf.mpxj.Task = CHILD(co)

            Dim taskname As String = objPlanTask.getName()
            Dim objDuration = objPlanTask.getDuration()


            ' Converts the MPXJ duration to hours using an 8-hour day and a 5-day week. For
            ' example, 2 d gives 16, 1.5 w gives 60 and 90 m gives 1.5, while an hour value passes
            ' through unchanged.
            If objDuration.getUnits.getName = "d" Then
                Duration = (objDuration.getDuration() * 8)
            ElseIf objDuration.getUnits.getName = "h" Then
                Duration = objDuration.getDuration()
            ElseIf objDuration.getUnits.getName = "w" Then
                Duration = (objDuration.getDuration() * 5 * 8)
            ElseIf objDuration.getUnits.getName = "m" Then
                Duration = (objDuration.getDuration() / 60)
            End If
            ' Each date is turned into the Java side's locale text, parsed back by Date.Parse
            ' under the server's culture, and cut to a short date with no time. Both cultures must
            ' agree on the format, or Parse throws.
            Dim start As String = Date.Parse(objPlanTask.getStart().toLocaleString).ToShortDateString
            Dim finish As String = Date.Parse(objPlanTask.getFinish().toLocaleString).ToShortDateString


            Dim Complete As Double = Double.Parse(objPlanTask.getPercentageComplete().doubleValue())


            Dim childTasks() = objPlanTask.getChildTasks().toArray()


            ' A task with children is saved as a parent and then recursed into, while a leaf is
            ' saved the same way without recursion. The two branches differ only in the ParentTask
            ' flag and the recursive call, so a change to one needs the same change in the other.
            If childTasks.Length > 0 Then

                Dim objsubTask As New TTS.Task
                ' Account, creator and time zone all come from the ses_objEmployee session object.
                ' CreationDate and StatusChangeDate are Now converted into that employee's time
                ' zone.
                objsubTask.AccountId = Session("ses_objEmployee").AccountId
                objsubTask.CreatedById = Session("ses_objEmployee").EmployeeId
                objsubTask.CreationDate = TimeZoneInfo.ConvertTime(Now(), System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                ' Every imported task gets the same fixed status GUIDs, and StatusId matches the
                ' value the billing record receives below.
                objsubTask.TaskStatusId = Guid.Parse("cdbaef2c-88c1-4690-b4ea-4188ddddca29")
                objsubTask.StatusId = Guid.Parse("ac0122d5-3eb2-4d37-adc4-ec6210805968")
                objsubTask.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objsubTask.DueDate = finish
                objsubTask.Duration = Duration
                objsubTask.ParentTask = True
                objsubTask.ParentTaskId = ParentTask.TaskId
                objsubTask.ProjectId = objProjectforMS.ProjectId
                objsubTask.StartDate = start
                objsubTask.TaskName = taskname
                ' The ID is IDCheck's result for this account and project plus one. It is queried
                ' again for each task just before that task is saved, rather than counted locally
                ' in the loop.
                objsubTask.ID = objTasks.IDCheck(Session("ses_objEmployee").AccountId.ToString(), objProjectforMS.ProjectId.ToString()) + 1
                objsubTask.EmployeeRate = 0
                objsubTask.BillingRate = 0

                objsubTask.Billable = True
                ' The billing window spans the task's own start and finish, and the billing
                ' history record below copies these values back from the saved task.
                objsubTask.BillingRateStartDate = start
                objsubTask.BillingRateEndDate = finish
                objsubTask.MilestoneId = objProjectMilestone.ProjectMilestoneId
                objsubTask.TaskDesciption = objPlanTask.getNotes()

                ' Save's return value replaces the local object, so TaskId comes from the saved
                ' task. Both the billing record and the recursive call, which uses it as the
                ' parent id, need that TaskId.
                objsubTask = objTasks.Save(objsubTask, True, True)


                ' Each imported task gets a zero-rate billing history entry that covers its
                ' billing window and is linked by TaskId.
                Dim objTaskBilling As New TTS.TaskBillingRateHistory
                objTaskBilling.AccountId = Session("ses_objEmployee").AccountId
                objTaskBilling.BillingRate = 0
                objTaskBilling.CreatedById = Session("ses_objEmployee").EmployeeId
                objTaskBilling.CreationDate = TimeZoneInfo.ConvertTime(Now(), System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

                objTaskBilling.EmployeeRate = 0
                objTaskBilling.EnadDate = objsubTask.BillingRateEndDate
                objTaskBilling.StartDate = objsubTask.BillingRateStartDate
                objTaskBilling.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objTaskBilling.StatusId = Guid.Parse("ac0122d5-3eb2-4d37-adc4-ec6210805968")
                objTaskBilling.TaskId = objsubTask.TaskId
                objTaskBillingHistorys.Save(objTaskBilling, True, True)


                ' The recursion runs only after the parent and its billing record are saved, which
                ' gives a depth-first, parent-before-child order. Nesting depth follows the file's
                ' outline depth.
                ImportChildTasks(childTasks, objsubTask)


            Else

                Dim objsubTask As New TTS.Task
                objsubTask.AccountId = Session("ses_objEmployee").AccountId
                objsubTask.CreatedById = Session("ses_objEmployee").EmployeeId
                objsubTask.CreationDate = TimeZoneInfo.ConvertTime(Now(), System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objsubTask.TaskStatusId = Guid.Parse("cdbaef2c-88c1-4690-b4ea-4188ddddca29")
                objsubTask.StatusId = Guid.Parse("ac0122d5-3eb2-4d37-adc4-ec6210805968")
                objsubTask.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objsubTask.DueDate = finish
                objsubTask.Duration = Duration
                ' A leaf is marked as not being a parent, but it still links to its parent through
                ' ParentTaskId.
                objsubTask.ParentTask = False
                objsubTask.ParentTaskId = ParentTask.TaskId
                objsubTask.ProjectId = objProjectforMS.ProjectId
                objsubTask.StartDate = start
                objsubTask.TaskName = taskname
                objsubTask.ID = objTasks.IDCheck(Session("ses_objEmployee").AccountId.ToString(), objProjectforMS.ProjectId.ToString()) + 1
                objsubTask.EmployeeRate = 0
                objsubTask.BillingRate = 0

                objsubTask.Billable = True
                objsubTask.BillingRateStartDate = start
                objsubTask.BillingRateEndDate = finish
                objsubTask.MilestoneId = objProjectMilestone.ProjectMilestoneId
                objsubTask.TaskDesciption = objPlanTask.getNotes()

                objsubTask = objTasks.Save(objsubTask, True, True)


                Dim objTaskBilling As New TTS.TaskBillingRateHistory
                objTaskBilling.AccountId = Session("ses_objEmployee").AccountId
                objTaskBilling.BillingRate = 0
                objTaskBilling.CreatedById = Session("ses_objEmployee").EmployeeId
                objTaskBilling.CreationDate = TimeZoneInfo.ConvertTime(Now(), System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

                objTaskBilling.EmployeeRate = 0
                objTaskBilling.EnadDate = objsubTask.BillingRateEndDate
                objTaskBilling.StartDate = objsubTask.BillingRateStartDate
                objTaskBilling.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objTaskBilling.StatusId = Guid.Parse("ac0122d5-3eb2-4d37-adc4-ec6210805968")
                objTaskBilling.TaskId = objsubTask.TaskId
                objTaskBillingHistorys.Save(objTaskBilling, True, True)

            End If

        Next

    End Sub
    ''' <summary>
    ''' Builds the next project code for the account from an optional prefix, an optional year and a
    ''' sequence number one above the highest number found in existing codes. Each existing code is
    ''' cut after its first hyphen and then after the next one, so PRJ-YYYY-7 and PRJ-7 both yield
    ''' 7. A code with no hyphen is kept whole. With no existing codes, the number is 1.
    ''' </summary>
    Private Function GenerateProjectCode() As String

        Dim projectCode As String = ""
        Dim strPrefix As String = ""
        Dim strYear As String = ""
        Dim slNo As Integer = 0
        Dim ArrProject As ArrayList = objProjects.GetAllProjectCode(Session("ses_objEmployee").AccountId.ToString)

        For Each objproj As TTS.Project In ArrProject
            Dim strCodeSuffix As String = objproj.ProjectCode
            strCodeSuffix = strCodeSuffix.Substring(strCodeSuffix.IndexOf("-") + 1)
            strCodeSuffix = strCodeSuffix.Substring(strCodeSuffix.IndexOf("-") + 1)
            ' CInt needs the remaining text to be numeric; any other suffix throws and stops code
            ' generation.
            If CInt(strCodeSuffix) > slNo Then
                slNo = strCodeSuffix
            End If
        Next
        slNo = slNo + 1
        If objProjectSetup.IncludeCurrentYearInProjectCode Then
            strYear = Date.Now.Year.ToString
        End If
        If objProjectSetup.ProjectCodePrefix <> "" Then
            strPrefix = objProjectSetup.ProjectCodePrefix
        End If
        ' For example, prefix PRJ with the year enabled and a highest existing number of 7 gives
        ' PRJ-<current year>-8. With neither prefix nor year, the result is just 8.
        projectCode = IIf(strPrefix <> "", strPrefix & "-", "") + IIf(strYear <> "", strYear & "-", "") + slNo.ToString
        Return projectCode
    End Function
    ''' <summary>
    ''' Sends an MPX file holding one fixed task, Task1 at outline level 1, as a download. MPXWriter
    ''' first writes the file with the English locale to App_Data\Export\Hello.mpx on the server,
    ''' and the file is then streamed back under the name Clients.mpx.
    ''' </summary>
    Private Sub Export_MsProject()
        ' Clearing and buffering the response first keeps any earlier page output out of the
        ' downloaded file.
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=Clients.mpx")
        Response.Charset = ""
        Response.ContentType = "application/x-project "


        Dim pf As net.sf.mpxj.ProjectFile

        pf = New net.sf.mpxj.ProjectFile
        Dim task As net.sf.mpxj.Task


        task = pf.addTask()
        task.setName("Task1")
        task.setUniqueID(New java.lang.Integer(1))
        task.setID(New java.lang.Integer(1))
        task.setOutlineLevel(New java.lang.Integer(1))

        Dim writer As net.sf.mpxj.mpx.MPXWriter

        writer = New net.sf.mpxj.mpx.MPXWriter()
        writer.setLocale(java.util.Locale.ENGLISH)
        Dim strExportPath As String = Server.MapPath("~\App_Data\Export\Hello.mpx")

        writer.write(pf, strExportPath)
        Response.WriteFile(strExportPath)
        ' Response.End stops the rest of the page lifecycle, so no page markup is appended after
        ' the file content.
        Response.End()

    End Sub


#Region "Fixed for Record Handling"
    ''' <summary>
    ''' A file type change refills the data source list before recomputing the panels, because
    ''' HandlingUpdatePanels reads ddDataSource's new selection.
    ''' </summary>
    Protected Sub radFileType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Call FillDataSourceRadioList()
        Call HandlingUpdatePanels()
    End Sub
    Protected Sub ddDataSource_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Call HandlingUpdatePanels()
    End Sub
    ''' <summary>
    ''' A direction change refreshes the project dropdown and then recomputes the panels.
    ''' </summary>
    Protected Sub radImportExport_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Call ProjectDropDown()
        Call HandlingUpdatePanels()
    End Sub
#End Region
#Region "Handling Update Panels"

    ''' <summary>
    ''' Sets the visibility of six panels from three selections, each matched against fixed strings.
    ''' radImportExport is either Export or treated as import, and radFileType and ddDataSource are
    ''' compared with GUID strings. Each matched case sets all six panels, and at most one of the
    ''' upload, CSV and QuickBook import panels is shown at a time. A combination with no matching
    ''' branch leaves every panel as it was.
    ''' </summary>
    Private Sub HandlingUpdatePanels()
        If radImportExport.SelectedValue = "Export" Then
            If radFileType.SelectedValue = "92ee277e-7818-42e3-8590-9443f3fdfffd" Then
                ' Four data sources show only the project panel, three others show only the
                ' employee panel, and one shows the project, approval and employee panels
                ' together. Any other data source with this file type matches no branch.
                If ddDataSource.SelectedValue = "4c7610d2-0c6e-4dd9-b232-48c565f03a1a" Or ddDataSource.SelectedValue = "614b61b4-c68a-400d-b969-98902b708f22" Or ddDataSource.SelectedValue = "adc1c750-b225-490c-888d-1517c31d6527" Or ddDataSource.SelectedValue = "2fb63822-4961-4c93-8f8d-389a35a33ca4" Then
                    PanelProject.Visible = True
                    PanelApproval.Visible = False
                    PanelEmployee.Visible = False
                    PanelUploadFile.Visible = False
                    PanelImportFileForCSV.Visible = False
                    PanelImportFileForQuickBook.Visible = False
                ElseIf ddDataSource.SelectedValue = "ca8cc959-281e-4c12-b63f-2c926b79d9fa" Or ddDataSource.SelectedValue = "a29d6d19-669b-4b27-9b91-c53de38f9373" Or ddDataSource.SelectedValue = "20ff95c8-12e1-452b-9d39-1e605aacc76e" Then
                    PanelProject.Visible = False
                    PanelApproval.Visible = False
                    PanelEmployee.Visible = True
                    PanelUploadFile.Visible = False
                    PanelImportFileForCSV.Visible = False
                    PanelImportFileForQuickBook.Visible = False
                ElseIf ddDataSource.SelectedValue = "96e84c0f-4210-4aa1-a193-248abec70218" Then
                    PanelProject.Visible = True
                    PanelApproval.Visible = True
                    PanelEmployee.Visible = True
                    PanelUploadFile.Visible = False
                    PanelImportFileForCSV.Visible = False
                    PanelImportFileForQuickBook.Visible = False
                End If
            ElseIf radFileType.SelectedValue = "35eee98e-4a3f-4a3b-a839-b71fbd596868" Then
                ' For this file type, one data source shows the project, approval and employee
                ' panels, and every other data source hides all panels.
                If ddDataSource.SelectedValue = "796666b7-9345-4d58-a599-e171bba25233" Then
                    PanelProject.Visible = True
                    PanelApproval.Visible = True
                    PanelEmployee.Visible = True
                    PanelUploadFile.Visible = False
                    PanelImportFileForCSV.Visible = False
                    PanelImportFileForQuickBook.Visible = False
                Else
                    PanelProject.Visible = False
                    PanelApproval.Visible = False
                    PanelEmployee.Visible = False
                    PanelUploadFile.Visible = False
                    PanelImportFileForCSV.Visible = False
                    PanelImportFileForQuickBook.Visible = False
                End If
            ElseIf radFileType.SelectedValue = "170ab591-ab34-4e56-b445-cd4ac47230a2" Then
                ' This file type shows only the project panel, whatever the data source.
                PanelProject.Visible = True
                PanelApproval.Visible = False
                PanelEmployee.Visible = False
                PanelUploadFile.Visible = False
                PanelImportFileForCSV.Visible = False
                PanelImportFileForQuickBook.Visible = False
            End If
        Else
            ' On the import side, this file type shows only the upload panel, whatever the data
            ' source.
            If radFileType.SelectedValue = "170ab591-ab34-4e56-b445-cd4ac47230a2" Then
                PanelProject.Visible = False
                PanelApproval.Visible = False
                PanelEmployee.Visible = False
                PanelUploadFile.Visible = True
                PanelImportFileForCSV.Visible = False
                PanelImportFileForQuickBook.Visible = False
            ElseIf radFileType.SelectedValue = "92ee277e-7818-42e3-8590-9443f3fdfffd" Then
                ' This data source adds the project panel beside the CSV import panel. The next
                ' three show the CSV panel alone, and any other data source hides everything.
                If ddDataSource.SelectedValue = "adc1c750-b225-490c-888d-1517c31d6527" Then
                    PanelProject.Visible = True
                    PanelApproval.Visible = False
                    PanelEmployee.Visible = False
                    PanelUploadFile.Visible = False
                    PanelImportFileForCSV.Visible = True
                    PanelImportFileForQuickBook.Visible = False
                ElseIf ddDataSource.SelectedValue = "8059252f-f700-4a0e-90c1-1542a1ff95d0" Then
                    PanelProject.Visible = False
                    PanelApproval.Visible = False
                    PanelEmployee.Visible = False
                    PanelUploadFile.Visible = False
                    PanelImportFileForCSV.Visible = True
                    PanelImportFileForQuickBook.Visible = False
                ElseIf ddDataSource.SelectedValue = "8d3da8bd-6e94-4c8b-8e3e-fe223bdb416e" Then
                    PanelProject.Visible = False
                    PanelApproval.Visible = False
                    PanelEmployee.Visible = False
                    PanelUploadFile.Visible = False
                    PanelImportFileForCSV.Visible = True
                    PanelImportFileForQuickBook.Visible = False
                ElseIf ddDataSource.SelectedValue = "e86f82ea-072d-4138-a16c-0ecf784c891f" Then
                    PanelProject.Visible = False
                    PanelApproval.Visible = False
                    PanelEmployee.Visible = False
                    PanelUploadFile.Visible = False
                    PanelImportFileForCSV.Visible = True
                    PanelImportFileForQuickBook.Visible = False
                Else
                    PanelProject.Visible = False
                    PanelApproval.Visible = False
                    PanelEmployee.Visible = False
                    PanelUploadFile.Visible = False
                    PanelImportFileForCSV.Visible = False
                    PanelImportFileForQuickBook.Visible = False
                End If


            ElseIf radFileType.SelectedValue = "35eee98e-4a3f-4a3b-a839-b71fbd596868" Then
                ' Only this data source shows the QuickBook import panel; every other data source
                ' hides all panels.
                If ddDataSource.SelectedValue = "e07f3468-de4e-402f-b343-47caf1a47511" Then
                    PanelProject.Visible = False
                    PanelApproval.Visible = False
                    PanelEmployee.Visible = False
                    PanelUploadFile.Visible = False
                    PanelImportFileForCSV.Visible = False
                    PanelImportFileForQuickBook.Visible = True
                Else
                    PanelProject.Visible = False
                    PanelApproval.Visible = False
                    PanelEmployee.Visible = False
                    PanelUploadFile.Visible = False
                    PanelImportFileForCSV.Visible = False
                    PanelImportFileForQuickBook.Visible = False
                End If
            End If

        End If
    End Sub

#End Region
End Class
