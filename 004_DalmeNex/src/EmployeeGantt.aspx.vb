Imports TTS
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
''' <summary>
''' Page that draws one project's task tree as a client-side Gantt chart. Page_Load checks the
''' session and the project's account first. On the first load it emits a script built by
''' GetTaskString from the rows that LoadGridView returns, with each parent placed before its
''' children.
''' </summary>
Public Class EmployeeGantt
    Inherits System.Web.UI.Page

    Private objTask As New TTS.Task
    Private objTasks As New Tasks
    Private objProject As New TTS.Project
    Private objProjects As New Projects
    Private strProjectId As String = ""
    Private objTaskTeams As New TaskTeams
    Private objTaskTeam As TaskTeam
    ''' <summary>
    ''' These are the columns requested from GetTaskDataTable. LoadGridView relies on TaskId and
    ''' ParentTaskId being among them to build the parent/child relation.
    ''' </summary>
    Private strField() As String = {"tblTask.TaskId", "tblTask.CompletedPersentage", "tblTask.TaskCode", "tblTask.TaskName", "tblTask.StartDate", "tblTask.DueDate", "tblTask.ParentTaskId"}
    Private strJoin() As String = {}
    ''' <summary>
    ''' Indentation added for each tree level. RecursivelyLoadGrid adds one copy per depth, so a
    ''' grandchild's name starts with two copies (six spaces).
    ''' </summary>
    Private Const strSpace As String = "&nbsp;&nbsp;&nbsp;"

    ''' <summary>
    ''' The steps run in a fixed order: session check, ProjectId check, project load, then the
    ''' account match. Each failure ends or redirects the response before anything else runs.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session.Item("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        ' An absent ProjectId query value compares equal to Nothing, so the request stops with the
        ' not-authorized message.
        strProjectId = Request.QueryString("ProjectId")
        If strProjectId = Nothing Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        Try
            objProject = objProjects.GetById(strProjectId)
        Catch ex As Exception
            Session.Item("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' The project is shown only when its AccountId equals the AccountId of the employee stored
        ' in the session.
        If objProject.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        ' LoadTag reads objProject.ProjectName, so it must run after the project has been loaded
        ' above.
        Call LoadTag()

        ' This is registered on every request, postbacks included, unlike the chart script below.
        ScriptManager.RegisterClientScriptBlock(Me.Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        ' Navigation links, the menu selection and the chart script are set up only on the first
        ' load.
        If Not (IsPostBack) Then
            Dim CtrlNav As UserControl = CType(Page.FindControl("tagNavigation"), UserControl)
            Dim tagNavigation As NavigationTag = CType(CtrlNav, NavigationTag)
            With tagNavigation
                .AddLink("My Project", "EmployeeProject.aspx")
                .AddLink("Gantt Chart", "EmployeeGantt.aspx?ProjectId=" & strProjectId)
            End With
            Dim CtrlMenu As UserControl = CType(Page.FindControl("tagMenu"), UserControl)
            Dim tagMenu As MenuTag = CType(CtrlMenu, MenuTag)
            With tagMenu
                .strMenuId = "318b650a-47c3-4b39-9c6d-0bc758f25a3b"
                .strMenuItem = "My Project"
            End With
            ScriptManager.RegisterStartupScript(Me, Me.GetType(), "", GetTaskString, True)
        End If
    End Sub

    Private Sub LoadTag()
        Dim CtrlStartTags As UserControl = CType(Page.FindControl("tagStartTags"), UserControl)
        Dim StartTags As StartTags = CType(CtrlStartTags, StartTags)
        Call StartTags.SetFilePrivileges()
        Dim CtrlHeader As UserControl = CType(Page.FindControl("tagHeader"), UserControl)
        Dim tagHeader As HeaderTag = CType(CtrlHeader, HeaderTag)
        With tagHeader
            .strHeader = objProject.ProjectName & " - Gantt Chart"
        End With
        Dim CtrlFormC As UserControl = CType(Page.FindControl("tagFormC"), UserControl)
        Dim tagFormC As FormTagC = CType(CtrlFormC, FormTagC)
        With tagFormC
            .strHeader = objProject.ProjectName & " - Gantt Chart"
        End With
    End Sub


    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("EmployeeProject.aspx")
    End Sub

    ''' <summary>
    ''' Builds the whole chart script: a Gantt bound to the GanttChart element, one AddTaskDetail
    ''' per task row, then Draw. With two tasks the result is "var g =
    ''' ...;g.AddTaskDetail(...);g.AddTaskDetail(...);g.Draw();".
    ''' </summary>
    Private Function GetTaskString()
        Dim strTask As String = "var g = new Gantt(document.all.GanttChart);"
        Call GetTask(strTask)
        strTask &= "g.Draw();"
        Return strTask
    End Function

    ''' <summary>
    ''' Appends to the caller's string through ByRef, in the row order LoadGridView produces. An
    ''' empty table adds nothing, so only the constructor and Draw remain.
    ''' </summary>
    Private Sub GetTask(ByRef strTask As String)
        Dim dt As New DataTable
        dt = LoadGridView()
        If dt.Rows.Count > 0 Then
            For i As Integer = 0 To dt.Rows.Count - 1
                ' The catch is empty, so a row that fails here is left out of the chart and the
                ' remaining rows are still added. An example is a null date, which CDate cannot
                ' convert.
                Try
                    ' Dates go out in the server's short date format. TaskName and the assignee
                    ' list are JavaScript-string-encoded, while CompletedPersentage is written as
                    ' a bare number. TaskName already carries the HTML tags and &nbsp; indentation
                    ' added by LoadGridView.
                    strTask = strTask & "g.AddTaskDetail(new Task('" & CDate(dt.Rows(i).Item("StartDate")).ToShortDateString & "', '" & CDate(dt.Rows(i).Item("DueDate")).ToShortDateString & "', '" & HttpUtility.JavaScriptStringEncode(dt.Rows(i).Item("TaskName").ToString) & "', '" & HttpUtility.JavaScriptStringEncode(AssignEmployee(dt.Rows(i).Item("TaskId"))) & "'," & dt.Rows(i).Item("CompletedPersentage") & "));"
                Catch ex As Exception
                End Try
            Next
        End If
    End Sub


    ''' <summary>
    ''' Fetches the project's tasks for the session's account, sorted by StartDate. It then flattens
    ''' them into a new table in depth-first order, with each root followed by all its descendants.
    ''' </summary>
    Private Function LoadGridView(Optional ByVal bWithId As Boolean = True) As DataTable
        Dim ds As New DataSet
        Dim dtProj As New DataTable("tblTask")
        ' A copy is added because a DataTable can belong to only one DataSet at a time.
        ds.Tables.Add(objTasks.GetTaskDataTable(True, "", 0, strProjectId, "", "", "", "", "", "", 0, 0, #1/1/1900#, #1/1/1900#, "", "", False, False, False, False, False, 0, 0, 0, "", "", 0, "", 0, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", strField, strJoin, "StartDate", "").Copy)
        ' dtProj gets its own schema. StartDate and DueDate are stored as strings here, and
        ' GetTask converts them back with CDate.
        Dim col5 As New DataColumn("TaskId")
        col5.DataType = System.Type.GetType("System.Guid")
        dtProj.Columns.Add(col5)

        Dim col0 As New DataColumn("CompletedPersentage")
        col0.DataType = System.Type.GetType("System.Int32")
        dtProj.Columns.Add(col0)

        Dim col1 As New DataColumn("TaskCode")
        col1.DataType = System.Type.GetType("System.String")
        dtProj.Columns.Add(col1)

        Dim col2 As New DataColumn("TaskName")
        col2.DataType = System.Type.GetType("System.String")
        dtProj.Columns.Add(col2)

        Dim col3 As New DataColumn("StartDate")
        col3.DataType = System.Type.GetType("System.String")
        dtProj.Columns.Add(col3)

        Dim col4 As New DataColumn("DueDate")
        col4.DataType = System.Type.GetType("System.String")
        dtProj.Columns.Add(col4)

        Dim col6 As New DataColumn("ParentTaskId")
        col6.DataType = System.Type.GetType("System.Guid")
        dtProj.Columns.Add(col6)

        ' Links each TaskId to the rows whose ParentTaskId points at it. False means no
        ' constraints are created, so a ParentTaskId with no matching row does not throw. Such a
        ' row is neither a root nor reachable as a child, so it does not appear.
        If Not ds.Relations.Contains("SelfRefenceRelation") Then
            ds.Relations.Add("SelfRefenceRelation", ds.Tables(0).Columns("TaskId"), ds.Tables(0).Columns("ParentTaskId"), False)
        End If

        Dim i As Integer = 0

        For Each rw As DataRow In ds.Tables(0).Rows
            ' An all-zero Guid (Guid.Empty) in ParentTaskId marks a top-level task.
            If rw.Item("ParentTaskId").ToString = "00000000-0000-0000-0000-000000000000" Then
                Dim newRow As DataRow = dtProj.NewRow()
                Dim strSpace As String = ""
                newRow("TaskId") = rw.Item("TaskId")
                newRow("CompletedPersentage") = rw.Item("CompletedPersentage")
                newRow("TaskCode") = rw.Item("TaskCode")
                ' A task that has children is shown bold and underlined. A leaf task shows its
                ' name plainly.
                If (rw.GetChildRows("SelfRefenceRelation").Count > 0) Then
                    newRow("TaskName") = "<b><u>" & HttpUtility.HtmlEncode(rw.Item("TaskName")) & "</u></b>"
                Else
                    newRow("TaskName") = HttpUtility.HtmlEncode(rw.Item("TaskName"))
                End If
                newRow("StartDate") = rw.Item("StartDate")
                newRow("DueDate") = rw.Item("DueDate")
                newRow("ParentTaskId") = rw.Item("ParentTaskId")
                dtProj.Rows.Add(newRow)
                ' Descendants are inserted directly after their root. For root A with child B and
                ' grandchild C, the order is A, B (one indent), C (two indents).
                Call RecursivelyLoadGrid(rw, dtProj, strSpace)
            End If
            i += 1
        Next


        If bWithId = False Then
            dtProj.Columns.RemoveAt(0)
            dtProj.Columns.RemoveAt(8)
        End If
        Return dtProj
    End Function

    ''' <summary>
    ''' Walks the children of oDataRow and adds each one followed by its own subtree. sSpace is only
    ''' read, and each level passes a longer sChildSpace down.
    ''' </summary>
    Private Sub RecursivelyLoadGrid(ByVal oDataRow As DataRow, ByRef objDataTable As DataTable, ByRef sSpace As String)
        Dim sChildSpace As String = sSpace & strSpace
        For Each rw As DataRow In oDataRow.GetChildRows("SelfRefenceRelation")
            Dim newRow As DataRow = objDataTable.NewRow()
            newRow("TaskId") = rw.Item("TaskId")
            newRow("CompletedPersentage") = rw.Item("CompletedPersentage")
            newRow("TaskCode") = rw.Item("TaskCode")
            ' For a parent task the indentation sits inside the bold tag but outside the
            ' underline, so the spaces are not underlined.
            If (rw.GetChildRows("SelfRefenceRelation").Count > 0) Then
                newRow("TaskName") = "<b>" & sChildSpace & "<u>" & HttpUtility.HtmlEncode(rw.Item("TaskName")) & "</u></b>"
            Else
                newRow("TaskName") = sChildSpace & HttpUtility.HtmlEncode(rw.Item("TaskName"))
            End If
            newRow("StartDate") = rw.Item("StartDate")
            newRow("DueDate") = rw.Item("DueDate")
            newRow("ParentTaskId") = rw.Item("ParentTaskId")
            objDataTable.Rows.Add(newRow)
            Call RecursivelyLoadGrid(rw, objDataTable, sChildSpace)
        Next
    End Sub


    ''' <summary>
    ''' Returns the HTML-encoded full names of the task's team members, joined by ", ". Three
    ''' members give "A, B, C", and a task with no team returns "".
    ''' </summary>
    Private Function AssignEmployee(ByVal gudTaskId As Guid) As String
        Dim resp As String = ""
        Dim i As Integer = 0
        Dim arTaskTeam As New ArrayList
        Dim objTaskTeam As New TaskTeam
        arTaskTeam = objTaskTeams.GetTaskTeams(True, "", gudTaskId.ToString, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "")
        For Each objTaskTeam In arTaskTeam
            ' The separator is skipped after the last item, so the string never ends in a comma.
            resp = resp & HttpUtility.HtmlEncode(objTaskTeam.Employee.FullName) & IIf(i = arTaskTeam.Count - 1, "", ", ")
            i = i + 1
        Next
        Return resp
    End Function

End Class
