Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Public Class Gantt
    Inherits System.Web.UI.Page

    Private objTask As New TTS.Task
    Private objTasks As New TTS.Tasks
    ''' <summary>
    ''' Replaced in Page_Load by the project looked up from the query string; its AccountId gates
    ''' access and its ProjectName feeds both headers.
    ''' </summary>
    Private objProject As New TTS.Project
    Private objProjects As New TTS.Projects
    Private strProjectId As String = ""
    Private objTaskTeams As New TTS.TaskTeams
    Private objTaskTeam As TTS.TaskTeam


    ''' <summary>
    ''' GetTask and LoadGridView read these seven columns by name, and the self-relation needs
    ''' TaskId and ParentTaskId.
    ''' </summary>
    Private strField() As String = New String(6) {"tblTask.TaskId", "tblTask.CompletedPersentage", "tblTask.TaskCode", "tblTask.TaskName", "tblTask.StartDate", "tblTask.DueDate", "tblTask.ParentTaskId"}
    Private strJoin() As String = New String() {}
    ''' <summary>
    ''' One indentation step of three non-breaking spaces, added per nesting level in
    ''' RecursivelyLoadGrid.
    ''' </summary>
    Private Const strSpace As String = "&nbsp;&nbsp;&nbsp;"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        strProjectId = Request.QueryString("ProjectId")
        ' In VB, comparing a String to Nothing is also true for "", so a missing or an empty
        ' ProjectId is refused alike.
        If strProjectId = Nothing Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        Try
            objProject = objProjects.GetById(strProjectId)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' The project must belong to the same account as the logged-in employee; otherwise the
        ' response ends with the refusal text.
        If objProject.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        ' LoadTag runs on every request, postbacks included, so the header labels are always set
        ' before the child controls' Load.
        LoadTag()

        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        ' Navigation, menu and the chart script are set up only on the first load; a postback does
        ' not register the chart script again.
        If IsPostBack = False Then
            With CType(Page.FindControl("tagNavigation"), NavigationTag)
                .AddLink("Project", "Project.aspx")
                .AddLink("Gantt Chart", "Gantt.aspx?ProjectId=" & strProjectId)
            End With

            With CType(Page.FindControl("tagMenu"), MenuTag)
                .strMenuId = "f07577ad-5e6d-49cc-a2e8-c4545860786f"
                .strMenuItem = "Project"
            End With

            ScriptManager.RegisterStartupScript(Me, Me.GetType(), "", GetTaskString, True)
        End If
    End Sub

    Private Sub LoadTag()
        With CType(Page.FindControl("tagStartTags"), StartTags)
            .SetFilePrivileges()
        End With

        With CType(Page.FindControl("tagHeader"), HeaderTag)
            .strHeader = objProject.ProjectName & " - Gantt Chart"
        End With

        With CType(Page.FindControl("tagFormC"), FormTagC)
            .strHeader = objProject.ProjectName & " - Gantt Chart"
        End With
    End Sub

    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("Project.aspx")
    End Sub

    ''' <summary>
    ''' The result is a single script, for example "var g = new
    ''' Gantt(document.all.GanttChart);g.AddTaskDetail(new Task(...));g.Draw();", with one
    ''' AddTaskDetail per task in tree order.
    ''' </summary>
    Private Function GetTaskString()
        Dim strTask As String = "var g = new Gantt(document.all.GanttChart);"
        GetTask(strTask)
        strTask = strTask & "g.Draw();"
        Return strTask
    End Function

    ''' <summary>
    ''' The blank separator rows from LoadGridView hold DBNull dates, so CDate throws and the empty
    ''' Catch skips them, as it skips any other row that fails to convert. Names arrive already
    ''' HTML-encoded, with indentation and markup, and are then JavaScript-encoded. Dates use the
    ''' server's short date format. AssignEmployee is queried once per task.
    ''' </summary>
    Private Sub GetTask(ByRef strTask As String)
        Dim objDT As New DataTable
        objDT = LoadGridView()
        If objDT.Rows.Count > 0 Then
            For iRowCount As Integer = 0 To objDT.Rows.Count - 1
                Try
                    strTask = strTask & "g.AddTaskDetail(new Task('" & CDate(objDT.Rows(iRowCount).Item("StartDate")).ToShortDateString & "', '" & CDate(objDT.Rows(iRowCount).Item("DueDate")).ToShortDateString & "', '" & HttpUtility.JavaScriptStringEncode(objDT.Rows(iRowCount).Item("TaskName").ToString()) & "', '" & HttpUtility.JavaScriptStringEncode(AssignEmployee(objDT.Rows(iRowCount).Item("TaskId"))) & "'," & objDT.Rows(iRowCount).Item("CompletedPersentage") & "));"
                Catch ex As Exception

                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds a flat table in tree order: each top-level task, then a blank row, then its
    ''' descendants depth-first, each followed by a blank row. Source rows come ordered by
    ''' StartDate, so siblings keep that order.
    ''' </summary>
    Private Function LoadGridView(Optional ByVal bWithId As Boolean = True) As DataTable
        Dim objDS As New DataSet
        Dim objDT As New DataTable("tblTask")

        ' Copy gives a table owned by no DataSet, which Tables.Add requires.
        objDS.Tables.Add(objTasks.GetTaskDataTable(True, , , strProjectId, , , , , , , , , , , , , False, False, False, False, False, , , , , , , , , , , , , , , , , Session("ses_objEmployee").AccountId.ToString, , , , , , , , , , , , strField, strJoin, "StartDate").Copy)

        'Populate DataTable
        Dim objColumnTaskId As New DataColumn("TaskId")
        objColumnTaskId.DataType = System.Type.GetType("System.Guid")
        objDT.Columns.Add(objColumnTaskId)

        Dim objColumnCompletedPersentage As New DataColumn("CompletedPersentage")
        objColumnCompletedPersentage.DataType = System.Type.GetType("System.Int32")
        objDT.Columns.Add(objColumnCompletedPersentage)

        Dim objColumnTaskCode As New DataColumn("TaskCode")
        objColumnTaskCode.DataType = System.Type.GetType("System.String")
        objDT.Columns.Add(objColumnTaskCode)

        Dim objColumnTaskName As New DataColumn("TaskName")
        objColumnTaskName.DataType = System.Type.GetType("System.String")
        objDT.Columns.Add(objColumnTaskName)

        Dim objColumnStartDate As New DataColumn("StartDate")
        ' Dates are stored as text here; GetTask turns them back into dates with CDate.
        objColumnStartDate.DataType = System.Type.GetType("System.String")
        objDT.Columns.Add(objColumnStartDate)

        Dim objColumnDueDate As New DataColumn("DueDate")
        objColumnDueDate.DataType = System.Type.GetType("System.String")
        objDT.Columns.Add(objColumnDueDate)

        Dim objColumnParentTaskId As New DataColumn("ParentTaskId")
        objColumnParentTaskId.DataType = System.Type.GetType("System.Guid")
        objDT.Columns.Add(objColumnParentTaskId)

        If objDS.Relations.Contains("SelfRefenceRelation") = False Then
            ' createConstraints is False, so no key constraints are built and a ParentTaskId that
            ' matches no fetched TaskId does not raise.
            objDS.Relations.Add("SelfRefenceRelation", objDS.Tables(0).Columns("TaskId"), objDS.Tables(0).Columns("ParentTaskId"), False)
        End If


        Dim iRowCount As Integer = 0
        For Each objDR As DataRow In objDS.Tables(0).Rows
            ' Only rows whose ParentTaskId string equals this literal are roots; any other row is
            ' output only when reached from its parent, so a task whose parent was not fetched
            ' never appears.
            If objDR.Item("ParentTaskId").ToString = "00000000-0000-0000-0000-000000000000" Then
                'Add parent row 
                Dim objRow As DataRow = objDT.NewRow
                Dim strSpaces As String = ""


                objRow.Item("TaskId") = objDR.Item("TaskId")
                objRow.Item("CompletedPersentage") = objDR.Item("CompletedPersentage")
                objRow.Item("TaskCode") = objDR.Item("TaskCode")
                ' A task that has children gets a bold, underlined name.
                If objDR.GetChildRows("SelfRefenceRelation").Count > 0 Then
                    objRow.Item("TaskName") = "<b><u>" & HttpUtility.HtmlEncode(objDR.Item("TaskName")) & "</u></b>"
                Else
                    objRow.Item("TaskName") = HttpUtility.HtmlEncode(objDR.Item("TaskName"))
                End If

                objRow.Item("StartDate") = objDR.Item("StartDate")
                objRow.Item("DueDate") = objDR.Item("DueDate")
                objRow.Item("ParentTaskId") = objDR.Item("ParentTaskId")
                objDT.Rows.Add(objRow)

                Dim objEmptyRow As DataRow = objDT.NewRow
                objDT.Rows.Add(objEmptyRow)

                'Add only child rows of the parent
                RecursivelyLoadGrid(objDR, objDT, strSpaces)
            End If
            iRowCount = iRowCount + 1
        Next

        If bWithId = False Then
            objDT.Columns.RemoveAt(0)
            objDT.Columns.RemoveAt(8)
        End If
        Return objDT
    End Function

    ''' <summary>
    ''' sSpace is shared by reference across the recursion. A call with children adds one strSpace
    ''' and removes it after its loop, so siblings share one indent and the caller's indent is
    ''' restored. For example, a root's children get 18 characters of padding, grandchildren 36, and
    ''' after the grandchildren it drops back to 18.
    ''' </summary>
    Private Sub RecursivelyLoadGrid(ByVal oDataRow As DataRow, ByRef objDataTable As DataTable, ByRef sSpace As String)
        Dim ifSpaceOnes As Boolean = True
        For Each ChildRow As DataRow In oDataRow.GetChildRows("SelfRefenceRelation")
            Dim crow As DataRow = ChildRow

            Dim prow As DataRow = objDataTable.NewRow
            prow.Item("TaskId") = crow.Item("TaskId")
            prow.Item("CompletedPersentage") = crow.Item("CompletedPersentage")
            prow.Item("TaskCode") = crow.Item("TaskCode")
            ' The flag makes the indent grow once per call, not once per child; a call with no
            ' children neither adds nor removes.
            If ifSpaceOnes = True Then
                sSpace = sSpace & strSpace
                ifSpaceOnes = False
            End If
            If crow.GetChildRows("SelfRefenceRelation").Count > 0 Then
                ' The padding sits inside the bold tag but before the underline, so the spaces are
                ' not underlined.
                prow.Item("TaskName") = "<b>" & sSpace & "<u>" & HttpUtility.HtmlEncode(crow.Item("TaskName")) & "</u></b>"
            Else
                prow.Item("TaskName") = sSpace & HttpUtility.HtmlEncode(crow.Item("TaskName"))
            End If

            prow.Item("StartDate") = crow.Item("StartDate")
            prow.Item("DueDate") = crow.Item("DueDate")
            prow.Item("ParentTaskId") = crow.Item("ParentTaskId")
            objDataTable.Rows.Add(prow)

            Dim objEmptyrow As DataRow = objDataTable.NewRow
            objDataTable.Rows.Add(objEmptyrow)

            RecursivelyLoadGrid(crow, objDataTable, sSpace)
        Next
        If sSpace.Length > 0 And ifSpaceOnes = False Then
            sSpace = sSpace.Remove(sSpace.Length - strSpace.Length)
        End If
    End Sub

    ''' <summary>
    ''' Joins the HTML-encoded full names of the task's team with ", " between them, for example two
    ''' members give "A, B"; an empty team gives "".
    ''' </summary>
    Private Function AssignEmployee(ByVal gudTaskId As Guid) As String
        Dim strAssign As String = ""
        Dim iCount As Integer = 0

        Dim arlTaskTeam As New ArrayList
        Dim objTaskTeam As New TTS.TaskTeam
        arlTaskTeam = objTaskTeams.GetTaskTeams(True, , gudTaskId.ToString, , , , , , , , Session("ses_objEmployee").AccountId.ToString)
        For Each objTaskTeam In arlTaskTeam
            ' The separator is left off only after the item whose index equals Count - 1.
            strAssign = strAssign & HttpUtility.HtmlEncode(objTaskTeam.Employee.FullName) & (IIf(iCount = arlTaskTeam.Count - 1, "", ", "))
            iCount = iCount + 1
        Next
        Return strAssign
    End Function
End Class
