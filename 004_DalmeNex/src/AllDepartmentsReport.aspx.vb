' Serves a report page where a signed-in user picks a department and a status, then sees a local
' RDLC report of matching rows. Page_Load sends users without a session object to Login.aspx and
' sets up the page tags. On the first request it also binds the department dropdown and the status
' radio list. The search button runs SetValue, which copies the selections into the two page
' fields. DataGrid then gets the query text from GetSQL, which reads those fields, and binds the
' fetched table to the report viewer.
Imports System.Collections
Imports System.Web.UI
Imports TTS
Imports Microsoft.Reporting.WebForms


Public Class AllDepartmentsReport : Inherits System.Web.UI.Page
    Private ds As DataSet
    Dim strDepartmentId As String = ""
    Dim strStatusId As String = ""
    Private objReport As New Report
   
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim tagNavigation As NavigationTag
        Dim tagMenu As MenuTag
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        Call LoadTag()
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        ' The lists are bound only on the first request, so on postback view state keeps their
        ' items and the user's selection for SetValue to read.
        If Not IsPostBack Then
            tagNavigation = Page.FindControl("tagNavigation")
            With tagNavigation
                .AddLink("All Departments Report", "AllDepartmentsReport.aspx")
            End With
            tagMenu = Page.FindControl("tagMenu")
            With tagMenu
                .strMenuId = "0b24c10a-5beb-4e67-b2af-53fbadfcbb0c"
                .strMenuItem = "Administrator"
                .strMenuSub = "All Departments Report"
            End With
            Call DepartmentDropDown()
            FillStatusStatusRadioList()
        End If
    End Sub
    Private Sub LoadTag()
        Dim tagStartTags As StartTags = Page.FindControl("tagStartTags")
        tagStartTags.SetFilePrivileges()

        Dim tagHeader As HeaderTag
        tagHeader = Page.FindControl("tagHeader")
        With tagHeader
            .strHeader = "All Departments Report"
        End With

        Dim tagFormA As FormTagA = Page.FindControl("tagFormA")
        With tagFormA
            .strHeader = "All Departments Report"
        End With

        Dim tagFormC As FormTagC = Page.FindControl("tagFormC")
        With tagFormC
            .strHeader = "All Departments Report"
        End With
    End Sub
    Private Sub DepartmentDropDown()
        Dim objDepartments As New Departments
        Dim objAllDepartment As New TTS.Department
        Dim AllDepartments As New ArrayList
        ' Departments are limited to the signed-in employee's account.
        AllDepartments = objDepartments.GetDepartments(True, "", 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "")
        With objAllDepartment
            .DepartmentId = New Guid("00000000-0000-0000-0000-000000000000")
            .Name = "<All>"
        End With
        ' Inserting at index 0 makes "<All>" the default entry, and its id is the one GetSQL
        ' treats as no department filter.
        AllDepartments.Insert(0, objAllDepartment)
        ddDepartment.DataSource = AllDepartments
        ddDepartment.DataValueField = "DepartmentId"
        ddDepartment.DataTextField = "Name"
        ddDepartment.DataBind()
    End Sub
    ''' <summary>
    ''' The status choices are fixed in code rather than loaded. "Both" carries the same no-filter
    ''' id as "&lt;All&gt;" and is the first entry.
    ''' </summary>
    Private Sub FillStatusStatusRadioList()
        Dim objStatus As New TTS.Status
        Dim objStatusEnable As New TTS.Status
        Dim objStatusDeactivate As New TTS.Status
        Dim Statuss As New ArrayList

        With objStatus
            .StatusId = New Guid("00000000-0000-0000-0000-000000000000")
            .Name = "Both"
        End With
        Statuss.Add(objStatus)
        With objStatusEnable
            .StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            .Name = "Enable"
        End With
        Statuss.Add(objStatusEnable)
        With objStatusDeactivate
            .StatusId = New Guid("c641060a-18cc-4b9d-8ff5-c4a602d22477")
            .Name = "Disabled"
        End With
        Statuss.Add(objStatusDeactivate)

        radStatus.DataSource = Statuss
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub
    Private Sub SetValue()
    
        ' An empty list falls back to the no-filter id, so GetSQL adds no clause for that control.
        strDepartmentId = If(ddDepartment.Items.Count > 0, ddDepartment.SelectedItem.Value, "00000000-0000-0000-0000-000000000000")
        strStatusId = If(radStatus.Items.Count > 0, radStatus.SelectedItem.Value, "00000000-0000-0000-0000-000000000000")

    End Sub
    Private Sub DataGrid()
        Try
            ' Any exception while loading is stored in the session and the user is redirected to
            ' ErrorPage.aspx, so the viewer is never left half bound.
            rv.ProcessingMode = ProcessingMode.Local
            rv.LocalReport.ReportPath = Server.MapPath("AllDepartmentsReport.rdlc")
            Dim rds As ReportDataSource
            Dim ds As dsReport = objReport.GetData(GetSQL, "tblAllDepartmentsReport")

            rds = New ReportDataSource("dsReport", ds.Tables("tblAllDepartmentsReport"))

            ' Clearing first keeps exactly one "dsReport" source when the user searches more than
            ' once.
            rv.LocalReport.DataSources.Clear()
            rv.LocalReport.DataSources.Add(rds)

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
    ''' <summary>
    ''' Department D, status Both and account A give "select ID,COde,Name from
    ''' tblAllDepartmentsReport where DepartmentId = 'D' and AccountId = 'A'". Single quotes in the
    ''' selected values are doubled before they are placed in the text.
    ''' </summary>
    Private Function GetSQL() As String
        Dim strSQL As String = "select ID,COde,Name from tblAllDepartmentsReport"
        Dim strWhere As String = ""
        If strDepartmentId <> "00000000-0000-0000-0000-000000000000" Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere &= " DepartmentId = '" & strDepartmentId.Replace("'", "''") & "'"
        End If
        If strStatusId <> "00000000-0000-0000-0000-000000000000" Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere &= " StatusId = '" & strStatusId.Replace("'", "''") & "'"
        End If

        ' The account clause is always appended, so every query is limited to the user's account
        ' and the where keyword is always added below.
        strWhere += IIf(strWhere = "", "", " and ")
        strWhere &= " AccountId = '" & Session("ses_objEmployee").AccountId.ToString & "'"

        strSQL = strSQL + IIf(strWhere = "", "", " where") + strWhere
        Return strSQL
    End Function
    Private Sub btnsearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnsearch.Click
        
        Call SetValue()
        Call DataGrid()
     
    End Sub

    Private Sub btnback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    ''' <summary>
    ''' Reloading the page by URL rather than by postback rebinds both lists and resets the
    ''' selections to their defaults.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Response.Redirect("AllDepartmentsReport.aspx")
    End Sub
End Class
