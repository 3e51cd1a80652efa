Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTS

''' <summary>
''' Edits the billing and employee rates of every role in one project for one working type. Each
''' request checks the session user and the project's account, then sets the header controls. The
''' first request fills the working-type list and binds the grid, either from the stored rate record
''' for that type or from one blank row per project role. The update button checks row dates against
''' the project's start and due dates, saves the rate header, saves each ticked row together with a
''' history entry, and redirects. ViewState("IDExpr") carries the loaded rate record's id across
''' postbacks and decides whether saves update existing rows or create new ones.
''' </summary>
Public Class ProjectRoleRate
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Holds the current rate header; LoadProjectRoleRate, imgupdate_Click and SaveValues replace
    ''' it, and the detail and history saves read its ProjectRoleRateId and ProjectId after
    ''' SaveValues has stored it.
    ''' </summary>
    Dim objProjectRoleRate As New TTS.ProjectRoleRate
    Dim objProjectRoleRates As New ProjectRoleRates
    Dim objProject As New TTS.Project
    Dim objProjects As New Projects
    Dim bSetStatusEnabeDisable As Boolean = True
    Dim dt As New DataTable
    ''' <summary>
    ''' Filled from the query string in Page_Load on every request; GetValuse passes it to New Guid,
    ''' so it must hold a GUID string when a save runs.
    ''' </summary>
    Dim strProjectId As String = ""
    Dim objProjectRole As New TTS.ProjectRole
    Dim objProjectRoles As New ProjectRoles
    Dim colProjectRoles As New ArrayList
    Dim objProjectRoleRateDetails As New ProjectRoleRateDetails
    Dim colProjectRoleRateDetails As New ArrayList

    Dim strField() As String = {"tblProjectRoleRate.ProjectRoleRateId", "tblWorkingType.Name", "tblStatus.Name as StatusName"}
    Dim strFieldWithoutId() As String = {"tblProjectRoleRate.Name", "tblStatus.Name as StatusName"}
    Dim strJoin() As String = {" LEFT OUTER JOIN tblStatus on tblProjectRoleRate.StatusId = tblStatus.StatusId", "LEFT OUTER JOIN tblWorkingType on tblProjectRoleRate.WorkingTypeId = tblWorkingType.WorkingTypeId"}


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' With no session object there is no logged-in user; Response.End stops the rest of the
        ' page after the redirect is queued.
        If Session.Item("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        ' Read again on every postback, so the posted-back URL must keep the ProjectId parameter.
        strProjectId = Request.QueryString("ProjectId")
        ' In VB, comparing a string with Nothing is also true for "", so both a missing and an
        ' empty id are refused here.
        If strProjectId = Nothing Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        Try
            ' The project is reloaded on every request, because the account check, LoadTag and
            ' CheckDate all read it.
            objProject = objProjects.GetById(strProjectId)

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' Only a project in the logged-in employee's account can be viewed; any other project ends
        ' the response here.
        If objProject.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        ' Runs on postbacks as well, because the header texts come from the project loaded just
        ' above.
        Call LoadTag()

        System.Web.UI.ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        ' Binding only on the first request lets postbacks restore the drop-downs and grid from
        ' view state, so typed values reach imgupdate_Click.
        If Not IsPostBack Then

            Dim objUC As UserControl
            Dim n As NavigationTag
            Dim u As UserControl
            Dim m As MenuTag

            objUC = Page.FindControl("tagNavigation")
            n = objUC
            With n
                .AddLink("Project Role Rates", "ProjectRoleRate.aspx")
            End With

            u = Page.FindControl("tagMenu")
            m = u
            m.strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
            m.strMenuItem = "Project"
            ' Must run before DataGridProjectRole, which reads ddWorkType.SelectedItem to find the
            ' rate record.
            Call WorkTypeDropDown()

            Call DataGridProjectRole()
        End If
        ' Hides every row's date error labels on each request; CheckDate runs later in the click
        ' handler and shows only the labels of rows that fail.
        Call DateLabel()
        lblUpdateMessage.Visible = False

    End Sub

    ''' <summary>
    ''' Looks up the page's user controls by id and casts them to their tag types, so each control
    ''' id must exist on the page; both header texts are built from objProject.ProjectName.
    ''' </summary>
    Private Sub LoadTag()
        Dim objUC As UserControl
        Dim objUserControl As UserControl
        Dim tagStartTags As StartTags
        Dim tagHeader As HeaderTag
        Dim tagFormA As FormTagA
        Dim objUserControlA As UserControl

        objUC = Page.FindControl("tagStartTags")
        tagStartTags = objUC
        tagStartTags.SetFilePrivileges()

        objUserControl = Page.FindControl("tagHeader")
        tagHeader = objUserControl
        tagHeader.strHeader = objProject.ProjectName & "  Role Rates "

        objUserControlA = Page.FindControl("tagFormA")
        tagFormA = objUserControlA
        tagFormA.strHeader = objProject.ProjectName & "  Role Rate "

    End Sub


    Private Sub WorkTypeDropDown()

        Dim objWorkingType As New TTS.WorkingType
        Dim objWorkingTypes As New WorkingTypes

        Dim colWorkingTypes As New ArrayList

        ' The account id from the session limits the working types; #1/1/1900# is the same date
        ' this page elsewhere treats as an empty date.
        colWorkingTypes = objWorkingTypes.GetWorkingTypes(True, "", 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session.Item("ses_objEmployee").AccountId.ToString, "", "")

        ' Each list item takes WorkingTypeId as its value, and GetValuse and the history save
        ' later turn that value into a Guid.
        ddWorkType.DataSource = colWorkingTypes
        ddWorkType.DataValueField = "WorkingTypeId"
        ddWorkType.DataTextField = "Name"
        ddWorkType.DataBind()

    End Sub

    ''' <summary>
    ''' Loads a rate record by id and selects its working type in the drop-down; a lookup failure
    ''' stores the exception in the session and redirects to the error page.
    ''' </summary>
    Private Sub SetValue(ByVal nID As String)

        Try
            objProjectRoleRate = objProjectRoleRates.GetById(nID)

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ddWorkType.SelectedValue = objProjectRoleRate.WorkingTypeId.ToString
        imgupdate.Visible = True

    End Sub

    ''' <summary>
    ''' Dropping the stored id makes the next DataGridProjectRole look up the record for the newly
    ''' chosen working type; if none exists, the grid gets blank rows and the next save creates a
    ''' new record.
    ''' </summary>
    Private Sub ClearValue()
        ViewState("IDExpr") = Nothing
        imgupdate.Visible = True

    End Sub

    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgupdate.Click

        ' CheckDate returns True when any row fails, so nothing is saved unless every row passes.
        If CheckDate() = False Then

            ' An existing record is reloaded first, so that GetValuse changes only the fields this
            ' page edits and keeps the rest as stored.
            If Not Me.ViewState("IDExpr") Is Nothing Then
                Try
                    objProjectRoleRate = objProjectRoleRates.GetById(Me.ViewState("IDExpr").ToString)

                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
            End If

            ' The order matters: GetValuse fills the header, SaveValues stores it and replaces
            ' objProjectRoleRate with the saved copy, and the detail rows and the redirect then
            ' use that copy's ProjectRoleRateId.
            Call GetValuse()

            Call SaveValues()

            Call SaveProjectRoleRateDetails()

            lblUpdateMessage.Visible = True

            Call DataGridProjectRole()

            ' Passes the saved rate id and the project id on to the employee-role page.
            Response.Redirect("ProjectEmployeeRole.aspx?ProjectRoleRateId=" + objProjectRoleRate.ProjectRoleRateId.ToString + "&ProjectId=" + strProjectId)
        End If
    End Sub


    ''' <summary>
    ''' Checks each grid row, so the loop does not stop at the first failure and every failing row
    ''' shows its own label. A non-empty start before the project's StartDate, or a non-empty end
    ''' after its DueDate, marks the row. Comparing the text with a Date makes VB convert the text
    ''' to a Date first, so text that cannot be read as a date throws.
    ''' </summary>
    Public Function CheckDate() As Boolean
        Dim bStartDateError As Boolean = False

        For x As Integer = 0 To grdProjectRole.Items.Count - 1
            Dim txtStartDate As TextBox
            Dim txtEndDate As TextBox
            Dim lblStartDate As Label
            Dim lblEndDate As Label

            txtStartDate = grdProjectRole.Items(x).FindControl("txtStartDate")
            txtEndDate = grdProjectRole.Items(x).FindControl("txtEndDate")
            lblStartDate = grdProjectRole.Items(x).FindControl("lblStartDate")
            lblEndDate = grdProjectRole.Items(x).FindControl("lblEndDate")

            ' An empty box is skipped, which matches the save step storing #1/1/1900# for an empty
            ' date.
            If txtStartDate.Text.Length > 0 Then

                If txtStartDate.Text < objProject.StartDate Then
                    bStartDateError = True
                    lblStartDate.Visible = True
                End If
            End If

            If txtEndDate.Text.Length > 0 Then
                If txtEndDate.Text > objProject.DueDate Then
                    bStartDateError = True

                    lblEndDate.Visible = True

                End If
            End If


        Next


        Return bStartDateError

    End Function

    ''' <summary>
    ''' Resets both error labels in every row to hidden, so a message from an earlier postback does
    ''' not stay on screen.
    ''' </summary>
    Public Sub DateLabel()
        Dim bStartDateError As Boolean = False

        For x As Integer = 0 To grdProjectRole.Items.Count - 1
            Dim lblStartDate As Label
            Dim lblEndDate As Label

            lblStartDate = grdProjectRole.Items(x).FindControl("lblStartDate")
            lblEndDate = grdProjectRole.Items(x).FindControl("lblEndDate")


            lblStartDate.Visible = False
            lblEndDate.Visible = False

        Next
    End Sub

    ''' <summary>
    ''' Copies the page's values onto objProjectRoleRate. Timestamps are server Now converted into
    ''' the employee's time zone, and FindSystemTimeZoneById throws if the session holds an unknown
    ''' zone id.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)

        If Not Me.ViewState("IDExpr") Is Nothing Then

            ' The stored id makes the save update the existing record instead of creating a new
            ' one.
            objProjectRoleRate.ProjectRoleRateId = New Guid(Me.ViewState("IDExpr").ToString)
            ' It is an existing record

            objProjectRoleRate.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session.Item("ses_objEmployee").Timezone.TimeZoneValue))
            objProjectRoleRate.ModifyById = New Guid(Session.Item("ses_objEmployee").EmployeeId.ToString)
        Else
            ' A new header gets the same fixed status id that new grid rows and checked rows
            ' receive.
            objProjectRoleRate.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            objProjectRoleRate.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session.Item("ses_objEmployee").Timezone.TimeZoneValue))

        End If

        objProjectRoleRate.WorkingTypeId = New Guid(ddWorkType.SelectedValue)
        objProjectRoleRate.ProjectId = New Guid(strProjectId)
        ' CreatedById is set in both branches, so an update also writes the current employee as
        ' creator.
        objProjectRoleRate.CreatedById = Session.Item("ses_objEmployee").EmployeeId
        objProjectRoleRate.AccountId = New Guid(Session.Item("ses_objEmployee").AccountId.ToString)


    End Sub

    ''' <summary>
    ''' Only TSException is caught here; any other exception raised by Save is passed on to the
    ''' caller. The returned object replaces the field so that later steps use the stored id.
    ''' </summary>
    Private Sub SaveValues()

        Try
            objProjectRoleRate = objProjectRoleRates.Save(objProjectRoleRate, True, True)

        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    Private Sub btnback_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBack.Click
        Response.Redirect("Project.aspx")

    End Sub

    ''' <summary>
    ''' Finds the rate record for this project and the selected working type and keeps the first one
    ''' returned. When nothing is found, IDExpr is left as it was, which is why the working-type
    ''' change handler clears it first.
    ''' </summary>
    Private Sub LoadProjectRoleRate()
        Dim collist As New ArrayList
        collist = objProjectRoleRates.GetProjectRoleRates(True, "", strProjectId, ddWorkType.SelectedItem.Value, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session.Item("ses_objEmployee").AccountId.ToString, "", "", "")
        If collist.Count > 0 Then
            objProjectRoleRate = CType(collist(0), TTS.ProjectRoleRate)
            Me.ViewState("IDExpr") = objProjectRoleRate.ProjectRoleRateId.ToString
        End If
    End Sub

    ''' <summary>
    ''' Binds the grid from one of two sources. When a rate record exists, its stored detail rows
    ''' are used. Otherwise every role returned for the account becomes a new unsaved row with its
    ''' account id, role id and status id. For example, three roles give three rows with empty rates
    ''' and dates. Each row's two currency lists are then filled after DataBind, because the rows
    ''' and their hidden currency-id labels exist only once the grid is bound.
    ''' </summary>
    Private Sub DataGridProjectRole()

        Call LoadProjectRoleRate()
        If Not Me.ViewState("IDExpr") Is Nothing Then

            colProjectRoleRateDetails = objProjectRoleRateDetails.GetProjectRoleRateDetails(True, "", Me.ViewState("IDExpr").ToString, "", Nothing, "", Nothing, "", Nothing, Nothing, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session.Item("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "")
            grdProjectRole.DataSource = colProjectRoleRateDetails

        Else

            Dim colNewRoleRateDetails As New ArrayList

            colProjectRoles = objProjectRoles.GetProjectRoles(True, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session.Item("ses_objEmployee").AccountId.ToString, "", "")

            ' The loop variable is the objProjectRole field itself, so after the loop the field
            ' holds the last role.
            For Each objProjectRole In colProjectRoles
                Dim objprojectRoleRateDetailSa As New ProjectRoleRateDetail
                objprojectRoleRateDetailSa.AccountId = objProjectRole.AccountId
                objprojectRoleRateDetailSa.ProjectRoleId = objProjectRole.ProjectRoleId
                objprojectRoleRateDetailSa.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
                colNewRoleRateDetails.Add(objprojectRoleRateDetailSa)
            Next

            grdProjectRole.DataSource = colNewRoleRateDetails
        End If

        grdProjectRole.DataBind()
        If grdProjectRole.Items.Count > 0 Then
            For i As Integer = 0 To grdProjectRole.Items.Count - 1

                ' The hidden label holds the row's stored billing currency id, which is used to
                ' preselect the list; new rows have no id, so no item is preselected.
                Call FillBillingRateCurrencyDropDown(CType(grdProjectRole.Items(i).FindControl("ddBillingRateCurrency"), DropDownList), CType(grdProjectRole.Items(i).FindControl("labBillingRateCurrencyId"), Label).Text)

                Call FillEmployeeRateCurrencyDropDown(CType(grdProjectRole.Items(i).FindControl("ddEmployeeRateCurrency"), DropDownList), CType(grdProjectRole.Items(i).FindControl("labEmployeeRateCurrencyId"), Label).Text)

            Next
        End If

    End Sub

    ''' <summary>
    ''' Fills one billing-currency list with the exchange rates for the account's currency, joined
    ''' to tblCurrency for the symbol shown. The list value is CurrencyId and the text is Symbol.
    ''' </summary>
    Private Sub FillBillingRateCurrencyDropDown(ByVal dd As DropDownList, ByVal Id As String)
        Dim dt As New DataTable
        Dim objCurrencyExchangeRates As New CurrencyExchangeRates
        Dim ExchangeJoinList() As String = {"tblCurrencyExchangeRate.CurrencyId", "tblCurrency.Symbol"}      ' These fields gets from another table besides the 1st table.  This list automatically calls the join function
        Dim ExchangeJoin() As String = {" inner join tblCurrency on tblCurrencyExchangeRate.CurrencyId = tblCurrency.CurrencyId "}     ' This is the join statement for the field above.

        Try
            dt = objCurrencyExchangeRates.GetCurrencyExchangeRateDataTable(True, "", 0, "", Nothing, #1/1/1900#, #1/1/1900#, Session.Item("ses_objEmployee").Account.CurrencyId.ToString, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session.Item("ses_objEmployee").AccountId.ToString, "", "", "", "", ExchangeJoinList, ExchangeJoin)

        Catch ex As Exception
            ' On failure the redirect ends the response, so the binding below does not run with an
            ' empty table.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        dd.DataSource = dt
        dd.DataValueField = "CurrencyId"
        dd.DataTextField = "Symbol"

        ' Because i counts up in step with x, the selected index is the position of the matching
        ' row. If two rows have the same id, the later one wins. For example, a match in the third
        ' row gives SelectedIndex 2.
        If Id <> Nothing Then
            Dim i As Integer = 0

            For x As Integer = 0 To dt.Rows.Count - 1

                If dt.Rows(x)("CurrencyId").ToString = Id Then
                    dd.SelectedIndex = i


                End If

                i = i + 1

            Next
        End If

        ' ListControl keeps a SelectedIndex that is set before DataBind and applies it once the
        ' items exist, which is why the selection is made before this call.
        dd.DataBind()

    End Sub

    ''' <summary>
    ''' Works exactly like the billing-currency fill, with the same query, so both lists offer the
    ''' same currencies; it preselects the row's employee-rate currency.
    ''' </summary>
    Private Sub FillEmployeeRateCurrencyDropDown(ByVal dd As DropDownList, ByVal Id As String)
        Dim dt As New DataTable
        Dim objCurrencyExchangeRates As New CurrencyExchangeRates
        Dim ExchangeJoinList() As String = {"tblCurrencyExchangeRate.CurrencyId", "tblCurrency.Symbol"}      ' These fields gets from another table besides the 1st table.  This list automatically calls the join function
        Dim ExchangeJoin() As String = {" inner join tblCurrency on tblCurrencyExchangeRate.CurrencyId = tblCurrency.CurrencyId "}     ' This is the join statement for the field above.

        Try
            dt = objCurrencyExchangeRates.GetCurrencyExchangeRateDataTable(True, "", 0, "", Nothing, #1/1/1900#, #1/1/1900#, Session.Item("ses_objEmployee").Account.CurrencyId.ToString, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session.Item("ses_objEmployee").AccountId.ToString, "", "", "", "", ExchangeJoinList, ExchangeJoin)

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        dd.DataSource = dt
        dd.DataValueField = "CurrencyId"
        dd.DataTextField = "Symbol"

        If Id <> Nothing Then
            Dim i As Integer = 0

            For x As Integer = 0 To dt.Rows.Count - 1

                If dt.Rows(x)("CurrencyId").ToString = Id Then
                    dd.SelectedIndex = i


                End If

                i = i + 1

            Next
        End If


        dd.DataBind()


    End Sub

    ''' <summary>
    ''' Builds and saves a detail record for each row whose update box is ticked, then writes a
    ''' history entry for it. An empty count or rate becomes 0 and an empty date becomes #1/1/1900#.
    ''' For example, a blank billing rate passes 0 through IIf and CType, so BillingRate is stored
    ''' as 0. Text that cannot be converted throws.
    ''' </summary>
    Private Sub SaveProjectRoleRateDetails()

        If grdProjectRole.Items.Count > 0 Then
            For i As Integer = 0 To grdProjectRole.Items.Count - 1

                Dim objProjectRoleRateDetail As New ProjectRoleRateDetail
                Dim txtBillingRate As TextBox = CType(grdProjectRole.Items(i).FindControl("txtBillingRate"), TextBox)
                Dim ddBillingRateCurrency As DropDownList = CType(grdProjectRole.Items(i).FindControl("ddBillingRateCurrency"), DropDownList)

                Dim txtStartDate As TextBox = CType(grdProjectRole.Items(i).FindControl("txtStartDate"), TextBox)
                Dim txtEndDate As TextBox = CType(grdProjectRole.Items(i).FindControl("txtEndDate"), TextBox)
                Dim labProjectRoleRateDetialId As Label = CType(grdProjectRole.Items(i).FindControl("labProjectRoleRateDetialId"), Label)

                Dim txtNumberOfResources As TextBox = CType(grdProjectRole.Items(i).FindControl("txtNumberOfResources"), TextBox)

                Dim ddEmployeeRateCurrency As DropDownList = CType(grdProjectRole.Items(i).FindControl("ddEmployeeRateCurrency"), DropDownList)
                Dim txtEmployeeRate As TextBox = CType(grdProjectRole.Items(i).FindControl("txtEmployeeRate"), TextBox)

                Dim hlHistory As HyperLink = CType(grdProjectRole.Items(i).FindControl("hlHistory"), HyperLink)

                Dim labProjectRoleId As Label = CType(grdProjectRole.Items(i).FindControl("labProjectRoleId"), Label)

                Dim chkStatus As CheckBox = CType(grdProjectRole.Items(i).FindControl("chkStatus"), CheckBox)
                Dim chkUpdate As CheckBox = CType(grdProjectRole.Items(i).FindControl("chckUpdate"), CheckBox)
                ' Unticked rows are skipped completely, so their edits are neither saved nor added
                ' to the history.
                If (chkUpdate.Checked = True) Then
                    objProjectRoleRateDetail.AccountId = New Guid(Session.Item("ses_objEmployee").AccountId.ToString)
                    objProjectRoleRateDetail.NumberOfResources = CType(IIf(txtNumberOfResources.Text.Length > 0, txtNumberOfResources.Text, 0), Integer)

                    objProjectRoleRateDetail.BillingRate = CType(IIf(txtBillingRate.Text.Length > 0, txtBillingRate.Text, 0), Decimal)
                    objProjectRoleRateDetail.BillingRateCurrencyId = New Guid(ddBillingRateCurrency.SelectedItem.Value)
                    objProjectRoleRateDetail.StartDate = CDate(IIf(txtStartDate.Text.Length > 0, txtStartDate.Text, #1/1/1900#))
                    objProjectRoleRateDetail.EndDate = CDate(IIf(txtEndDate.Text.Length > 0, txtEndDate.Text, #1/1/1900#))
                    objProjectRoleRateDetail.ProjectRoleRateId = objProjectRoleRate.ProjectRoleRateId

                    objProjectRoleRateDetail.Selected = chkStatus.Checked


                    ' On an existing record, each row's id comes from its hidden label; a row
                    ' there with an empty label cannot be turned into a Guid.
                    If Not Me.ViewState("IDExpr") Is Nothing Then

                        objProjectRoleRateDetail.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session.Item("ses_objEmployee").Timezone.TimeZoneValue))
                        objProjectRoleRateDetail.ModifyById = New Guid(Session.Item("ses_objEmployee").EmployeeId.ToString)
                        objProjectRoleRateDetail.ProjectRoleRateDetailId = New Guid(labProjectRoleRateDetialId.Text)

                    Else
                        objProjectRoleRateDetail.CreatedById = New Guid(Session.Item("ses_objEmployee").EmployeeId.ToString)
                        objProjectRoleRateDetail.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session.Item("ses_objEmployee").Timezone.TimeZoneValue))
                    End If

                    objProjectRoleRateDetail.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session.Item("ses_objEmployee").Timezone.TimeZoneValue))

                    objProjectRoleRateDetail.EmployeeRateCurrencyId = New Guid(ddEmployeeRateCurrency.SelectedItem.Value)
                    objProjectRoleRateDetail.EmployeeRate = CType(IIf(txtEmployeeRate.Text.Length > 0, txtEmployeeRate.Text, 0), Decimal)
                    objProjectRoleRateDetail.ProjectRoleId = New Guid(labProjectRoleId.Text)
                    ' A checked status box gives the row the same status id used for new records;
                    ' an unchecked box gives the other fixed id.
                    objProjectRoleRateDetail.StatusId = IIf(chkStatus.Checked = True, New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968"), New Guid("c641060a-18cc-4b9d-8ff5-c4a602d22477"))

                    ' The detail is saved first and the history entry second, and both are built
                    ' from the same filled object.
                    Call SaveProjectRoleRateDetail(objProjectRoleRateDetail)
                    Call SaveProjectRoleRateHistory(objProjectRoleRateDetail)
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Copies the detail's rates, dates, role, account and creator into a history record. It adds
    ''' the project id from the saved header and the currently selected working type, and stamps the
    ''' creation and status-change times in the employee's time zone.
    ''' </summary>
    Private Sub SaveProjectRoleRateHistory(objProjectRoleRateDetailsss As ProjectRoleRateDetail)
        Try
            Dim objProjectRoleBillingRateHistory As New TTS.ProjectRoleBillingRateHistory
            Dim objProjectRoleBillingRateHistorys As New ProjectRoleBillingRateHistorys
            objProjectRoleBillingRateHistory.AccountId = objProjectRoleRateDetailsss.AccountId
            objProjectRoleBillingRateHistory.BillingRate = objProjectRoleRateDetailsss.BillingRate
            objProjectRoleBillingRateHistory.CreatedById = objProjectRoleRateDetailsss.CreatedById
            objProjectRoleBillingRateHistory.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session.Item("ses_objEmployee").Timezone.TimeZoneValue))
            objProjectRoleBillingRateHistory.EmployeeRate = objProjectRoleRateDetailsss.EmployeeRate
            objProjectRoleBillingRateHistory.EnadDate = objProjectRoleRateDetailsss.EndDate
            objProjectRoleBillingRateHistory.ProjectId = objProjectRoleRate.ProjectId
            objProjectRoleBillingRateHistory.ProjectRoleId = objProjectRoleRateDetailsss.ProjectRoleId
            objProjectRoleBillingRateHistory.StartDate = objProjectRoleRateDetailsss.StartDate
            objProjectRoleBillingRateHistory.WorkTypeId = Guid.Parse(ddWorkType.SelectedValue.ToString)
            objProjectRoleBillingRateHistory.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session.Item("ses_objEmployee").Timezone.TimeZoneValue))
            objProjectRoleBillingRateHistory.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            objProjectRoleBillingRateHistorys.Save(objProjectRoleBillingRateHistory, True, True)
        Catch ex As TSException
            Session.Item("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    Private Sub SaveProjectRoleRateDetail(objProjectRoleRateDetail As ProjectRoleRateDetail)
        Try

            ' Uses different flag arguments from the header save in SaveValues.
            objProjectRoleRateDetails.Save(objProjectRoleRateDetail, False, True)

        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
    ''' <summary>
    ''' Changing the working type clears the stored record id and rebinds the grid, so the rows
    ''' shown belong to the new type.
    ''' </summary>
    Private Sub ddWorkType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddWorkType.SelectedIndexChanged
        Call ClearValue()
        Call DataGridProjectRole()
    End Sub

    Protected Sub linkbutton_Click(sender As Object, e As EventArgs)
        Try
            ' The history link is built from the role id of the first grid row together with the
            ' current project and working type.
            If ViewState("IDExpr").ToString <> Nothing Then
                Response.Redirect("ProjectRoleBillingRateHistory.aspx?ProjectId=" & strProjectId & "&ProjectRoleId=" & CType(grdProjectRole.Items(0).FindControl("labProjectRoleId"), Label).Text & "&WorkTypeId=" & ddWorkType.SelectedValue)
            Else
                Response.Redirect("ErrorPage.aspx")
            End If
        Catch tse As TSException
            Session("ses_objException") = tse
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub
    ''' <summary>
    ''' Builds the per-row history link. The project id and working type are URL-encoded, the Guid
    ''' needs no encoding, and the whole URL is attribute-encoded before it is placed inside the
    ''' single-quoted href.
    ''' </summary>
    Public Function GetHistoryURl(ProjectRoleId As Guid) As String

        Dim strUrl As String = "ProjectRoleBillingRateHistory.aspx?ProjectId=" + System.Web.HttpUtility.UrlEncode(strProjectId) + "&ProjectRoleId=" + ProjectRoleId.ToString() + "&WorkTypeId=" + System.Web.HttpUtility.UrlEncode(ddWorkType.SelectedValue.ToString())
        Return " <a href='" + System.Web.HttpUtility.HtmlAttributeEncode(strUrl) + "'>History</a> "


    End Function

    ''' <summary>
    ''' Any year of 1900 or earlier returns "", so the #1/1/1900# stored for an empty date shows as
    ''' blank; later dates use the server culture's short date format.
    ''' </summary>
    Public Function GetDateDisplay(ByVal dtDate As Date) As String
        Return IIf(dtDate.Year > 1900, dtDate.ToShortDateString(), "")
    End Function
End Class
