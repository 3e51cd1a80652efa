' Builds a per-employee dashboard page from the TTS data classes: four pie charts, two two-series
' progress charts and five grids, each filtered by the ids on the session object
' "ses_objEmployee". Page_Load sends requests without "ses_object_type" in session to the login
' page. It sets up the start and header user controls on every request, but binds charts and grids
' only on the first request. Each grid's paging handler sets the new page index and calls the same
' Fill method again to re-query and rebind. Data errors are stored in Session("ses_objException")
' before redirecting to the error page.
Imports System.Web.UI
Imports System.Web.UI.DataVisualization.Charting
Imports System.Web.UI.WebControls

Public Class Dashboard
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Data-access objects shared by the Fill methods and the paging handlers; a new page instance
    ''' is built for each request, so they live only for that request.
    ''' </summary>
    Dim objTasks As New TTS.Tasks
    Dim objProjects As New TTS.Projects
    Dim objTimesheets As New TTS.Timesheets

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The session check has to come before any Fill method, because they all read
        ' Session("ses_objEmployee") and would fail without a logged-in user.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        ' Runs on postbacks too, so privileges and the header title are applied on every request,
        ' not only on the first.
        LoadTag()
        ' Registered on every request under a fixed key, so the client-side table setup call is
        ' emitted again after paging postbacks.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        ' Charts, grids and the client check bind only on the first request; paging postbacks
        ' rebind just the grid being paged through its handler.
        If Not IsPostBack Then

            ' The cast requires the "tagNavigation" control to exist on the page; FindControl
            ' returning Nothing would fail at the With block.
            Dim objNavigationTag As NavigationTag = CType(Page.FindControl("tagNavigation"), UserControl)
            With objNavigationTag
                .AddLink("Dashboard", "Dashboard.aspx")
            End With

            Dim objMenuTag As MenuTag = CType(Page.FindControl("tagMenu"), UserControl)
            objMenuTag.strMenuItem = "dashboard"


            FillProjectsbyStatusChart()
            FillTasksbyStatusChart()
            FillTasksbyDurationChart()
            FillTasksbyCompletedChart()
            FillOpenTimesheetPeriods()
            FillTaskSummary()
            FillTaskList()
            FillReportedTasks()
            FillProjects()
            ChekingClients()
            LoadProgressChart()
            LoadProgressChartTime()
        End If
    End Sub

    ''' <summary>
    ''' Passes empty strings, zero and 1/1/1900 for every filter except the account id, and keeps
    ''' only whether any row came back: Session("Count") becomes 1 for one or more clients and 0 for
    ''' none.
    ''' </summary>
    Private Sub ChekingClients()
        Dim array As New ArrayList
        Dim objclient As New TTS.Clients
        array = objclient.GetClients(True, "", 0, "", "", "", "", "", "", "", "", "", "", "", "", 0D, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "")
        If array.Count > 0 Then
            Session("Count") = 1
        Else
            Session("Count") = 0
        End If
    End Sub

    ''' <summary>
    ''' Both controls are found by id and cast directly, so the page markup must contain
    ''' "tagStartTags" and "tagHeader" of these types.
    ''' </summary>
    Private Sub LoadTag()

        Dim objStartTags As StartTags = CType(Page.FindControl("tagStartTags"), UserControl)
        objStartTags.SetFilePrivileges()

        Dim objHeaderTag As HeaderTag = CType(Page.FindControl("tagHeader"), UserControl)
        objHeaderTag.strHeader = "Dashboard"

    End Sub


    ''' <summary>
    ''' The one-element arrays are placeholders; SetProgressDataTime gets them ByRef and replaces
    ''' them with arrays sized to the report's rows. Actual hours bind to series "Default" with
    ''' project names on X, and estimates bind to "Default1". In the tooltips, #VAL is replaced by
    ''' each point's value.
    ''' </summary>
    Private Sub LoadProgressChartTime()

        Dim yValuesActual(0) As Long
        Dim xValuesActual(0) As String
        Dim yValuesPlanned(0) As Long
        Dim xValuesPlanned(0) As String

        SetProgressDataTime(yValuesActual, xValuesActual, yValuesPlanned, xValuesPlanned)
        Me.chProgress1.Series("Default").Points.DataBindXY(xValuesActual, yValuesActual)
        Me.chProgress1.Series("Default1").Points.DataBindXY(xValuesPlanned, yValuesPlanned)

        Me.chProgress1.Series("Default").ToolTip = "Actual Time: #VAL"
        Me.chProgress1.Series("Default1").ToolTip = "Estimated Time: #VAL"

    End Sub

    ''' <summary>
    ''' Fills four parallel arrays from one report row per project, so index i in every array refers
    ''' to the same project.
    ''' </summary>
    Private Sub SetProgressDataTime(ByRef yValuesActual() As Long, ByRef xValuesActual() As String, ByRef yValuesPlanned() As Long, ByRef xValuesPlanned() As String)


        Dim objProjects As New TTS.Tasks
        Dim dtProjects As New DataTable
        Dim intProjectCount As Integer

        dtProjects = objProjects.GetTaskReportForTime(Session("ses_objEmployee").AccountId.ToString())
        intProjectCount = 0

        ' ReDim without Preserve discards the placeholders; with zero rows the bound is -1, giving
        ' empty arrays and empty series.
        ReDim yValuesActual(dtProjects.Rows.Count - 1)
        ReDim xValuesActual(dtProjects.Rows.Count - 1)

        ReDim yValuesPlanned(dtProjects.Rows.Count - 1)
        ReDim xValuesPlanned(dtProjects.Rows.Count - 1)

        For Each dr In dtProjects.Rows
            ' Assigning to a Long array converts the value, so a fractional figure such as 7.6
            ' hours would be rounded to 8.
            yValuesActual(intProjectCount) = dr("ActualHours")
            xValuesActual(intProjectCount) = dr("ProjectName")
            yValuesPlanned(intProjectCount) = dr("EstimatedHours")
            ' Estimated points get blank X labels, so the two series line up only by row order.
            xValuesPlanned(intProjectCount) = ""
            intProjectCount = intProjectCount + 1
        Next

    End Sub

    ''' <summary>
    ''' Same flow as LoadProgressChartTime, but it draws amounts on chProgress instead of hours on
    ''' chProgress1.
    ''' </summary>
    Private Sub LoadProgressChart()

        Dim yValuesActual(0) As Long
        Dim xValuesActual(0) As String
        Dim yValuesPlanned(0) As Long
        Dim xValuesPlanned(0) As String

        SetProgressData(yValuesActual, xValuesActual, yValuesPlanned, xValuesPlanned)
        Me.chProgress.Series("Default").Points.DataBindXY(xValuesActual, yValuesActual)
        Me.chProgress.Series("Default1").Points.DataBindXY(xValuesPlanned, yValuesPlanned)

        Me.chProgress.Series("Default").ToolTip = "Actual Amount: #VAL"
        Me.chProgress.Series("Default1").ToolTip = "Estimated Amount: #VAL"

    End Sub

    Private Sub SetProgressData(ByRef yValuesActual() As Long, ByRef xValuesActual() As String, ByRef yValuesPlanned() As Long, ByRef xValuesPlanned() As String)


        Dim objProjects As New TTS.Tasks
        Dim dtProjects As New DataTable
        Dim intProjectCount As Integer

        dtProjects = objProjects.GetTaskReportForAmount(Session("ses_objEmployee").AccountId.ToString())
        intProjectCount = 0

        ReDim yValuesActual(dtProjects.Rows.Count - 1)
        ReDim xValuesActual(dtProjects.Rows.Count - 1)

        ReDim yValuesPlanned(dtProjects.Rows.Count - 1)
        ReDim xValuesPlanned(dtProjects.Rows.Count - 1)

        For Each dr In dtProjects.Rows
            yValuesActual(intProjectCount) = dr("ActualAmount")
            xValuesActual(intProjectCount) = dr("ProjectName")
            yValuesPlanned(intProjectCount) = dr("EstimatedAmount")
            xValuesPlanned(intProjectCount) = ""
            intProjectCount = intProjectCount + 1
        Next

    End Sub

    ''' <summary>
    ''' Same pattern as the other three pie charts: query, size the arrays to the row count, bind
    ''' status names against counts, then format. The legend text "#VALX (#VALY)" shows each slice
    ''' as name plus value, e.g. "Open (4)", while labels on the slices are turned off.
    ''' </summary>
    Private Sub FillProjectsbyStatusChart()

        Dim dtProjects As New DataTable

        Try
            dtProjects = objProjects.GetProjectByStatusCount(Session("ses_objEmployee").EmployeeId.ToString(), Session("ses_objEmployee").AccountId.ToString())
        Catch ex As Exception
            Session("ses_objException") = ex
            ' Response.Redirect ends the request by default, so the code after the Try never runs
            ' with the empty placeholder table.
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' With zero rows the arrays are declared with upper bound -1, so they are empty and the
        ' loop below does not run.
        Dim xValues(dtProjects.Rows.Count - 1) As String
        Dim yValues(dtProjects.Rows.Count - 1) As Integer

        For tmpIndex = 0 To dtProjects.Rows.Count - 1
            xValues(tmpIndex) = dtProjects.Rows(tmpIndex)("StatusName").ToString
            yValues(tmpIndex) = Convert.ToInt32(dtProjects.Rows(tmpIndex)("ProjectCount"))
        Next

        chtProject.Series(0).Points.DataBindXY(xValues, yValues)
        chtProject.Series(0).ChartType = DataVisualization.Charting.SeriesChartType.Pie

        chtProject.ChartAreas("ChtAreaProject").Area3DStyle.Enable3D = True
        chtProject.Legends(0).Enabled = True
        chtProject.Series(0)("PieLabelStyle") = "Disabled"
        chtProject.Series(0).LegendText = "#VALX (#VALY)"

        ' The sort is by Y value, so the largest slice and its legend entry come first whatever
        ' order the query returned.
        chtProject.DataManipulator.Sort(DataVisualization.Charting.PointSortOrder.Descending, chtProject.Series(0))
    End Sub

    ''' <summary>
    ''' Task status counts on chtTask, using the same binding and formatting as the project status
    ''' chart.
    ''' </summary>
    Private Sub FillTasksbyStatusChart()

        Dim dtTasks As New DataTable

        Try
            dtTasks = objTasks.GetTaskByStatusCount(Session("ses_objEmployee").EmployeeId.ToString(), Session("ses_objEmployee").AccountId.ToString())
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Dim xValues(dtTasks.Rows.Count - 1) As String
        Dim yValues(dtTasks.Rows.Count - 1) As Integer

        For tmpIndex = 0 To dtTasks.Rows.Count - 1
            xValues(tmpIndex) = dtTasks.Rows(tmpIndex)("StatusName").ToString
            yValues(tmpIndex) = Convert.ToInt32(dtTasks.Rows(tmpIndex)("TaskCount"))
        Next

        chtTask.Series(0).Points.DataBindXY(xValues, yValues)
        chtTask.Series(0).ChartType = DataVisualization.Charting.SeriesChartType.Pie

        chtTask.ChartAreas("ChtAreaTask").Area3DStyle.Enable3D = True
        chtTask.Legends(0).Enabled = True
        chtTask.Series(0)("PieLabelStyle") = "Disabled"
        chtTask.Series(0).LegendText = "#VALX (#VALY)"

        chtTask.DataManipulator.Sort(DataVisualization.Charting.PointSortOrder.Descending, chtTask.Series(0))

    End Sub

    ''' <summary>
    ''' Pie of each task's duration keyed by task name; every task returned becomes one slice.
    ''' </summary>
    Private Sub FillTasksbyDurationChart()

        Dim dtTasks As New DataTable

        Try
            dtTasks = objTasks.GetTaskByDurationCount(Session("ses_objEmployee").EmployeeId.ToString(), Session("ses_objEmployee").AccountId.ToString())
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Dim xValues(dtTasks.Rows.Count - 1) As String
        Dim yValues(dtTasks.Rows.Count - 1) As Integer

        For tmpIndex = 0 To dtTasks.Rows.Count - 1
            xValues(tmpIndex) = dtTasks.Rows(tmpIndex)("TaskName").ToString
            yValues(tmpIndex) = Convert.ToInt32(dtTasks.Rows(tmpIndex)("TaskDuration"))
        Next

        chtTaskDuration.Series(0).Points.DataBindXY(xValues, yValues)
        chtTaskDuration.Series(0).ChartType = DataVisualization.Charting.SeriesChartType.Pie

        chtTaskDuration.ChartAreas("ChtAreaTaskDuration").Area3DStyle.Enable3D = True
        chtTaskDuration.Legends(0).Enabled = True
        chtTaskDuration.Series(0)("PieLabelStyle") = "Disabled"
        chtTaskDuration.Series(0).LegendText = "#VALX (#VALY)"

        chtTaskDuration.DataManipulator.Sort(DataVisualization.Charting.PointSortOrder.Descending, chtTaskDuration.Series(0))

    End Sub

    ''' <summary>
    ''' Pie of completion percentage per task; the slices compare tasks' percentages with each
    ''' other, not parts of one whole.
    ''' </summary>
    Private Sub FillTasksbyCompletedChart()

        Dim dtTasks As New DataTable

        Try
            dtTasks = objTasks.GetTaskByCompletedCount(Session("ses_objEmployee").EmployeeId.ToString(), Session("ses_objEmployee").AccountId.ToString())
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Dim xValues(dtTasks.Rows.Count - 1) As String
        Dim yValues(dtTasks.Rows.Count - 1) As Integer

        For tmpIndex = 0 To dtTasks.Rows.Count - 1
            xValues(tmpIndex) = dtTasks.Rows(tmpIndex)("TaskName").ToString
            ' Convert.ToInt32 rounds a fractional value to the nearest whole number, with ties
            ' going to the even number, e.g. 62.5 becomes 62.
            yValues(tmpIndex) = Convert.ToInt32(dtTasks.Rows(tmpIndex)("TaskCompletedPersentage"))
        Next

        ChtTaskCompleted.Series(0).Points.DataBindXY(xValues, yValues)
        ChtTaskCompleted.Series(0).ChartType = DataVisualization.Charting.SeriesChartType.Pie

        ChtTaskCompleted.ChartAreas("ChtAreaTaskCompleted").Area3DStyle.Enable3D = True
        ChtTaskCompleted.Legends(0).Enabled = True
        ChtTaskCompleted.Series(0)("PieLabelStyle") = "Disabled"
        ChtTaskCompleted.Series(0).LegendText = "#VALX (#VALY)"

        ChtTaskCompleted.DataManipulator.Sort(DataVisualization.Charting.PointSortOrder.Descending, ChtTaskCompleted.Series(0))

    End Sub

    ''' <summary>
    ''' The grids below re-query the full result on every call, so paging always shows current data.
    ''' </summary>
    Private Sub FillOpenTimesheetPeriods()

        Dim dtResults As New DataTable

        Try
            dtResults = objTimesheets.GetOpenTimesheetPeriods(Session("ses_objEmployee").EmployeeId.ToString(), Session("ses_objEmployee").AccountId.ToString())
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        GrdOpenTimesheetPeriods.DataSource = dtResults
        GrdOpenTimesheetPeriods.DataBind()
    End Sub

    Private Sub FillTaskSummary()

        Dim dtResults As New DataTable

        Try
            dtResults = objTasks.GetTaskSummary(Session("ses_objEmployee").EmployeeId.ToString(), Session("ses_objEmployee").AccountId.ToString())
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        grdTaskSummary.DataSource = dtResults
        grdTaskSummary.DataBind()
    End Sub

    Private Sub FillTaskList()

        Dim dtResults As New DataTable

        Try
            dtResults = objTasks.GetTaskList(Session("ses_objEmployee").EmployeeId.ToString(), Session("ses_objEmployee").AccountId.ToString())
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        grdTask.DataSource = dtResults
        grdTask.DataBind()

    End Sub

    Private Sub FillReportedTasks()

        Dim dtResults As New DataTable

        Try
            dtResults = objTasks.GetReportedTask(Session("ses_objEmployee").EmployeeId.ToString(), Session("ses_objEmployee").AccountId.ToString())
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        grdReportedTasks.DataSource = dtResults
        grdReportedTasks.DataBind()

    End Sub

    Private Sub FillProjects()

        Dim dtResults As New DataTable

        Try
            dtResults = objProjects.GetProject(Session("ses_objEmployee").EmployeeId.ToString(), Session("ses_objEmployee").AccountId.ToString())
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        grdProject.DataSource = dtResults
        grdProject.DataBind()

    End Sub

    ''' <summary>
    ''' PageIndex must be set before rebinding, or the grid would render the old page again.
    ''' </summary>
    Private Sub GrdOpenTimesheetPeriods_PageIndexChanging(sender As Object, e As GridViewPageEventArgs) Handles GrdOpenTimesheetPeriods.PageIndexChanging
        GrdOpenTimesheetPeriods.PageIndex = e.NewPageIndex
        FillOpenTimesheetPeriods()
    End Sub

    Private Sub grdProject_PageIndexChanging(sender As Object, e As GridViewPageEventArgs) Handles grdProject.PageIndexChanging
        grdProject.PageIndex = e.NewPageIndex
        FillProjects()
    End Sub

    Private Sub grdReportedTasks_PageIndexChanging(sender As Object, e As GridViewPageEventArgs) Handles grdReportedTasks.PageIndexChanging
        grdReportedTasks.PageIndex = e.NewPageIndex
        FillReportedTasks()
    End Sub

    Private Sub grdTask_PageIndexChanging(sender As Object, e As GridViewPageEventArgs) Handles grdTask.PageIndexChanging
        grdTask.PageIndex = e.NewPageIndex
        FillTaskList()
    End Sub

    Private Sub grdTaskSummary_PageIndexChanging(sender As Object, e As GridViewPageEventArgs) Handles grdTaskSummary.PageIndexChanging
        grdTaskSummary.PageIndex = e.NewPageIndex
        FillTaskSummary()
    End Sub

    ''' <summary>
    ''' Splits the decimal at its point and uses the fractional digits unchanged as the part after
    ''' the colon; they are not converted to minutes. For example, 7.5 becomes "7.5." and then
    ''' "07:50", 12.25 becomes "12:25", and 3 becomes "3." and then "03:00". Any conversion failure
    ''' returns an empty string.
    ''' </summary>
    Public Function GetTimeDisplay(ByVal dcTime As Decimal) As String

        Dim strDuration As String

        Try
            Dim tmpArray() As String
            ' The text is written with "." in every culture, and a trailing "." keeps index 1
            ' present (empty) for a decimal with no fractional digits.
            tmpArray = (dcTime.ToString(System.Globalization.CultureInfo.InvariantCulture) & ".").Split(".")
            ' Only whole parts of 9 or less get a leading zero. PadRight only pads, so three
            ' fractional digits such as 1.125 give "01:125".
            strDuration = IIf(CInt(tmpArray(0)) > 9, tmpArray(0), ("0" + tmpArray(0))) & ":" & tmpArray(1).PadRight(2, "0"c)
        Catch ex As Exception
            strDuration = ""
        End Try
        Return strDuration

    End Function

    ''' <summary>
    ''' DateDiff with DateInterval.Day counts calendar-day boundaries, so a task due today returns
    ''' "OnTime" whatever its time of day. A task due yesterday returns 1, so it is "Delayed".
    ''' </summary>
    Public Function GetScheduleStatus(ByVal dtDueDate As Date) As String
        If DateDiff(DateInterval.Day, dtDueDate, Now()) > 0 Then
            Return "Delayed"
        Else
            Return "OnTime"
        End If
    End Function

End Class
