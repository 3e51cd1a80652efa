' Builds a filtered employee report page. On first load it fills department, location and role
' drop-downs, each headed by an "<All>" entry with an all-zero GUID, plus a three-option status
' radio list. On search it copies those selections into the string fields, turns them into a
' SELECT over tblAllEmployeesReport, and binds the rows to the local report viewer. SetValue must
' run before DataGrid, because GetSQL reads only the fields, and a new page instance starts them
' empty on every request. Every query is limited to the account of the employee held in session.
Imports TTS
Imports System.Data
Imports System.Web.UI
Imports Microsoft.Reporting.WebForms

Public Class AllEmployeesReport
    Inherits System.Web.UI.Page

    Private ds As DataSet
    ''' <summary>
    ''' Selected filter values as GUID strings, filled by SetValue during the search click of the
    ''' same request.
    ''' </summary>
    Dim strDepartmentId As String = ""
    Dim strRoleId As String = ""
    Dim strLocationId As String = ""
    Dim strStatusId As String = ""
    Dim strEmployeeId As String = ""

    ''' <summary>
    ''' Runs on every request, including postbacks. The session check comes before any control or
    ''' session employee is used. Header setup and script registration repeat each time, while
    ''' navigation, menu and list filling happen only on first load, so postbacks keep the user's
    ''' selections from view state.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        Call LoadTag()
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        If Not IsPostBack Then

            ' Controls are found by ID and cast to their concrete types; if one is missing, the
            ' cast yields Nothing and the following member access throws.
            Dim NavTag As UserControl = CType(Page.FindControl("tagNavigation"), UserControl)
            Dim objNavigation As NavigationTag = CType(NavTag, NavigationTag)
            With objNavigation
                .AddLink("All Employees Report", "AllEmployeesReport.aspx")
            End With

            Dim objTagMenu As UserControl = CType(Page.FindControl("tagMenu"), UserControl)
            Dim MenuTag As MenuTag = CType(objTagMenu, MenuTag)
            MenuTag.strMenuId = "0b24c10a-5beb-4e67-b2af-53fbadfcbb0c"
            MenuTag.strMenuItem = "Administrator"
            MenuTag.strMenuSub = "All Employees Report"
            Call DepartmentDropDown()
            Call LocationDropDown()
            Call RoleDropDown()
            Call FillStatusStatusRadioList()

        End If
    End Sub

    Private Sub LoadTag()
        Dim objTagStartTags As UserControl = CType(Page.FindControl("tagStartTags"), UserControl)
        Dim Starttag As StartTags = CType(objTagStartTags, StartTags)
        Call Starttag.SetFilePrivileges()

        Dim objTagHeader As UserControl = CType(Page.FindControl("tagHeader"), UserControl)
        Dim HeaderTag As HeaderTag = CType(objTagHeader, HeaderTag)
        HeaderTag.strHeader = "All Employees Report"

        Dim objTagFormA As UserControl = CType(Page.FindControl("tagFormA"), UserControl)
        Dim FormA As FormTagA = CType(objTagFormA, FormTagA)
        FormA.strHeader = "All Employees Report"

        Dim objTagFormC As UserControl = CType(Page.FindControl("tagFormC"), UserControl)
        Dim FormC As FormTagC = CType(objTagFormC, FormTagC)
        FormC.strHeader = "All Employees Report"

    End Sub

    Private Sub LocationDropDown()

        Dim objLocation As New TTS.Location
        Dim objLocations As New Locations
        Dim ocol As New ArrayList
        ' Fetches the locations for the current account; apart from the account ID, every argument
        ' is a fixed empty string, zero or the 1/1/1900 date.
        ocol = objLocations.GetLocations(True, "", 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "")

        ' Inserted at index 0 so "<All>" is the default choice; its all-zero GUID is the value
        ' GetSQL tests to leave the location condition out.
        objLocation.LocationId = New Guid("00000000-0000-0000-0000-000000000000")
        objLocation.Name = "<All>"
        ocol.Insert(0, objLocation)

        ddlocation.DataSource = ocol
        ddlocation.DataValueField = "LocationId"
        ddlocation.DataTextField = "Name"
        ddlocation.DataBind()

    End Sub

    Private Sub RoleDropDown()

        Dim objRole As New Role
        Dim objRoles As New Roles
        Dim ocol As New ArrayList
        ' Roles are fetched without the account ID, unlike departments and locations.
        ocol = objRoles.GetRoles("", "", "", "", False, True, False)

        objRole.RoleId = New Guid("00000000-0000-0000-0000-000000000000")
        objRole.Name = "<All>"
        ocol.Insert(0, objRole)

        ddRole.DataSource = ocol
        ddRole.DataValueField = "RoleId"
        ddRole.DataTextField = "Name"
        ddRole.DataBind()

    End Sub

    Private Sub DepartmentDropDown()

        Dim objDepartment As New TTS.Department
        Dim objDepartments As New Departments
        Dim ocol As New ArrayList
        ocol = objDepartments.GetDepartments(True, "", 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "")

        objDepartment.DepartmentId = New Guid("00000000-0000-0000-0000-000000000000")
        objDepartment.Name = "<All>"
        ocol.Insert(0, objDepartment)

        ddDepartment.DataSource = ocol
        ddDepartment.DataValueField = "DepartmentId"
        ddDepartment.DataTextField = "Name"
        ddDepartment.DataBind()

    End Sub

    ''' <summary>
    ''' Built locally rather than loaded. "Both" carries the all-zero GUID, so no status condition
    ''' is added for it, while the other two GUIDs are compared directly with StatusId.
    ''' </summary>
    Private Sub FillStatusStatusRadioList()

        Dim objStatus As New TTS.Status
        Dim objStatus1 As New TTS.Status
        Dim objStatus2 As New TTS.Status
        Dim ocol As New ArrayList

        objStatus.StatusId = New Guid("00000000-0000-0000-0000-000000000000")
        objStatus.Name = "Both"
        ocol.Add(objStatus)

        objStatus1.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        objStatus1.Name = "Enable"
        ocol.Add(objStatus1)

        objStatus2.StatusId = New Guid("c641060a-18cc-4b9d-8ff5-c4a602d22477")
        objStatus2.Name = "Disabled"
        ocol.Add(objStatus2)

        radStatus.DataSource = ocol
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        radStatus.SelectedIndex = 0
        radStatus.DataBind()

    End Sub

    ''' <summary>
    ''' A list with no items falls back to the all-zero GUID, so its condition is skipped instead of
    ''' reading SelectedItem.
    ''' </summary>
    Private Sub SetValue()
        strDepartmentId = If(ddDepartment.Items.Count > 0, ddDepartment.SelectedItem.Value, "00000000-0000-0000-0000-000000000000")
        strLocationId = If(ddlocation.Items.Count > 0, ddlocation.SelectedItem.Value, "00000000-0000-0000-0000-000000000000")
        strRoleId = If(ddRole.Items.Count > 0, ddRole.SelectedItem.Value, "00000000-0000-0000-0000-000000000000")
        strStatusId = If(radStatus.Items.Count > 0, radStatus.SelectedItem.Value, "00000000-0000-0000-0000-000000000000")

    End Sub

    ''' <summary>
    ''' Points the viewer at the local RDLC file, loads rows using GetSQL and replaces the data
    ''' sources. The source name "dsReport" has to match the data set name in the report definition.
    ''' Any failure is stored in session before redirecting to the error page.
    ''' </summary>
    Private Sub DataGrid()

        Dim objReport As New Report

        Try

            rv.ProcessingMode = ProcessingMode.Local
            rv.LocalReport.ReportPath = Server.MapPath("~/AllEmployeesReport.rdlc")
            Dim ds1 As dsReport = objReport.GetData(GetSQL, "tblAllEmployeesReport")
            Dim rptDataSource As New ReportDataSource("dsReport", ds1.Tables("tblAllEmployeesReport"))
            ' Cleared first so repeated searches do not stack a second source under the same name.
            rv.LocalReport.DataSources.Clear()
            rv.LocalReport.DataSources.Add(rptDataSource)

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try


    End Sub

    ''' <summary>
    ''' Each chosen filter adds a condition with its quotes doubled, joined by " and ". Example:
    ''' department D chosen, other lists on "&lt;All&gt;", status "Both" gives SELECT * FROM
    ''' tblAllEmployeesReport where DepartmentId = 'D' and AccountId = 'A' and StatusId &lt;&gt; the
    ''' excluded status.
    ''' </summary>
    Private Function GetSQL() As String
        Dim str As String = ""
        Dim strQuery As String

        strQuery = "SELECT * FROM   tblAllEmployeesReport"
        If strDepartmentId <> "00000000-0000-0000-0000-000000000000" Then
            str += IIf(str = "", "", " and ")
            str += " DepartmentId = '" & strDepartmentId.Replace("'", "''") & "'"
        End If

        If strLocationId <> "00000000-0000-0000-0000-000000000000" Then
            str += IIf(str = "", "", " and ")
            str += " LocationId = '" & strLocationId.Replace("'", "''") & "'"
        End If

        If strRoleId <> "00000000-0000-0000-0000-000000000000" Then
            str += IIf(str = "", "", " and ")
            str += " RoleId = '" & strRoleId.Replace("'", "''") & "'"
        End If

        If strStatusId <> "00000000-0000-0000-0000-000000000000" Then
            str += IIf(str = "", "", " and ")
            str += " StatusId = '" & strStatusId.Replace("'", "''") & "'"
        End If


        ' The account condition is always appended, so str is never empty at the end and the where
        ' keyword is always added.
        str += IIf(str = "", "", " and ")
        str += " AccountId = '" & Session("ses_objEmployee").AccountId.ToString & "'"

        str += IIf(str = "", "", " and ")
        ' This one status is always filtered out, even when "Both" is selected.
        str += " StatusId <>  '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        ' No trailing space is needed after where because every condition begins with a space.
        strQuery += IIf(str = "", "", " where") & str

        Return strQuery

    End Function

    ''' <summary>
    ''' Reads the selections before building the report, since the fields hold nothing until
    ''' SetValue runs.
    ''' </summary>
    Private Sub btnsearch_Click(sender As Object, e As EventArgs) Handles btnsearch.Click
        SetValue()
        Call DataGrid()
    End Sub

    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    ''' <summary>
    ''' A plain redirect to this page is not a postback, so the lists are refilled and every filter
    ''' returns to its first entry.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Response.Redirect("AllEmployeesReport.aspx")
    End Sub
End Class
