' Produces a local RDLC report of clients, filtered by client and by status. The first load fills
' the client drop-down and the status radio list. Each search copies the selections into page
' fields through SetValue, then DataGrid asks GetSQL for the query and binds the result to the
' report viewer. The filter fields are reset on every request, so SetValue must run before GetSQL
' in the same request.
Imports System.Data.SqlClient
Imports System.Web.UI
Imports Microsoft.Reporting.WebForms
Imports TTS

Public Class AllClientsReport
    Inherits System.Web.UI.Page

    Private ds As DataSet
    ''' <summary>
    ''' Filled by SetValue for GetSQL; the id given to the &lt;All&gt; and Both entries tells GetSQL
    ''' to skip that column's filter.
    ''' </summary>
    Private strClientId As String = ""
    Private strStatusId As String = ""
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
            Exit Sub
        Else
            LoadTag()
            ' Registered on every request, postbacks included, so the client-side table setup runs
            ' again after each round trip.
            ScriptManager.RegisterClientScriptBlock(Me.Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
            If Not IsPostBack Then
                'Page is not posted by user
                Dim nav As NavigationTag = CType(Page.FindControl("tagNavigation"), NavigationTag)
                nav.AddLink("All Clients Report", "AllClientsReport.aspx")

                Dim tag As MenuTag = CType(Page.FindControl("tagMenu"), MenuTag)
                tag.strMenuId = "0b24c10a-5beb-4e67-b2af-53fbadfcbb0c" 'Admin
                tag.strMenuItem = "Administrator"
                tag.strMenuSub = "All Clients Report"

                ClientDropDown()
                FillStatusStatusRadioList()
            End If
        End If

    End Sub
    Private Sub LoadTag()
        Dim startTag As StartTags = CType(Page.FindControl("tagStartTags"), StartTags)
        startTag.SetFilePrivileges()

        Dim head As HeaderTag = CType(Page.FindControl("tagHeader"), HeaderTag)
        head.strHeader = "All Clients Report"

        Dim tag2 As FormTagA = CType(Page.FindControl("tagFormA"), FormTagA)
        tag2.strHeader = "All Clients Report"

        Dim tag3 As FormTagC = CType(Page.FindControl("tagFormC"), FormTagC)
        tag3.strHeader = "All Clients Report"
    End Sub
    Private Sub ClientDropDown()
        Dim client1 As New TTS.Client
        Dim clients As New Clients
        Dim arr As New ArrayList
        arr = clients.GetClients(True, "", 0, "", "", "", "", "", "", "", "", "", "", "", "", 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "")
        client1.ClientId = New Guid("00000000-0000-0000-0000-000000000000")
        client1.ClientName = "<All>"
        ' Inserted at index 0 so <All> is listed first and, with its id, searches every client of
        ' the account unless another is picked.
        arr.Insert(0, client1)
        ddClients.DataSource = arr
        ddClients.DataValueField = "ClientId"
        ddClients.DataTextField = "ClientName"
        ddClients.DataBind()
    End Sub
    Private Sub FillStatusStatusRadioList()
        Dim status1 As New TTS.Status
        Dim status2 As New TTS.Status
        Dim status3 As New TTS.Status
        Dim arr As New ArrayList
        status1.StatusId = New Guid("00000000-0000-0000-0000-000000000000")
        status1.Name = "Both"
        arr.Add(status1)
        status2.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        status2.Name = "Enable"
        arr.Add(status2)
        status3.StatusId = New Guid("c641060a-18cc-4b9d-8ff5-c4a602d22477")
        status3.Name = "Disabled"
        arr.Add(status3)
        radStatus.DataSource = arr
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        ' Both is first and selected, so by default GetSQL adds no status filter.
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub
    Private Sub DataGrid()
        Dim rptReport As New Report
        Try

            rv.ProcessingMode = ProcessingMode.Local
            rv.LocalReport.ReportPath = Server.MapPath("~/AllClientsReport.rdlc")

            Dim reportData As dsReport = rptReport.GetData(GetSQL(), "tblAllClientsReport")
            ' The name passed here must match the dataset name declared in the RDLC file, or the
            ' report finds no data.
            Dim rdsreport As New ReportDataSource("dsReport", reportData.Tables("tblAllClientsReport"))
            ' Cleared first so repeated searches replace the earlier data source instead of adding
            ' another.
            rv.LocalReport.DataSources.Clear()
            rv.LocalReport.DataSources.Add(rdsreport)

        Catch ex As Exception
            ' The exception is kept in the session before redirecting, so it is still available
            ' after the redirect.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
    ''' <summary>
    ''' Builds the WHERE clause piece by piece; for example, &lt;All&gt; clients with Enable gives
    ''' "... where StatusId = 'ac0122d5-...' and AccountId = '&lt;account&gt;' and StatusId &lt;&gt;
    ''' '30c0...'".
    ''' </summary>
    Private Function GetSQL() As String
        Dim s As String = "SELECT * FROM   tblAllClientsReport"
        Dim strWhere As String = ""

        If Not strClientId = "00000000-0000-0000-0000-000000000000" Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " ClientId = '" & strClientId.Replace("'", "''") & "'"
        End If

        If Not strStatusId = "00000000-0000-0000-0000-000000000000" Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " StatusId = '" & strStatusId.Replace("'", "''") & "'"
        End If

        ' The account condition is always appended, so strWhere is never empty at the end and the
        ' query is always limited to the signed-in employee's account.
        strWhere += IIf(strWhere = "", "", " and ")
        strWhere += " AccountId = '" & Session("ses_objEmployee").AccountId.ToString & "'"

        strWhere += IIf(strWhere = "", "", " and ")
        ' Rows with this status id are left out whatever status is chosen.
        strWhere += " StatusId <>  '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        s += IIf(strWhere = "", "", " where") & strWhere
        Return s
    End Function
    Private Sub SetValue()
        ' An empty list falls back to the skip id, so GetSQL then drops that filter.
        strClientId = If(ddClients.Items.Count > 0, ddClients.SelectedItem.Value, "00000000-0000-0000-0000-000000000000")
        strStatusId = If(radStatus.Items.Count > 0, radStatus.SelectedItem.Value, "00000000-0000-0000-0000-000000000000")
    End Sub
    Private Sub btnsearch_Click(sender As Object, e As EventArgs) Handles btnsearch.Click
        SetValue()
        DataGrid()
    End Sub
    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Redirecting to the page itself gives a fresh first load, resetting both selections and
        ' the report.
        Response.Redirect("AllClientsReport.aspx")
    End Sub
End Class
