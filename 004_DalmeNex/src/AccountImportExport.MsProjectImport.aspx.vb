' Imports an .mpp project schedule uploaded through the page as a project, a default milestone,
' tasks and task billing histories. Import_MSPROJECT_Project reads the upload into memory, parses
' it with MPXJ, and treats the first task in the file as the project itself. On the first pass of
' its loop it saves a project and one default milestone from that task. Every pass, including the
' first, then reuses those saved objects. Tasks directly under the first task become tasks of that
' project, each with a zero-rate billing history, and those with subtasks pass them to
' ImportChildTasks.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.IO
Imports TTS
Imports System.Net.Mail
Imports LumenWorks
Imports LumenWorks.Framework.IO.Csv
Imports net.sf.mpxj
Imports net.sf.mpxj.reader

Partial Public Class AccountImportExport
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Upload control whose posted file is the only input to the import; with no file posted, the
    ''' import does nothing.
    ''' </summary>
    Protected WithEvents FileUpload As Global.System.Web.UI.WebControls.FileUpload



    ''' <summary>
    ''' Walks the file's task list once, index 0 being the project. If the file holds fewer than two
    ''' tasks, the loop body never runs and nothing is saved, not even the project.
    ''' </summary>
    Private Sub Import_MSPROJECT_Project()

        Dim buffer As Byte()

        Dim intTask As Integer

        Dim objTask As TTS.Task


        Dim objTaskBillingHistory As TTS.TaskBillingRateHistory

        Dim strStartDate As String
        Dim strEndDate As String


        If Not FileUpload.HasFile Then
        Else
            ' buffer is a Byte array whose length is equal 
            ' to the length of the file being uploaded
            buffer = New [Byte](CInt(FileUpload.PostedFile.InputStream.Length - 1)) {}

            ' read the file off the stream to the buffer

            FileUpload.PostedFile.InputStream.Read(buffer, 0, _
                CInt(FileUpload.PostedFile.InputStream.Length))

            Dim mppReader As New net.sf.mpxj.mpp.MPPReader()
            Dim projectFile As ProjectFile = mppReader.read(New java.io.ByteArrayInputStream(buffer))
            Dim tasks() As Object = projectFile.getAllTasks.toArray
            Dim def_tasks() As Object

            ' Starts at 1 because index 0 is read separately as the project on every pass through
            ' pTask.
            For intTask = 1 To tasks.Length - 1
                Dim pTask As net.sf.mpxj.Task = CType(tasks(0), net.sf.mpxj.Task)
                ' Only the first pass creates the project and milestone. Later passes rely on
                ' objProjectforMS and objProjectMilestone still holding what was saved here.
                If intTask = 1 Then
                objProjectforMS.AccountId = Session("ses_objEmployee").AccountId
                objProjectforMS.DueDate = DateTime.Parse(pTask.getFinish.toLocaleString)

                ' The project number is one more than IDCheck returns for the account, so a result
                ' of 7 gives 8.
                objProjectforMS.ID = objProjects.IDCheck(Session("ses_objEmployee").AccountId.ToString) + 1
                Dim HrsperHour As Double = 0
                Dim x As net.sf.mpxj.Duration = pTask.getDuration

                ' Days count as 8 hours, so 2.5 d gives 20. Any unit other than "w", "d", "h" or
                ' "m" leaves the duration at 0.
                If x.getUnits.getName = "d" Then
                    HrsperHour = x.getDuration * 8
                ElseIf x.getUnits.getName = "h" Then
                    HrsperHour = x.getDuration
                ElseIf x.getUnits.getName = "w" Then
                    HrsperHour = x.getDuration * 5 * 8
                ElseIf x.getUnits.getName = "m" Then
                    HrsperHour = x.getDuration / 60
                End If


                objProjectforMS.Duration = HrsperHour

                objProjectforMS.ProjectName = pTask.getName
                objProjectforMS.StartDate = DateTime.Parse(pTask.getStart.toLocaleString)
                objProjectforMS.CreatedById = Session("ses_objEmployee").EmployeeId
                ' Now() is converted from server time into the employee's zone. TimeZoneValue must
                ' be an id FindSystemTimeZoneById knows, or the call throws.
                objProjectforMS.CreationDate = TimeZoneInfo.ConvertTime(Now(), _
                    TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

                objProjectforMS.ProjectStatusId = Guid.Parse("9F1E3063-104B-4E53-B868-5F14445DF439")
                'Active project
                objProjectforMS.StatusId = Guid.Parse("AC0122D5-3EB2-4D37-ADC4-EC6210805968")
                objProjectforMS.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), _
                    TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))


                ' When the setup flag is off, no code is generated and ProjectCode keeps whatever
                ' value the object already had.
                If objProjectSetup.AutoGenerateProjectCode = True Then
                    objProjectforMS.ProjectCode = GenerateProjectCode()
                End If


                ' The object returned by Save replaces objProjectforMS. Its ProjectId is what the
                ' milestone and every task below are linked to.
                objProjectforMS = objProjects.Save(objProjectforMS, True, True)

                ' One default milestone is made per import, and every top-level task below is
                ' attached to it through MilestoneId.
                objProjectMilestone.AccountId = Session("ses_objEmployee").AccountId
                objProjectMilestone.CreatedById = Session("ses_objEmployee").EmployeeId
                objProjectMilestone.CreationDate = TimeZoneInfo.ConvertTime(Now(), _
                    TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objProjectMilestone.Comments = "Default Milestone"
                ' Needs the saved project's ProjectId, so it must come after the project save.
                objProjectMilestone.ID = objProjectMilestones.IDCheck(Session("ses_objEmployee").AccountId.ToString, objProjectforMS.ProjectId.ToString) + 1

                objProjectMilestone.MilestoneDate = TimeZoneInfo.ConvertTime(Now(), _
                    TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objProjectMilestone.MilestoneDescription = "Default Milestone"
                objProjectMilestone.ProjectId = objProjectforMS.ProjectId
                objProjectMilestone.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), _
                    TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                'Active
                objProjectMilestone.StatusId = Guid.Parse("AC0122D5-3EB2-4D37-ADC4-EC6210805968")
                objProjectMilestone = objProjectMilestones.Save(objProjectMilestone, True, True)
                End If

                ' Reset to 0 on each pass, so a task whose unit matches none of the branches gets
                ' a duration of 0 rather than the previous task's value.
                Dim HrsperDay As Double = 0
                Dim RecTask As net.sf.mpxj.Task
                Dim parentTask As net.sf.mpxj.Task

                Dim RecName As String


                RecTask = CType(tasks(intTask), net.sf.mpxj.Task)
                parentTask = RecTask.getParentTask

                ' Only tasks whose parent has the same name as the first task are handled here.
                ' Matching is by name, so a deeper task whose parent shares that name is handled
                ' here too.
                If parentTask.getName = CType(tasks(0), net.sf.mpxj.Task).getName Then
                    RecName = RecTask.getName
                    Dim y As net.sf.mpxj.Duration = RecTask.getDuration


                    ' Same conversion as for the project: 1.5 w gives 1.5 × 5 × 8 = 60 hours, and
                    ' 90 under "m" gives 1.5.
                    If y.getUnits.getName = "d" Then
                        HrsperDay = y.getDuration * 8
                    ElseIf y.getUnits.getName = "h" Then
                        HrsperDay = y.getDuration
                    ElseIf y.getUnits.getName = "w" Then
                        HrsperDay = y.getDuration * 5 * 8
                    ElseIf y.getUnits.getName = "m" Then
                        HrsperDay = y.getDuration / 60
                    End If


                    ' The start and finish go through text twice: once through Java's locale
                    ' string into a DateTime, then through ToShortDateString, which drops the time
                    ' of day before CDate reads them back.
                    strStartDate = DateTime.Parse(RecTask.getStart.toLocaleString).ToShortDateString
                    strEndDate = DateTime.Parse(RecTask.getFinish.toLocaleString).ToShortDateString

                    Dim Percent As Double = Double.Parse(CStr(RecTask.getPercentageComplete.doubleValue()))

                    ' The subtasks decide which branch runs. A task with any children is saved as
                    ' a parent task and its children are passed on.
                    def_tasks = RecTask.getChildTasks.toArray



                    If def_tasks.Length > 0 Then


                        objTask = New TTS.Task

                        objTask.AccountId = Session("ses_objEmployee").AccountId
                        objTask.CreatedById = Session("ses_objEmployee").EmployeeId
                        objTask.CreationDate = TimeZoneInfo.ConvertTime(Now(), _
                            TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        objTask.TaskStatusId = Guid.Parse("CDBAEF2C-88C1-4690-B4EA-4188DDDDCA29")

                        'Active task
                        objTask.StatusId = Guid.Parse("AC0122D5-3EB2-4D37-ADC4-EC6210805968")
                        objTask.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), _
                            TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        objTask.DueDate = CDate(strEndDate)
                        objTask.Duration = HrsperDay

                        ' Marks the record as a parent, so its subtasks are imported under it
                        ' through ImportChildTasks.
                        objTask.ParentTask = True
                        objTask.ProjectId = objProjectforMS.ProjectId
                        objTask.StartDate = CDate(strStartDate)
                        objTask.TaskName = RecName

                        ' Numbered one past IDCheck's result for this account and project. Because
                        ' the call is made before each save, consecutive tasks get consecutive
                        ' numbers if IDCheck counts the saved tasks.
                        objTask.ID = objTasks.IDCheck(Session("ses_objEmployee").AccountId.ToString, objProjectforMS.ProjectId.ToString) + 1

                        objTask.EmployeeRate = 0D
                        objTask.BillingRate = 0D
                        objTask.Billable = True
                        objTask.BillingRateStartDate = CDate(strStartDate)
                        objTask.BillingRateEndDate = CDate(strEndDate)

                        objTask.MilestoneId = objProjectMilestone.ProjectMilestoneId
                        objTask.TaskDesciption = RecTask.getNotes()

                        ' The returned object is kept. Its TaskId links the billing history below
                        ' and is passed to ImportChildTasks as the parent.
                        objTask = objTasks.Save(objTask, True, True)

                        ' Each imported task gets one billing history at rate 0 that spans the
                        ' same start and end dates as the task's billing period.
                        objTaskBillingHistory = New TTS.TaskBillingRateHistory
                        objTaskBillingHistory.AccountId = Session("ses_objEmployee").AccountId
                        objTaskBillingHistory.BillingRate = 0D
                        objTaskBillingHistory.CreatedById = Session("ses_objEmployee").EmployeeId
                        objTaskBillingHistory.CreationDate = TimeZoneInfo.ConvertTime(Now(), _
                            TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        objTaskBillingHistory.EmployeeRate = 0D
                        objTaskBillingHistory.EnadDate = objTask.BillingRateEndDate
                        objTaskBillingHistory.StartDate = objTask.BillingRateStartDate
                        objTaskBillingHistory.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), _
                            TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        'Active Task
                        objTaskBillingHistory.StatusId = Guid.Parse("AC0122D5-3EB2-4D37-ADC4-EC6210805968")
                        objTaskBillingHistory.TaskId = objTask.TaskId

                        objTaskBillingHistorys.Save(objTaskBillingHistory, True, True)

                        ' Runs only after the parent task is saved, so the object handed over
                        ' already carries its TaskId.
                        ImportChildTasks(def_tasks, objTask)


                    Else

                        ' No childTask
                        Dim obj_Task As New TTS.Task
                        ' A leaf task is filled the same way as a parent, except that ParentTask
                        ' is False and no child import follows.
                        obj_Task.AccountId = Session("ses_objEmployee").AccountId
                        obj_Task.CreatedById = Session("ses_objEmployee").EmployeeId
                        obj_Task.CreationDate = TimeZoneInfo.ConvertTime(Now(), _
                            TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        obj_Task.TaskStatusId = Guid.Parse("CDBAEF2C-88C1-4690-B4EA-4188DDDDCA29")

                        'Active task
                        obj_Task.StatusId = Guid.Parse("AC0122D5-3EB2-4D37-ADC4-EC6210805968")
                        obj_Task.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), _
                            TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

                        obj_Task.DueDate = CDate(strEndDate)
                        obj_Task.Duration = HrsperDay

                        obj_Task.ProjectId = objProjectforMS.ProjectId

                        obj_Task.StartDate = CDate(strStartDate)
                        obj_Task.ParentTask = False
                        obj_Task.TaskName = RecName

                        ' Same numbering as for parent tasks, one past IDCheck for this account
                        ' and project.
                        obj_Task.ID = objTasks.IDCheck(Session("ses_objEmployee").AccountId.ToString, objProjectforMS.ProjectId.ToString) + 1

                        obj_Task.EmployeeRate = 0D
                        obj_Task.BillingRate = 0D
                        obj_Task.Billable = True
                        obj_Task.BillingRateStartDate = CDate(strStartDate)
                        obj_Task.BillingRateEndDate = CDate(strEndDate)

                        obj_Task.MilestoneId = objProjectMilestone.ProjectMilestoneId
                        obj_Task.TaskDesciption = RecTask.getNotes()

                        ' Saved before its billing history, whose TaskId comes from the returned
                        ' object.
                        obj_Task = objTasks.Save(obj_Task, True, True)


                        ' Same zero-rate history as for parent tasks, with dates copied from the
                        ' saved task's billing period.
                        Dim objTaskBillingHistory1 As New TTS.TaskBillingRateHistory
                        objTaskBillingHistory1.AccountId = Session("ses_objEmployee").AccountId
                        objTaskBillingHistory1.BillingRate = 0D
                        objTaskBillingHistory1.CreatedById = Session("ses_objEmployee").EmployeeId
                        objTaskBillingHistory1.CreationDate = TimeZoneInfo.ConvertTime(Now(), _
                            TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        objTaskBillingHistory1.EmployeeRate = 0D
                        objTaskBillingHistory1.EnadDate = obj_Task.BillingRateEndDate
                        objTaskBillingHistory1.StartDate = obj_Task.BillingRateStartDate
                        objTaskBillingHistory1.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), _
                            TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        'Active Task
                        objTaskBillingHistory1.StatusId = Guid.Parse("AC0122D5-3EB2-4D37-ADC4-EC6210805968")
                        objTaskBillingHistory1.TaskId = obj_Task.TaskId

                        objTaskBillingHistorys.Save(objTaskBillingHistory1, True, True)


                    End If
                End If

            Next

        End If
    End Sub

End Class
