Imports System
Imports MigraDocCore.DocumentObjectModel
Imports MigraDocCore.Rendering
Imports MigraDocCore.DocumentObjectModel.Styles
Imports System.Web
Imports Microsoft.Reporting.WebForms
Imports System.Data.SqlClient
Imports System.Data


Partial Class AllExternalUsersReport
    Inherits System.Web.UI.Page

    Private ds As DataSet
    ''' <summary>
    ''' Set by SetValue from the client drop-down before DataGrid runs, and read by GetSQL to decide
    ''' whether to filter by client.
    ''' </summary>
    Private strClientId As String = ""

    ''' <summary>
    ''' Every request, postbacks included, needs a session object type or it goes to the login page.
    ''' Page tags are set on every load, but the navigation, menu and client list are filled only on
    ''' the first load, so the user's drop-down choice survives postbacks.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        LoadTag()
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        If Not IsPostBack Then
            Dim tagNav As NavigationTag

            tagNav = CType(Me.Page.FindControl("tagNavigation"), NavigationTag)
            With tagNav
                .AddLink("All External Users Report", "AllExternalUsersReport.aspx")
            End With

            'load menu
            Dim tagPage As MenuTag
            tagPage = CType(Me.Page.FindControl("tagMenu"), MenuTag)
            tagPage.strMenuId = "0b24c10a-5beb-4e67-b2af-53fbadfcbb0c"
            tagPage.strMenuItem = "Administrator"
            tagPage.strMenuSub = "All External Users Report"

            'load drop-down
            ClientDropDown()


        End If
    End Sub


    ''' <summary>
    ''' Finds the page's start, header and form tags by their IDs. It applies file privileges and
    ''' gives each tag the same header text.
    ''' </summary>
    Private Sub LoadTag()
        Dim tagPage As StartTags
        tagPage = CType(Me.Page.FindControl("tagStartTags"), StartTags)
        tagPage.SetFilePrivileges()

        Dim tagHead As HeaderTag
        tagHead = CType(Me.Page.FindControl("tagHeader"), HeaderTag)
        tagHead.strHeader = "All External Users Report"

        Dim tagParent As FormTagA
        tagParent = CType(Me.Page.FindControl("tagFormA"), FormTagA)
        tagParent.strHeader = "All External Users Report"


        Dim tagModal As FormTagC
        tagModal = CType(Me.Page.FindControl("tagFormC"), FormTagC)
        tagModal.strHeader = "All External Users Report"


    End Sub


    ''' <summary>
    ''' Lists the clients for the logged-in employee's account and binds them with an extra
    ''' "&lt;All&gt;" entry. The value behind each item is the client's ClientId.
    ''' </summary>
    Private Sub ClientDropDown()
        Dim objClient As New TTS.Client
        Dim objClients As New TTS.Clients
        Dim ar As New ArrayList
        ar = objClients.GetClients(True, "", 0, "", "", "", "", "", "", "", "", "", "", "", "", 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "")

        With objClient
            .ClientId = New Guid("00000000-0000-0000-0000-000000000000")
            .ClientName = "<All>"
        End With

        ' Inserting at index 0 puts "<All>" first, so it is the default selection after binding.
        ' Its id is the one GetSQL treats as "no client filter".
        ar.Insert(0, objClient)

        ddClients.DataSource = ar
        ddClients.DataValueField = "ClientId"
        ddClients.DataTextField = "ClientName"
        ddClients.DataBind()
    End Sub


    Private Sub SetValue()
        ' With an empty list this falls back to the same id as "<All>", so the report is not
        ' filtered by client.
        strClientId = If(ddClients.Items.Count > 0, ddClients.SelectedItem.Value, "00000000-0000-0000-0000-000000000000")
    End Sub


    ''' <summary>
    ''' Points the viewer at the local RDLC, runs the query from GetSQL and binds the resulting
    ''' table under the name "dsReport", which the report definition must use. Any failure stores
    ''' the exception in session and sends the user to the error page.
    ''' </summary>
    Private Sub DataGrid()
        Dim objRep As New Report

        Try
            rv.ProcessingMode = ProcessingMode.Local
            rv.LocalReport.ReportPath = Server.MapPath("~/AllExternalUsersReport.rdlc")

            Dim rptDataSource As ReportDataSource
            Dim ds As dsReport
            Dim strSQL As String = GetSQL()

            ds = objRep.GetData(strSQL, "tblAllExternalUsersReport")

            rptDataSource = New ReportDataSource("dsReport", ds.Tables("tblAllExternalUsersReport"))
            ' Clearing first stops repeated searches from adding a second "dsReport" source.
            rv.LocalReport.DataSources.Clear()
            rv.LocalReport.DataSources.Add(rptDataSource)
        Catch ex As Exception
            Session("ses_objException") = ex '  assign the current error message as session variable
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub


    ''' <summary>
    ''' Joins conditions with " and " only after the first one. With a client chosen it yields
    ''' "where ClientId = '…' and AccountId = '…' and StatusId &lt;&gt; '…'"; with "&lt;All&gt;" it
    ''' starts at AccountId. The account and status conditions are always added, so the where clause
    ''' is never empty.
    ''' </summary>
    Private Function GetSQL() As String
        Dim strSQL As String
        Dim strWhere As String

        strSQL = "SELECT * " & _
                 "FROM   tblAllExternalUsersReport"

        strWhere = ""

        If strClientId <> "00000000-0000-0000-0000-000000000000" Then
            strWhere += IIf(strWhere = "", "", " and ")
            ' Doubling single quotes keeps a quote inside the value from ending the SQL string
            ' literal.
            strWhere += " ClientId = '" & strClientId.Replace("'", "''") & "'"
        End If

        strWhere += IIf(strWhere = "", "", " and ")
        strWhere += " AccountId = '" & Session("ses_objEmployee").AccountId.ToString & "'"

        strWhere += IIf(strWhere = "", "", " and ")
        strWhere += " StatusId <>  '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"

        strSQL = strSQL + IIf(strWhere = "", "", " where") + strWhere

        Return strSQL
    End Function


    ''' <summary>
    ''' SetValue must run before DataGrid, because GetSQL reads strClientId.
    ''' </summary>
    Private Sub btnsearch_Click(sender As Object, e As EventArgs) Handles btnsearch.Click
        SetValue()
        DataGrid()
    End Sub


    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub


    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Reloading the page as a fresh request resets the drop-down and clears the shown report.
        Response.Redirect("AllExternalUsersReport.aspx")
    End Sub
End Class
