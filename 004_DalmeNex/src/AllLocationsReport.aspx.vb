' Renders a location report for the signed-in employee's account in a local ReportViewer, filtered
' by a location drop-down and a status radio list. Page_Load checks the session, sets up the
' shared header, form and menu controls, and on first load only fills both lists, each with an
' empty-GUID entry that means no filter. A search click must run SetValue before DataGrid, because
' GetSQL reads the two fields SetValue fills and turns them into the WHERE clause of the report
' query.
Imports TTS
Imports Microsoft.Reporting.WebForms
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class AllLocationsReport
    Inherits System.Web.UI.Page
    Dim dt As DataTable
    ''' <summary>
    ''' These hold the chosen filter values for the current request only. SetValue fills them and
    ''' GetSQL reads them, so they stay empty until a search runs.
    ''' </summary>
    Dim strLocationId As String = ""
    Dim strStatusId As String = ""

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Without an object type in session, the visitor is sent to the login page before any
        ' control is touched.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        LoadTag()
        ' This is registered on every load, postbacks included, so the client-side table setup
        ' runs again after each search.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        ' The lists are filled only on first load, so a search postback keeps the user's chosen
        ' location and status instead of rebinding them to the defaults.
        If Not IsPostBack Then
            Dim tmpNavigation As UserControl = Page.FindControl("tagNavigation")
            Dim objNavigation As NavigationTag = tmpNavigation
            With objNavigation
                .AddLink("All Locations Report", "AllLocationsReport.aspx")
            End With

            Dim tmpMenu As UserControl = Page.FindControl("tagMenu")
            Dim objMenu As MenuTag = tmpMenu
            objMenu.strMenuId = "0b24c10a-5beb-4e67-b2af-53fbadfcbb0c"
            objMenu.strMenuItem = "Administrator"
            objMenu.strMenuSub = "All Locations Report"
            LocationDropDown()
            FillStatusStatusRadioList()
        End If
    End Sub
    Private Sub LoadTag()
        Dim tmpStartTags As UserControl = Page.FindControl("tagStartTags")
        Dim objStartTags As StartTags = tmpStartTags
        objStartTags.SetFilePrivileges()

        Dim tmpHeader As UserControl = Page.FindControl("tagHeader")
        Dim objHeader As HeaderTag = tmpHeader
        objHeader.strHeader = "All Locations Report"

        Dim tmpFormA As UserControl = Page.FindControl("tagFormA")
        Dim objFormA As FormTagA = tmpFormA
        objFormA.strHeader = "All Locations Report"

        Dim tmpFormC As UserControl = Page.FindControl("tagFormC")
        Dim objFormC As FormTagC = tmpFormC
        objFormC.strHeader = "Report"

    End Sub
    Private Sub LocationDropDown()
        Dim myLocation As New TTS.Location
        Dim myLocations As New TTS.Locations
        Dim alLocations As ArrayList = New ArrayList
        ' Only the employee's account ID narrows the location list; the other arguments are passed
        ' as blanks or fixed values.
        alLocations = myLocations.GetLocations(True, "", 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "")

        With myLocation
            ' The <All> row uses the empty GUID and is inserted at index 0, so it is the default
            ' choice and GetSQL adds no location condition for it.
            .LocationId = New Guid("00000000-0000-0000-0000-000000000000")
            .Name = "<All>"
        End With
        alLocations.Insert(0, myLocation)

        ddlocation.DataSource = alLocations
        ddlocation.DataValueField = "LocationId"
        ddlocation.DataTextField = "Name"
        ddlocation.DataBind()
    End Sub

    Private Sub FillStatusStatusRadioList()

        Dim myStatusBoth As New TTS.Status
        Dim myStatusEnable As New TTS.Status
        Dim myStatusDisable As New TTS.Status
        Dim alStatusList As ArrayList = New ArrayList

        ' Both carries the empty GUID, which GetSQL treats as no status filter, and SelectedIndex
        ' 0 below makes it the default.
        With myStatusBoth
            .StatusId = New Guid("00000000-0000-0000-0000-000000000000")
            .Name = "Both"
        End With
        alStatusList.Add(myStatusBoth)

        With myStatusEnable
            .StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            .Name = "Enable"
        End With
        alStatusList.Add(myStatusEnable)

        With myStatusDisable
            .StatusId = New Guid("c641060a-18cc-4b9d-8ff5-c4a602d22477")
            .Name = "Disabled"
        End With

        alStatusList.Add(myStatusDisable)

        radStatus.DataSource = alStatusList
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub
    Private Sub SetValue()

        ' With an empty list the empty GUID is used, which GetSQL again reads as no filter.
        strLocationId = If(ddlocation.Items.Count > 0, ddlocation.SelectedItem.Value, "00000000-0000-0000-0000-000000000000")
        strStatusId = If(radStatus.Items.Count > 0, radStatus.SelectedItem.Value, "00000000-0000-0000-0000-000000000000")

    End Sub

    Private Sub DataGrid()

        Dim myReportUtil As Report = New Report()
        Dim reportDS As dsReport
        Dim rptShowAllLocations As ReportDataSource

        Try
            rv.ProcessingMode = ProcessingMode.Local
            rv.LocalReport.ReportPath = Server.MapPath("~/AllLocationsReport.rdlc")

            reportDS = myReportUtil.GetData(GetSQL(), "tblAllLocationsReport")
            ' The name dsReport must match the dataset name inside the RDLC file, or the report
            ' finds no data.
            rptShowAllLocations = New ReportDataSource("dsReport", reportDS.Tables("tblAllLocationsReport"))

            ' Clearing first keeps repeated searches from stacking several data sources on the
            ' report.
            rv.LocalReport.DataSources.Clear()
            rv.LocalReport.DataSources.Add(rptShowAllLocations)
        Catch ex As Exception
            ' Any failure is handed to the error page through the session rather than shown on
            ' this page.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
            Exit Sub
        End Try
    End Sub
    Private Function GetSQL() As String

        Dim strSQLSelect As String = "SELECT LocationID, LocationName FROM   tblAllLocationsReport"
        Dim strSQLWhere As String = ""

        ' Each filter is skipped when it holds the empty GUID. For example, location X with status
        ' Both gives " where LocId = 'X' and  AccountId = '...' and  StatusId <> '...'".
        If strLocationId <> "00000000-0000-0000-0000-000000000000" Then
            strSQLWhere += IIf(strSQLWhere = "", "", " and ")
            strSQLWhere += " LocId = '" & strLocationId.Replace("'", "''") & "'"
        End If

        If strStatusId <> "00000000-0000-0000-0000-000000000000" Then
            strSQLWhere += IIf(strSQLWhere = "", "", " and ")
            strSQLWhere += " StatusId = '" & strStatusId.Replace("'", "''") & "'"
        End If

        ' The account condition and the excluded status are added on every call, so the WHERE
        ' clause is never empty and results stay within the employee's account.
        strSQLWhere += IIf(strSQLWhere = "", "", " and ")
        strSQLWhere += " AccountId = '" & Session("ses_objEmployee").AccountId.ToString.Replace("'", "''") & "'"

        strSQLWhere += IIf(strSQLWhere = "", "", " and ")
        strSQLWhere += " StatusId <>  '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"

        ' strSQLWhere already begins with a space, so " where" needs no trailing space.
        strSQLSelect = strSQLSelect + IIf(strSQLWhere = "", "", " where") + strSQLWhere

        Return strSQLSelect
    End Function

    Private Sub btnsearch_Click(sender As Object, e As EventArgs) Handles btnsearch.Click
        SetValue()
        DataGrid()
    End Sub

    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Reloading the page with a plain request resets both filters to their defaults.
        Response.Redirect("AllLocationsReport.aspx")
    End Sub
End Class
