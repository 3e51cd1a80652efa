' Builds a new invoice for one client from timesheet and expense rows fetched for the chosen
' project, task, currency and billing period, lets the user adjust rates, hours, amounts and taxes
' row by row, and then saves the invoice header with one line record per grid row. On first load
' the header dropdowns are filled in dependency order: client, then project, then task, then
' currency. The Populate button stores the fetched source tables in ViewState and renders them
' into two grids, binding each row's dropdowns before setting their values. Change handlers
' recompute a row total, the sub total, the two tax totals and the grand total, all of which live
' only in text boxes. The rblReport choice ("1" timesheet, "2" expense, "3" both) decides which
' grids every calculation and save loop reads, and the Save buttons stay disabled until Populate
' sets a ViewState flag.
Imports TTS
Imports System.Web.UI.WebControls.CompareValidator
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.HttpContext
Imports Microsoft.Reporting.WebForms
Imports System.Data

Partial Public Class InvoiceAdd
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Runs on every request. The session check comes first so that nothing below touches a missing
    ''' employee object. LoadTag, the Save-button gate and the responsive-table script registration
    ''' run on postbacks as well, so the script call is emitted each time the page renders.
    ''' Navigation, menu and header dropdown setup run only on the first GET, because rebinding them
    ''' on a postback would discard the selections the user made, which ViewState otherwise keeps.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            ' ses_object_type is used here only as a logged-in marker. Without it the request goes
            ' to Login.aspx, and Response.End stops the rest of this handler from running.
            If Session("ses_object_type") Is Nothing Then
                Response.Redirect("Login.aspx")
                Response.End()
            End If
            ' Called before the IsPostBack branch so that privileges and header texts are applied
            ' on every request, not only the first.
            LoadTag()
            '//In case of page postback disables Save buttons 

            If Me.ViewState("Populate") = Nothing Then
                ' ViewState("Populate") is set to True only in btnPopulate_Click, and ViewState
                ' carries it across later postbacks. The buttons are therefore disabled on the
                ' first load and on every postback before a populate, and they stay enabled
                ' afterwards. Comparing the entry to Nothing with = is true only while the key has
                ' never been stored.
                btnSave.Enabled = False
                btnSavePrint.Enabled = False
            End If

            'To handle responsive tables
            ScriptManager.RegisterClientScriptBlock(Me.Page, GetType(String), _
                                        "setupResponsiveTables", _
                                        "setupResponsiveTables();", _
                                        True)

            If Not IsPostBack Then
                Dim navtag As NavigationTag
                ' FindControl returns a plain Control, which is cast to UserControl and then
                ' assigned to the typed NavigationTag variable through an implicit conversion. If
                ' no control with this id exists, the variable is Nothing and the AddLink call
                ' throws, which ends on ErrorPage.aspx.
                Dim tagNavigation As UserControl = CType(Page.FindControl("tagNavigation"), UserControl)
                navtag = tagNavigation
                With navtag
                    ' The links are added once, on the first GET. They are not added again on
                    ' postbacks, so the trail does not grow with each round trip.
                    .AddLink("Invoices", "Invoice.aspx")
                    .AddLink("Invoice Generate", "InvoiceAdd.aspx")
                End With
                Dim objMenuTag As MenuTag
                Dim controlMenu As UserControl = CType(Page.FindControl("tagMenu"), UserControl)
                objMenuTag = controlMenu
                'Menu Bar Selection
                objMenuTag.strMenuId = "f07577ad-5e6d-49cc-a2e8-c4545860786f"
                ' The menu control receives both a menu id literal and the item caption. Like the
                ' navigation links, these are set only on the first load.
                objMenuTag.strMenuItem = "Billing Invoice"



                'Populates Dropdowns
                ClientDropDown()
                ' The order matters here. ProjectDropDown queries with ddClientName.SelectedValue,
                ' so ClientDropDown must bind first. ProjectTaskDropDown then queries with the
                ' project list's selection, which is the "<None>" placeholder just inserted at
                ' index 0.
                ProjectDropDown()
                ProjectTaskDropDown()
                ' The currency list must be bound before the next line assigns the account's
                ' currency as its SelectedValue. On a bound DropDownList, assigning a value that
                ' is not in Items throws ArgumentOutOfRangeException, which sends the user to the
                ' error page.
                CurrencyDropDown()
                'By default currency will be the currency of the Organization
                ddCurrency.SelectedValue = Session("ses_objEmployee").Account.CurrencyId.ToString

            End If
        Catch ex As Exception
            ' Every handler on this page follows the same failure path. The exception is stored in
            ' the session under ses_objException for ErrorPage.aspx to read, and the browser is
            ' redirected there.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try


    End Sub

#Region " FORM LOADING FUNCTION "
    'Description: This function will set file privileges, header title and form titles for the page
    Private Sub LoadTag()
        ' Each user control is looked up by id and assigned to its typed variable through an
        ' implicit conversion from UserControl. If a lookup fails, the next member call throws,
        ' and the catch below redirects to the error page. The same caption is written to the
        ' header and to both form tags.
        Try
            Dim tagstarttag As StartTags
            Dim controlStartTags As UserControl = CType(Page.FindControl("tagStartTags"), UserControl)
            tagstarttag = controlStartTags
            ' SetFilePrivileges runs on every request, postbacks included, because LoadTag is
            ' called before Page_Load checks IsPostBack.
            tagstarttag.SetFilePrivileges()


            Dim objHeaderTag As HeaderTag
            Dim tagHeadercontrol As UserControl = CType(Page.FindControl("tagHeader"), UserControl)
            objHeaderTag = tagHeadercontrol
            objHeaderTag.strHeader = "Invoice Generate"

            Dim tagform1 As FormTagA
            Dim controlform1 As UserControl = CType(Page.FindControl("tagFormA"), UserControl)
            tagform1 = controlform1
            tagform1.strHeader = "Invoice Generate"

            Dim tagform2 As FormTagC
            Dim controlform2 As UserControl = CType(Page.FindControl("tagFormC"), UserControl)
            tagform2 = controlform2
            tagform2.strHeader = "Invoice Generate"
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub
#End Region

#Region "UpperTopFunction"

    ''' <summary>
    ''' Fills ddClientName with the account's clients. Only the account id read from the session
    ''' object varies between calls; every other argument is a fixed literal. No placeholder is
    ''' inserted, so after binding the first client is selected, and ProjectDropDown and the save
    ''' methods read that selection.
    ''' </summary>
    Private Sub ClientDropDown()
        Try
            Dim Client As New TTS.Client
            Dim Clients As New Clients
            Dim arrClientList As New ArrayList
            'Populates the dropdown with all the clients.
            arrClientList = Clients.GetClients(1, "", Nothing, "", "", "", "", "", "", "", "", "", "", "", "", Nothing, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "")
            ' ClientId becomes the item value. btnSave_Click later parses it with New Guid into
            ' Invoice.ClientId, so the value must be a Guid string.
            ddClientName.DataSource = arrClientList
            ddClientName.DataValueField = "ClientId"
            ddClientName.DataTextField = "ClientName"
            ddClientName.DataBind()
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub
    ''' <summary>
    ''' Lists the projects of the client currently selected in ddClientName and puts a
    ''' "&lt;None&gt;" entry in front. It is called on first load and again from
    ''' ddClientName_SelectedIndexChanged. Because the placeholder sits at index 0, the rebind
    ''' always leaves it selected, and ProjectTaskDropDown, which runs next in both places, queries
    ''' with it.
    ''' </summary>
    Private Sub ProjectDropDown()
        Try
            Dim Project As New TTS.Project
            Dim Projects As New Projects
            Dim arrProjectList As New ArrayList
            'Populates the dropdown with project based on the parent id.
            arrProjectList = Projects.GetProjects(1, "", Nothing, "", ddClientName.SelectedValue.ToString, "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", Nothing, Nothing, Nothing, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
            Project.ProjectName = "<None>"
            Project.ProjectId = New Guid("00000000-0000-0000-0000-000000000000")
            ' The placeholder is inserted at position 0 rather than appended, so it is the default
            ' selection. Its value is the same Guid string that ddGridTaskNameFunction compares
            ' against when it decides whether to list every task of the account or only those of
            ' the selected project.
            arrProjectList.Insert(0, Project)
            ddProjectName.DataSource = arrProjectList
            ddProjectName.DataValueField = "ProjectId"
            ddProjectName.DataTextField = "ProjectName"
            ddProjectName.DataBind()
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub
    ''' <summary>
    ''' Fills ddParentTask with tasks for the project selected in ddProjectName, with a
    ''' "&lt;None&gt;" entry inserted first. The selected value is later parsed with New Guid into
    ''' Invoice.TaskId. The placeholder value is a well-formed Guid string, so saving without
    ''' choosing a task still parses.
    ''' </summary>
    Private Sub ProjectTaskDropDown()
        Try
            Dim Task As New TTS.Task
            Dim Tasks As New Tasks
            Dim arrTaskList As New ArrayList
            'Populates the dropdown with task that are created just under the project.
            arrTaskList = Tasks.GetTasks(1, "", Nothing, ddProjectName.SelectedValue.ToString, "00000000-0000-0000-0000-000000000000", "", "", "", "", "", Nothing, Nothing, #1/1/1900#, #1/1/1900#, "", "", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "", "", Nothing, "", Nothing, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "")
            Task.TaskName = "<None>"
            Task.TaskId = New Guid("00000000-0000-0000-0000-000000000000")
            arrTaskList.Insert(0, Task)
            ddParentTask.DataSource = arrTaskList
            ddParentTask.DataValueField = "TaskId"
            ddParentTask.DataTextField = "TaskName"
            ddParentTask.DataBind()
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Binds every currency returned by Currencys.GetCurrencys, with Name as text and CurrencyId as
    ''' value. Page_Load then selects the account's currency. BottomGridRows passes the selected
    ''' value to the expense query, and both save methods parse it into Invoice.CurrencyId.
    ''' </summary>
    Private Sub CurrencyDropDown()
        Try
            Dim Currency As New TTS.Currency
            Dim Currencys As New Currencys
            Dim arrCurrencyList As New ArrayList
            'Populates the dropdown for Currencys
            arrCurrencyList = Currencys.GetCurrencys("", "", "")
            ddCurrency.DataSource = arrCurrencyList
            ddCurrency.DataValueField = "CurrencyId"
            ddCurrency.DataTextField = "Name"
            ddCurrency.DataBind()
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
#End Region

#Region "The populating functions"
    ''' <summary>
    ''' Fetches the timesheet source rows for the header filters and billing period, and keeps them
    ''' in ViewState("DataTableForGrid"). It then binds the grid to a table with the same number of
    ''' rows but empty cells, so the grid takes its row count from that table while the values come
    ''' from two later passes. The first pass fills each row's dropdown lists; the second copies
    ''' values from the matching source row. There is no Try block here, so a failure surfaces in
    ''' btnPopulate_Click's handler.
    ''' </summary>
    Private Sub GridRows()
        'This populates the Grid with the Required values
        Dim ObjInvoiceTimeSheets As New InvoiceTimesheets
        Dim dtList As DataTable
        ' The billing period is passed as the raw text of the two date boxes; this page does no
        ' date parsing. The header project and task values can be the "<None>" placeholders.
        dtList = ObjInvoiceTimeSheets.GetInvoiceTimesheetbyDataTable(Session("ses_objEmployee").AccountId.ToString, ddClientName.SelectedValue.ToString, ddProjectName.SelectedValue.ToString, ddParentTask.SelectedValue.ToString, txtBillingCycleStartDate.Text.ToString, txtBillingCycleEndDate.Text.ToString)
        ' This must be stored before the first pass, because ddGridProjectNameFunction reads this
        ' key to filter each row's project list. It is also read later by the task and rate-type
        ' handlers, and by both save methods for TimesheetDate. A DataTable kept in ViewState is
        ' serialized into the page, so it survives postbacks.
        ViewState("DataTableForGrid") = dtList
        Dim dt As New DataTable
        dt.Columns.Add("Project Name", GetType(String))
        dt.Columns.Add("Task Name", GetType(String))
        dt.Columns.Add("Description", GetType(String))
        dt.Columns.Add("Actual BillingRate", GetType(String))
        dt.Columns.Add("Billing Rate", GetType(String))
        dt.Columns.Add("Actual Hours", GetType(String))
        dt.Columns.Add("Bill Hours", GetType(String))
        dt.Columns.Add("Tax 1", GetType(String))
        dt.Columns.Add("Tax 2", GetType(String))
        dt.Columns.Add("Total Amount", GetType(String))
        dt.Columns.Add("InvoiceTimesheetId", GetType(String))
        dt.Columns.Add("Rate Type", GetType(String))

        Dim i As Integer
        ' One empty row is added per source row. For example, 4 fetched timesheet rows give 4 grid
        ' rows, so grid row i pairs with source row i in every later loop on this page.
        For i = 0 To dtList.Rows.Count - 1
            Dim dr As DataRow = dt.NewRow()
            dt.Rows.Add(dr)
        Next

        grdTimeSheetBillingList.DataSource = dt
        grdTimeSheetBillingList.DataBind()

        Dim j As Integer
        ' First pass: bind every row's project, task and tax lists. This has to finish before the
        ' second pass, because SelectedValue can only name an item that already exists in the
        ' list. The text boxes looked up here are not used in this pass.
        For j = 0 To grdTimeSheetBillingList.Rows.Count - 1
            Dim ddGridProjectName As DropDownList = CType(grdTimeSheetBillingList.Rows(j).FindControl("ddGridProjectName"), DropDownList)
            Dim ddGridTaskName As DropDownList = CType(grdTimeSheetBillingList.Rows(j).FindControl("ddGridTaskName"), DropDownList)
            Dim txtGridDescription As TextBox = CType(grdTimeSheetBillingList.Rows(j).FindControl("txtGridDescription"), TextBox)
            Dim txtGridActualBillingRate As TextBox = CType(grdTimeSheetBillingList.Rows(j).FindControl("txtGridActualBillingRate"), TextBox)
            Dim txtGridBillingRate As TextBox = CType(grdTimeSheetBillingList.Rows(j).FindControl("txtGridBillingRate"), TextBox)
            Dim txtGridActualHours As TextBox = CType(grdTimeSheetBillingList.Rows(j).FindControl("txtGridActualHours"), TextBox)
            Dim txtGridBillingHours As TextBox = CType(grdTimeSheetBillingList.Rows(j).FindControl("txtGridBillingHours"), TextBox)
            Dim ddGridTax1 As DropDownList = CType(grdTimeSheetBillingList.Rows(j).FindControl("ddGridTax1"), DropDownList)
            Dim ddGridTax2 As DropDownList = CType(grdTimeSheetBillingList.Rows(j).FindControl("ddGridTax2"), DropDownList)
            Dim txtGridTotalAmount As TextBox = CType(grdTimeSheetBillingList.Rows(j).FindControl("txtGridTotalAmount"), TextBox)
            ' The project list is narrowed to projects present in the source table. The task list
            ' depends on the header project, not on this row's project.
            ddGridProjectNameFunction(ddGridProjectName)
            ddGridTaskNameFunction(ddGridTaskName)
            ddGridTax1Function(ddGridTax1)
            ddGridTax2Function(ddGridTax2)
        Next

        Dim i1 As Integer
        ' Second pass. It indexes grid rows with source row indexes, which relies on the
        ' one-to-one row count set up above.
        For i1 = 0 To dtList.Rows.Count - 1
            Dim ddGridProjectName As DropDownList = CType(grdTimeSheetBillingList.Rows(i1).FindControl("ddGridProjectName"), DropDownList)
            Dim ddGridTaskName As DropDownList = CType(grdTimeSheetBillingList.Rows(i1).FindControl("ddGridTaskName"), DropDownList)
            Dim txtGridDescription As TextBox = CType(grdTimeSheetBillingList.Rows(i1).FindControl("txtGridDescription"), TextBox)
            Dim txtGridActualBillingRate As TextBox = CType(grdTimeSheetBillingList.Rows(i1).FindControl("txtGridActualBillingRate"), TextBox)
            Dim txtGridBillingRate As TextBox = CType(grdTimeSheetBillingList.Rows(i1).FindControl("txtGridBillingRate"), TextBox)
            Dim txtGridActualHours As TextBox = CType(grdTimeSheetBillingList.Rows(i1).FindControl("txtGridActualHours"), TextBox)
            Dim txtGridBillingHours As TextBox = CType(grdTimeSheetBillingList.Rows(i1).FindControl("txtGridBillingHours"), TextBox)
            Dim ddGridTax1 As DropDownList = CType(grdTimeSheetBillingList.Rows(i1).FindControl("ddGridTax1"), DropDownList)
            Dim ddGridTax2 As DropDownList = CType(grdTimeSheetBillingList.Rows(i1).FindControl("ddGridTax2"), DropDownList)
            Dim txtGridTotalAmount As TextBox = CType(grdTimeSheetBillingList.Rows(i1).FindControl("txtGridTotalAmount"), TextBox)
            Dim DTTimeSheet As DataTable = CType(ViewState("DataTableForGrid"), DataTable)
            Dim Drtimesheet As DataRow = DTTimeSheet.Rows(i1)
            ' BillingRate and BillableHours go into the read-only "actual" boxes. The billing rate
            ' and billing hours boxes are left blank for the user, and typing into them fires the
            ' TextChanged handlers that compute the row and page totals.
            txtGridActualBillingRate.Text = Drtimesheet("BillingRate").ToString
            txtGridActualHours.Text = Drtimesheet("BillableHours").ToString
            ' The project value is always present, because the filter kept every project that
            ' appears in the table. The task value must exist in the list built by
            ' ddGridTaskNameFunction; otherwise the assignment throws ArgumentOutOfRangeException
            ' and the Populate handler redirects to the error page.
            ddGridProjectName.SelectedValue = Drtimesheet("ProjectId").ToString
            ddGridTaskName.SelectedValue = Drtimesheet("TaskId").ToString

        Next
    End Sub

    ''' <summary>
    ''' This is the expense counterpart of GridRows. It fetches expense rows for the header client,
    ''' project, billing period and selected currency, stores them in
    ''' ViewState("DataTableForGridExpense"), binds one empty grid row per expense row, and then
    ''' fills each row's lists and values in two passes. The header task is not part of this query.
    ''' </summary>
    Private Sub BottomGridRows()
        Try

            Dim ObjInvoiceTimeSheets As New InvoiceTimesheets
            Dim dt As DataTable = ObjInvoiceTimeSheets.GetInvoiceExpenseByDataTable(Session("ses_objEmployee").AccountId.ToString, ddClientName.SelectedValue.ToString, ddProjectName.SelectedValue.ToString, txtBillingCycleStartDate.Text.ToString, txtBillingCycleEndDate.Text.ToString, ddCurrency.SelectedValue)
            ' This must be set before the first pass, because ddGridExpenseProjectNameFunction
            ' filters each row's project list against this table.
            ' ddGridExpenseProjectName_SelectedIndexChanged reads it again later.
            ViewState("DataTableForGridExpense") = dt
            Dim SourceTable As New DataTable
            SourceTable.Columns.Add("Project Name", GetType(String))
            SourceTable.Columns.Add("Expense Name", GetType(String))
            SourceTable.Columns.Add("Expense Type", GetType(String))
            SourceTable.Columns.Add("Description", GetType(String))
            SourceTable.Columns.Add("Actual Amount", GetType(String))
            SourceTable.Columns.Add("Tax 1", GetType(String))
            SourceTable.Columns.Add("Tax 2", GetType(String))
            SourceTable.Columns.Add("Billed Amount", GetType(String))
            SourceTable.Columns.Add("InvoiceExpenseBillingId", GetType(String))

            ' There is one blank row per expense row, so grid row i pairs with expense row i in
            ' the second pass.
            For i As Integer = 0 To dt.Rows.Count - 1
                Dim dr As DataRow = SourceTable.NewRow()
                SourceTable.Rows.Add(dr)
            Next

            grdExpenseBillingList.DataSource = SourceTable
            grdExpenseBillingList.DataBind()
            For i As Integer = 0 To grdExpenseBillingList.Rows.Count - 1
                Dim ddGridExpenseProjectName As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridExpenseProjectName"), DropDownList)
                Dim ddGridExpenseName As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridExpenseName"), DropDownList)
                Dim ddGridExpenseType As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridExpenseType"), DropDownList)
                Dim txtGridDescription As TextBox = CType(grdExpenseBillingList.Rows(i).FindControl("txtGridDescription"), TextBox)
                Dim txtGridActualAmount As TextBox = CType(grdExpenseBillingList.Rows(i).FindControl("txtGridActualAmount"), TextBox)
                Dim ddGridTax1 As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridTax1"), DropDownList)
                Dim ddGridTax2 As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridTax2"), DropDownList)
                Dim txtGridBilledAmount As TextBox = CType(grdExpenseBillingList.Rows(i).FindControl("txtGridBilledAmount"), TextBox)
                ' Every list in the row is bound before any SelectedValue is set below. The tax
                ' lists reuse the same binders as the timesheet grid, so both grids carry the
                ' "None" entry that the tax calculations check for.
                ddGridExpenseProjectNameFunction(ddGridExpenseProjectName)
                ddGridExpenseNameFunction(ddGridExpenseName)
                ddGridExpenseTypeFunction(ddGridExpenseType)
                ddGridTax1Function(ddGridTax1)

                ddGridTax2Function(ddGridTax2)
            Next

            For i As Integer = 0 To dt.Rows.Count - 1
                Dim ddGridExpenseProjectName As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridExpenseProjectName"), DropDownList)
                Dim ddGridExpenseName As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridExpenseName"), DropDownList)
                Dim ddGridExpenseType As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridExpenseType"), DropDownList)
                Dim txtGridDescription As TextBox = CType(grdExpenseBillingList.Rows(i).FindControl("txtGridDescription"), TextBox)
                Dim txtGridActualAmount As TextBox = CType(grdExpenseBillingList.Rows(i).FindControl("txtGridActualAmount"), TextBox)
                Dim ddGridTax1 As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridTax1"), DropDownList)
                Dim ddGridTax2 As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridTax2"), DropDownList)
                Dim txtGridBilledAmount As TextBox = CType(grdExpenseBillingList.Rows(i).FindControl("txtGridBilledAmount"), TextBox)
                Dim DTTimeSheet As DataTable = CType(ViewState("DataTableForGridExpense"), DataTable)
                Dim Drtimesheet As DataRow = DTTimeSheet.Rows(i)
                ' NetAmount fills the actual amount box. Expense name and type are selected from
                ' the row's ExpenseId and ExpenseTypeId. The billed amount box stays blank until
                ' the user types into it, which triggers txtGridBilledAmount_TextChanged.
                txtGridActualAmount.Text = Drtimesheet("NetAmount").ToString
                ddGridExpenseName.SelectedValue = Drtimesheet("ExpenseId").ToString
                ddGridExpenseType.SelectedValue = Drtimesheet("ExpenseTypeId").ToString

            Next
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
#End Region

    'The Populating of Dropdown in Grid
#Region "Expense name"

    ''' <summary>
    ''' Binds every expense of the account into one row's list, with Name as text and ExpenseId as
    ''' value. The list is passed ByRef, but only the control's items change; the reference itself
    ''' is never replaced. Saves parse the selected value into ExpenseId.
    ''' </summary>
    Protected Sub ddGridExpenseNameFunction(ByRef ddGridExpenseName As DropDownList)
        Try
            Dim Expense As New TTS.Expense
            Dim Expenses As New Expenses
            Dim arrExpenseList As New ArrayList
            arrExpenseList = Expenses.GetExpenses(1, "", Nothing, "", "", Nothing, Nothing, Nothing, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "")
            ddGridExpenseName.DataSource = arrExpenseList
            ddGridExpenseName.DataValueField = "ExpenseId"
            ddGridExpenseName.DataTextField = "Name"
            ddGridExpenseName.DataBind()
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub

#End Region

#Region "Expense Type"

    ''' <summary>
    ''' Binds every expense type of the account into one row's list, with Name as text and
    ''' ExpenseTypeId as value. BottomGridRows then selects the row's ExpenseTypeId, and the save
    ''' methods parse the selection into ExpenseTypeId.
    ''' </summary>
    Protected Sub ddGridExpenseTypeFunction(ByRef ddGridExpenseType As DropDownList)
        Try
            Dim ExpenseType As New TTS.ExpenseType
            Dim ExpenseTypes As New ExpenseTypes
            Dim arrExpenseTypelist As New ArrayList
            arrExpenseTypelist = ExpenseTypes.GetExpenseTypes(1, "", Nothing, "", "", Nothing, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "")
            ddGridExpenseType.DataSource = arrExpenseTypelist
            ddGridExpenseType.DataValueField = "ExpenseTypeId"
            ddGridExpenseType.DataTextField = "Name"
            ddGridExpenseType.DataBind()
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub

#End Region

    'Taxcodes Functions
#Region "Taxcodes "

    'ddTax1 & ddTax2 functionality

    Protected Sub ddGridTax1Function(ByRef ddGridTax1 As DropDownList)
        'This populates Tax1 Dropdown menus
        Try
            ' Binds all of the account's tax codes behind a "None" entry at index 0. Every tax
            ' calculation skips a row by comparing the selected item's text with "None", so the
            ' placeholder caption must stay exactly that. Its value is a well-formed Guid string,
            ' so the saves can still parse it into TaxCodeId.
            Dim Taxcode As New TTS.TaxCode
            Dim Taxcodes As New TaxCodes
            Dim arrTaxcode As New ArrayList
            arrTaxcode = Taxcodes.GetTaxCodes(1, "", Nothing, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "")
            Taxcode.TaxCodeId = New Guid("00000000-0000-0000-0000-000000000000")
            Taxcode.Name = "None"
            arrTaxcode.Insert(0, Taxcode)
            ddGridTax1.DataSource = arrTaxcode
            ddGridTax1.DataValueField = "TaxCodeId"
            ddGridTax1.DataTextField = "Name"
            ddGridTax1.DataBind()
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the same list as the tax 1 binder, but as a separate binding, so each row's two tax
    ''' lists keep independent selections. A row's choice here feeds TaxCodeId1 on timesheet lines
    ''' and TaxCode1Id on expense lines.
    ''' </summary>
    Protected Sub ddGridTax2Function(ByRef ddGridTax2 As DropDownList)
        'This populates Tax2 Dropdown menus
        Try
            Dim Taxcode As New TTS.TaxCode
            Dim Taxcodes As New TaxCodes
            Dim arrTaxcode As New ArrayList
            arrTaxcode = Taxcodes.GetTaxCodes(1, "", Nothing, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "")
            Taxcode.TaxCodeId = New Guid("00000000-0000-0000-0000-000000000000")
            Taxcode.Name = "None"
            arrTaxcode.Insert(0, Taxcode)
            ddGridTax2.DataSource = arrTaxcode
            ddGridTax2.DataValueField = "TaxCodeId"
            ddGridTax2.DataTextField = "Name"
            ddGridTax2.DataBind()
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

#End Region

#Region "StarterGridRows"

    ''' <summary>
    ''' Binds every project of the selected client, then removes those with no row in the timesheet
    ''' source table. For example, if the client has projects A, B and C and the table holds rows
    ''' only for A and C, B is removed, leaving A and C. The ViewState table must already be stored
    ''' when this runs, or the Select call fails.
    ''' </summary>
    Protected Sub ddGridProjectNameFunction(ByRef ddGridProjectName As DropDownList)
        Try
            Dim DTTimeSheet As DataTable = CType(ViewState("DataTableForGrid"), DataTable)
            Dim Project As New TTS.Project
            Dim Projects As New Projects
            Dim arrProjectList As New ArrayList

            arrProjectList = Projects.GetProjects(1, "", Nothing, "", ddClientName.SelectedValue.ToString, "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", Nothing, Nothing, Nothing, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")

            ddGridProjectName.DataSource = arrProjectList
            ddGridProjectName.DataValueField = "ProjectId"
            ddGridProjectName.DataTextField = "ProjectName"
            ddGridProjectName.DataBind()

            For Each Project In arrProjectList
                ' DataTable.Select takes a filter expression built from the project's Guid text,
                ' and Count on the returned row array tells whether any source row uses that
                ' project. The item being removed always exists, because it was bound just above.
                If DTTimeSheet.Select("ProjectId='" + Project.ProjectId.ToString + "'").Count = 0 Then
                    ddGridProjectName.Items.Remove(ddGridProjectName.Items.FindByValue(Project.ProjectId.ToString))
                End If

            Next
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub

    ''' <summary>
    ''' This is the same filter as ddGridProjectNameFunction, but it checks the expense source table
    ''' in ViewState("DataTableForGridExpense"), so each expense row offers only projects that occur
    ''' among the fetched expenses.
    ''' </summary>
    Protected Sub ddGridExpenseProjectNameFunction(ByRef ddGridProjectName As DropDownList)
        Try
            Dim DTExpense As DataTable = CType(ViewState("DataTableForGridExpense"), DataTable)
            Dim Projects As New Projects
            Dim arrProjectList As New ArrayList
            Dim Project As TTS.Project
            arrProjectList = Projects.GetProjects(1, "", Nothing, "", ddClientName.SelectedValue.ToString, "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", Nothing, Nothing, Nothing, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
            ddGridProjectName.DataSource = arrProjectList

            ddGridProjectName.DataValueField = "ProjectId"
            ddGridProjectName.DataTextField = "ProjectName"
            ddGridProjectName.DataBind()

            For Each Project In arrProjectList
                ' A project with zero matching expense rows is dropped from this row's list. All
                ' remaining items keep the order returned by GetProjects.
                If DTExpense.Select("ProjectId='" + Project.ProjectId.ToString + "'").Count = 0 Then
                    ddGridProjectName.Items.Remove(ddGridProjectName.Items.FindByValue(Project.ProjectId.ToString))
                End If

            Next
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub

    
    ''' <summary>
    ''' Fills one timesheet row's task list. The branch depends on the header project, not on the
    ''' row's own project. When the header shows the "&lt;None&gt;" placeholder, every task of the
    ''' account is listed; otherwise only the tasks of that project are listed. No placeholder is
    ''' inserted, so an empty result leaves the list empty.
    ''' </summary>
    Protected Sub ddGridTaskNameFunction(ByRef ddGridTaskName As DropDownList)
        Try
            Dim Task As New TTS.Task
            Dim Tasks As New Tasks
            Dim arrTaskList As New ArrayList
            'if project is none, get all task
            If ddProjectName.SelectedValue = "00000000-0000-0000-0000-000000000000" Then
                ' The placeholder comparison uses the same Guid string that ProjectDropDown
                ' assigns to its "<None>" entry. This branch passes no project filter, only the
                ' account id.
                arrTaskList = Tasks.GetTasks(1, "", Nothing, "", "", "", "", "", "", "", Nothing, Nothing, #1/1/1900#, #1/1/1900#, "", "", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "", "", Nothing, "", Nothing, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "")
            Else
                'get the task of the selected project
                arrTaskList = Tasks.GetTasks(1, "", Nothing, ddProjectName.SelectedValue.ToString, "", "", "", "", "", "", Nothing, Nothing, #1/1/1900#, #1/1/1900#, "", "", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "", "", Nothing, "", Nothing, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "")

            End If
            ddGridTaskName.DataSource = arrTaskList
            ddGridTaskName.DataValueField = "TaskId"
            ddGridTaskName.DataTextField = "TaskName"
            ddGridTaskName.DataBind()
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
#End Region

#Region "ddAllFunctions"
    ''' <summary>
    ''' Rebinds projects and then tasks, in that order, because the task query reads the project
    ''' list's selection, which the rebind resets to the placeholder. Grids that are already
    ''' populated are not cleared; they keep their rows until Populate is pressed again.
    ''' </summary>
    Protected Sub ddClientName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ProjectDropDown()
            ProjectTaskDropDown()
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Only the header task list depends on the project, so only it is rebound here. The grids are
    ''' left unchanged until the next populate.
    ''' </summary>
    Protected Sub ddProjectName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ProjectTaskDropDown()
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub
    ''' <summary>
    ''' Enables both Save buttons and records the populate in ViewState, so Page_Load stops
    ''' disabling them on later postbacks. It then loads and shows the grid or grids selected by
    ''' rblReport and hides the other. The three If blocks test distinct values, so at most one
    ''' runs. If none is chosen, the buttons are still enabled but no grid is loaded.
    ''' </summary>
    Protected Sub btnPopulate_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' enables save buttons
            btnSave.Enabled = True
            btnSavePrint.Enabled = True

            ' set the viewstate value 
            ViewState("Populate") = True
            'If both radio is selected
            If rblReport.SelectedValue = "3" Then
                ' For "3" both grids are loaded. They use separate ViewState keys, so neither load
                ' overwrites the other's source table.
                GridRows()
                BottomGridRows()
                DownGrid.Visible = True
                upGrid.Visible = True
            End If
            'If expense selected
            If rblReport.SelectedValue = "2" Then
                BottomGridRows()
                ' For expenses only, the timesheet grid is hidden. Its rows, however, are whatever
                ' the last populate left there.
                upGrid.Visible = False
                DownGrid.Visible = True
            End If
            'If Timesheet seleted
            If rblReport.SelectedValue = "1" Then
                GridRows()
                DownGrid.Visible = False
                upGrid.Visible = True
            End If
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub

    'dd1 selection Dropdown value
    Protected Sub ddGridProjectName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            ' Inside a GridView template the list's NamingContainer is its GridViewRow, which
            ' identifies the row whose task list must follow the new project. Any exception in
            ' this handler is caught by the empty Catch and discarded, without redirecting.
            Dim ddlump As DropDownList = DirectCast(sender, DropDownList)
            Dim row As GridViewRow = DirectCast(ddlump.NamingContainer, GridViewRow)
            ProjectTaskDropDownGrid(ddlump, row)


        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Rebinds the task list of the same timesheet row to the tasks of the project just picked in
    ''' it. The row index is applied to grdTimeSheetBillingList, so this is meant for lists in the
    ''' timesheet grid. The actual rate and hours boxes are not refreshed here; that happens when a
    ''' task change event fires.
    ''' </summary>
    Private Sub ProjectTaskDropDownGrid(ByRef drpsender As DropDownList, ByVal row As GridViewRow)
        Try


            Dim Task As New TTS.Task
            Dim Tasks As New Tasks
            Dim arrTaskList As New ArrayList
            Dim ddGridTaskName As DropDownList = CType(grdTimeSheetBillingList.Rows(row.RowIndex).FindControl("ddGridTaskName"), DropDownList)


            ' The query is filtered by the row's chosen project plus the same fixed Guid argument
            ' that the header ProjectTaskDropDown passes.
            arrTaskList = Tasks.GetTasks(1, "", Nothing, drpsender.SelectedValue.ToString, "00000000-0000-0000-0000-000000000000", "", "", "", "", "", Nothing, Nothing, #1/1/1900#, #1/1/1900#, "", "", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "", "", Nothing, "", Nothing, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "")
           
            ddGridTaskName.DataSource = arrTaskList
            ddGridTaskName.DataValueField = "TaskId"
            ddGridTaskName.DataTextField = "TaskName"
            ddGridTaskName.DataBind()

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub

    'dd2 selection
    Protected Sub ddGridTaskName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Refreshes the actual rate and actual hours of every timesheet row, not only the row that
        ' changed. For each row it looks up the source row with the same project and task. The
        ' loop runs over the ViewState table's row count, which equals the grid's row count after
        ' GridRows.
        Try
            Dim DTTimeSheet As DataTable = CType(ViewState("DataTableForGrid"), DataTable)

            For i As Integer = 0 To DTTimeSheet.Rows.Count - 1
                Dim ddGridProjectName As DropDownList = CType(grdTimeSheetBillingList.Rows(i).FindControl("ddGridProjectName"), DropDownList)
                Dim ddGridTaskName As DropDownList = CType(grdTimeSheetBillingList.Rows(i).FindControl("ddGridTaskName"), DropDownList)
                Dim txtGridDescription As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridDescription"), TextBox)
                Dim txtGridActualBillingRate As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridActualBillingRate"), TextBox)
                Dim txtGridBillingRate As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridBillingRate"), TextBox)
                Dim txtGridActualHours As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridActualHours"), TextBox)
                Dim txtGridBillingHours As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridBillingHours"), TextBox)
                Dim ddGridTax1 As DropDownList = CType(grdTimeSheetBillingList.Rows(i).FindControl("ddGridTax1"), DropDownList)
                Dim ddGridTax2 As DropDownList = CType(grdTimeSheetBillingList.Rows(i).FindControl("ddGridTax2"), DropDownList)
                Dim txtGridTotalAmount As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridTotalAmount"), TextBox)

              
                Dim DTTimeSheets As DataTable = CType(ViewState("DataTableForGrid"), DataTable)
                ' The lookup matches on ProjectId and TaskId together. For example, a row showing
                ' project P with task T reads the single source row whose ProjectId is P and whose
                ' TaskId is T. SingleOrDefault returns Nothing when no row matches and throws when
                ' several do; in either case the row read below fails and the catch redirects to
                ' ErrorPage.aspx.
                Dim Drtimesheet As DataRow = DTTimeSheets.Select("ProjectId = '" & ddGridProjectName.SelectedValue.ToString() & "' AND TaskId = '" & ddGridTaskName.SelectedValue.ToString() & "' ").SingleOrDefault

                    ' Only the two "actual" boxes are overwritten. The user's billing rate,
                    ' billing hours and totals stay as typed, so the page totals are not
                    ' recalculated by this handler.
                    txtGridActualBillingRate.Text = Drtimesheet("BillingRate").ToString
                    txtGridActualHours.Text = Drtimesheet("BillableHours").ToString


            Next
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    'Rate type selection
    Protected Sub ddGridRateType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Performs the same project-and-task lookup and refill as
        ' ddGridTaskName_SelectedIndexChanged, across every row. The rate type list itself is
        ' never read here, and its selection does not change any value.
        Try
            Dim DTTimeSheet As DataTable = CType(ViewState("DataTableForGrid"), DataTable)

            For i As Integer = 0 To DTTimeSheet.Rows.Count - 1
                Dim ddGridProjectName As DropDownList = CType(grdTimeSheetBillingList.Rows(i).FindControl("ddGridProjectName"), DropDownList)
                Dim ddGridTaskName As DropDownList = CType(grdTimeSheetBillingList.Rows(i).FindControl("ddGridTaskName"), DropDownList)
                Dim txtGridDescription As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridDescription"), TextBox)
                Dim txtGridActualBillingRate As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridActualBillingRate"), TextBox)
                Dim txtGridBillingRate As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridBillingRate"), TextBox)
                Dim txtGridActualHours As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridActualHours"), TextBox)
                Dim txtGridBillingHours As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridBillingHours"), TextBox)
                Dim ddGridTax1 As DropDownList = CType(grdTimeSheetBillingList.Rows(i).FindControl("ddGridTax1"), DropDownList)
                Dim ddGridTax2 As DropDownList = CType(grdTimeSheetBillingList.Rows(i).FindControl("ddGridTax2"), DropDownList)
                Dim txtGridTotalAmount As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridTotalAmount"), TextBox)
                Dim DTTimeSheets As DataTable = CType(ViewState("DataTableForGrid"), DataTable)
                Dim Drtimesheet As DataRow = DTTimeSheets.Select("ProjectId = '" & ddGridProjectName.SelectedValue.ToString() & "' AND TaskId = '" & ddGridTaskName.SelectedValue.ToString() & "' ").SingleOrDefault

                ' Unlike the other assignments, this one stores the cell object through an
                ' implicit conversion to String rather than calling ToString.
                txtGridActualBillingRate.Text = Drtimesheet("BillingRate")
                txtGridActualHours.Text = Drtimesheet("BillableHours").ToString

            Next
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub


    ''' <summary>
    ''' Refills the actual amount of every expense row from the expense source row with the same
    ''' project. Because it matches on ProjectId alone, it expects at most one expense row per
    ''' project. If two rows share a project, SingleOrDefault throws and the handler redirects to
    ''' the error page.
    ''' </summary>
    Protected Sub ddGridExpenseProjectName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim DTExpense As DataTable = CType(ViewState("DataTableForGridExpense"), DataTable)

            For i As Integer = 0 To DTExpense.Rows.Count - 1
                Dim ddGridExpenseProjectName As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridExpenseProjectName"), DropDownList)
                Dim ddGridExpenseName As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridExpenseName"), DropDownList)
                Dim ddGridExpenseType As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridExpenseType"), DropDownList)
                Dim txtGridDescription As TextBox = CType(grdExpenseBillingList.Rows(i).FindControl("txtGridDescription"), TextBox)
                Dim txtGridActualAmount As TextBox = CType(grdExpenseBillingList.Rows(i).FindControl("txtGridActualAmount"), TextBox)
                Dim ddGridTax1 As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridTax1"), DropDownList)
                Dim ddGridTax2 As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridTax2"), DropDownList)
                Dim txtGridBilledAmount As TextBox = CType(grdExpenseBillingList.Rows(i).FindControl("txtGridBilledAmount"), TextBox)
                Dim DTTimeSheets1 As DataTable = CType(ViewState("DataTableForGridExpense"), DataTable)
                ' Only the row's selected project is used in the filter; expense name and type
                ' play no part in the lookup.
                Dim Drtimesheet As DataRow = DTTimeSheets1.Select("ProjectId = '" & ddGridExpenseProjectName.SelectedValue.ToString() & "'").SingleOrDefault
                txtGridActualAmount.Text = Drtimesheet("NetAmount").ToString
            Next


        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub
#End Region

    'GridTextbox(Billing rate,billing hours,Billed Amount and total)
#Region "GridTextbox(Billing rate,billing hours,Billed Amount and total)"

    ''' <summary>
    ''' When a row's billing rate changes, the row total becomes rate times billing hours. For
    ''' example, 50 times 7.5 gives 375. The sub total is then rebuilt from every visible grid, and
    ''' the grand total is refreshed. Text that is not numeric throws during conversion and sends
    ''' the user to the error page.
    ''' </summary>
    Protected Sub txtGridBillingRate_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim txtBillingRate As TextBox = DirectCast(sender, TextBox)
            Dim txtBillingGrid As GridViewRow = DirectCast(txtBillingRate.NamingContainer, GridViewRow)
            Dim txtGridBillingHours As TextBox = CType(grdTimeSheetBillingList.Rows(txtBillingGrid.RowIndex).FindControl("txtGridBillingHours"), TextBox)
            Dim txtGridTotalAmount As TextBox = CType(grdTimeSheetBillingList.Rows(txtBillingGrid.RowIndex).FindControl("txtGridTotalAmount"), TextBox)
            ' Text.Count counts the characters of the string. With empty hours the row total keeps
            ' its previous value instead of failing on an empty conversion.
            If txtGridBillingHours.Text.Count > 0 Then
                txtGridTotalAmount.Text = CType(txtBillingRate.Text.ToString, Decimal) * CType(txtGridBillingHours.Text.ToString, Decimal)
            End If

            Dim totalAmount As Decimal = 0
            ' The sub total is rebuilt from scratch on each change rather than adjusted by the
            ' difference. It adds each timesheet row total when the report choice includes
            ' timesheets, and each expense billed amount when it includes expenses. Empty boxes
            ' are skipped.
            If rblReport.SelectedValue = "3" Or rblReport.SelectedValue = "1" Then
                'for timesheet

                For i As Integer = 0 To grdTimeSheetBillingList.Rows.Count - 1
                    Dim txtGridTotalAmount1 As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridTotalAmount"), TextBox)
                    If txtGridTotalAmount1.Text.Count > 0 Then
                        totalAmount = totalAmount + (CType(txtGridTotalAmount1.Text.ToString, Decimal))
                    End If
                Next
            End If
            If rblReport.SelectedValue = "3" Or rblReport.SelectedValue = "2" Then
                'for expense


                For i As Integer = 0 To grdExpenseBillingList.Rows.Count - 1
                    Dim txtGridBilledAmount As TextBox = CType(grdExpenseBillingList.Rows(i).FindControl("txtGridBilledAmount"), TextBox)
                    If txtGridBilledAmount.Text.Count > 0 Then
                        totalAmount = totalAmount + (CType(txtGridBilledAmount.Text.ToString, Decimal))
                    End If
                Next
            End If

            'for grand total 
            txtOutOfGridSubTotal.Text = totalAmount.ToString()
            ' The tax totals are not recomputed here. GrandTotalFunction adds whatever the tax
            ' boxes already hold to the new sub total.
            GrandTotalFunction()

            txtGridBillingHours.Focus()
            ' Focus moves to the same row's hours box. The onfocus attribute calls the client-side
            ' SetCursorToTextEnd with the box's id, so the caret lands after the existing text.
            txtGridBillingHours.Attributes.Add("onfocus", "return SetCursorToTextEnd(this.id);")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors txtGridBillingRate_TextChanged, but is triggered from the hours box. The row total
    ''' is rate times hours, the sub total is rebuilt from the grids chosen in rblReport, and the
    ''' grand total is refreshed, while the tax totals keep their previous values.
    ''' </summary>
    Protected Sub txtGridBillingHours_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim txtGridBillingHours As TextBox = DirectCast(sender, TextBox)
            Dim txtBillingGrid As GridViewRow = DirectCast(txtGridBillingHours.NamingContainer, GridViewRow)
            Dim txtBillingRate As TextBox = CType(grdTimeSheetBillingList.Rows(txtBillingGrid.RowIndex).FindControl("txtGridBillingRate"), TextBox)
            Dim txtGridTotalAmount As TextBox = CType(grdTimeSheetBillingList.Rows(txtBillingGrid.RowIndex).FindControl("txtGridTotalAmount"), TextBox)
            ' Only the rate box is checked for emptiness. If the user clears the hours box, the
            ' empty hours text fails conversion to Decimal and the handler redirects to the error
            ' page.
            If txtBillingRate.Text.Count > 0 Then
                txtGridTotalAmount.Text = CType(txtBillingRate.Text.ToString, Decimal) * CType(txtGridBillingHours.Text.ToString, Decimal)
            End If
            Dim totalAmount As Decimal = 0
            If rblReport.SelectedValue = "3" Or rblReport.SelectedValue = "1" Then
                'for timesheet

                For i As Integer = 0 To grdTimeSheetBillingList.Rows.Count - 1
                    Dim txtGridTotalAmount1 As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridTotalAmount"), TextBox)
                    If txtGridTotalAmount1.Text.Count > 0 Then
                        totalAmount = totalAmount + (CType(txtGridTotalAmount1.Text.ToString, Decimal))
                    End If
                Next
            End If
            If rblReport.SelectedValue = "3" Or rblReport.SelectedValue = "2" Then
                'for expense

                For i As Integer = 0 To grdExpenseBillingList.Rows.Count - 1
                    Dim txtGridBilledAmount As TextBox = CType(grdExpenseBillingList.Rows(i).FindControl("txtGridBilledAmount"), TextBox)
                    If txtGridBilledAmount.Text.Count > 0 Then
                        totalAmount = totalAmount + (CType(txtGridBilledAmount.Text.ToString, Decimal))
                    End If
                Next
            End If

            'for grand total 
            txtOutOfGridSubTotal.Text = totalAmount.ToString()
            GrandTotalFunction()

            txtGridBillingHours.Focus()
            Dim ddGridTax1 As DropDownList = CType(grdTimeSheetBillingList.Rows(txtBillingGrid.RowIndex).FindControl("ddGridTax1"), DropDownList)
            ' Two Focus calls are made, and the page keeps only the last one requested, so the tax
            ' 1 list of this row ends up focused.
            ddGridTax1.Focus()
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Sums the sub total box and the two tax boxes into the grand total box. For example, a sub
    ''' total of 375, tax 2 of 18.75 and an empty tax 1 give 393.75. A tax box is added only when it
    ''' has text.
    ''' </summary>
    Public Sub GrandTotalFunction()
        Try
            ' The sub total box must already hold a number. An empty sub total fails conversion
            ' and sends the user to the error page, so callers set it first.
            Dim GridTotal As Decimal = CType(txtOutOfGridSubTotal.Text.ToString, Decimal) 'sub total so far
            If txtOutOfGridTax2.Text.Count > 0 Then
                GridTotal = GridTotal + CType(txtOutOfGridTax2.Text.ToString, Decimal)
            End If
            If txtOutOfGridTax1.Text.Count <> 0 Then
                GridTotal = GridTotal + CType(txtOutOfGridTax1.Text.ToString, Decimal)
            End If

            txtOutOfGrid3GrandTotal.Text = GridTotal.ToString
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the sub total from the selected grids, then recomputes the tax 1 and tax 2 totals
    ''' against the current row amounts, and finally refreshes the grand total. This is the only
    ''' text-change handler on the page that recomputes the taxes.
    ''' </summary>
    Protected Sub txtGridBilledAmount_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim txtGridBilledAmount As TextBox = DirectCast(sender, TextBox)
            Dim totalAmount As Decimal = 0
            If rblReport.SelectedValue = "3" Or rblReport.SelectedValue = "1" Then
                'for timesheet

                For i As Integer = 0 To grdTimeSheetBillingList.Rows.Count - 1
                    Dim txtGridTotalAmount As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridTotalAmount"), TextBox)
                    If txtGridTotalAmount.Text.Count > 0 Then
                        totalAmount = totalAmount + (CType(txtGridTotalAmount.Text.ToString, Decimal))
                    End If
                Next
            End If
            If rblReport.SelectedValue = "3" Or rblReport.SelectedValue = "2" Then
                'for expense

                For i As Integer = 0 To grdExpenseBillingList.Rows.Count - 1
                    Dim txtGridBilledAmount1 As TextBox = CType(grdExpenseBillingList.Rows(i).FindControl("txtGridBilledAmount"), TextBox)
                    If txtGridBilledAmount1.Text.Count > 0 Then
                        totalAmount = totalAmount + (CType(txtGridBilledAmount1.Text.ToString, Decimal))
                    End If
                Next
            End If

            'for grand total 
            txtOutOfGridSubTotal.Text = totalAmount.ToString()
            'tax1 amount calculation when Billed Amount is changed
            DownGridBilledAmountChangeFucntionForTax1()
            'tax2 amount calculation when Billed Amount is changed
            DownGridBilledAmountChangeFunctionForTax2()
            ' Each tax function already calls GrandTotalFunction. This final call repeats it once
            ' both tax boxes hold their new values, so the grand total reflects the sub total and
            ' both taxes together.
            GrandTotalFunction()
            ' When the billed amount box regains focus, it calls the client-side
            ' SetCursorToTextEnd so that editing continues at the end of the text.
            txtGridBilledAmount.Attributes.Add("onfocus", "return SetCursorToTextEnd(this.id);")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ' Billed Amount tax caluculation



#Region "DownGridBilledAmount ChangeFucntion For Tax 1"

    ''' <summary>
    ''' Recomputes the tax 1 total from scratch over every row of the selected grids. A row is
    ''' skipped when its tax 1 list shows "None"; otherwise its tax code is fetched by id. A formula
    ''' starting with "N" is applied to the row's amount: the timesheet total or the expense billed
    ''' amount. Any other formula is treated as a fixed amount. The result goes to the tax 1 box,
    ''' and the grand total is refreshed.
    ''' </summary>
    Public Sub DownGridBilledAmountChangeFucntionForTax1()
        Try
            Dim TaxCode As New TTS.TaxCode
            Dim TaxCodes As New TaxCodes
            Dim TotalTax As Decimal = 0
            If rblReport.SelectedValue = "3" Or rblReport.SelectedValue = "1" Then
                'for timesheet
                For i As Integer = 0 To grdTimeSheetBillingList.Rows.Count - 1
                    Dim DDTax1 As DropDownList = CType(grdTimeSheetBillingList.Rows(i).FindControl("ddGridTax1"), DropDownList)
                        ' The skip test compares the visible text, not the value, so it depends on
                        ' the "None" caption that the tax list binders insert.
                        If Not DDTax1.SelectedItem.Text.ToString = "None" Then
                            TaxCode = TaxCodes.GetById(DDTax1.SelectedValue.ToString)
                        If TaxCode.Formula.StartsWith("N") Then
                            Dim txtGridTotalAmount As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridTotalAmount"), TextBox)
                            If txtGridTotalAmount.Text.Count > 0 Then
                                ' For a formula starting with "N", the text after the first "*" is
                                ' taken as a multiplier. For example, "N*0.05" on a row total of
                                ' 200 gives 0.05 times 200, which is 10. If there is no "*",
                                ' IndexOf returns -1, Substring(0) keeps the whole formula, and
                                ' its conversion to Decimal fails.
                                TaxCode.Formula = TaxCode.Formula.Substring(TaxCode.Formula.IndexOf("*") + 1)
                                TaxCode.Formula.Replace(" ", "")
                                TotalTax = TotalTax + (CType(TaxCode.Formula.ToString, Decimal)) * (CType(txtGridTotalAmount.Text.ToString, Decimal))
                            End If
                        Else
                            ' A formula without the "N" prefix is converted to a Decimal and added
                            ' once for the row, whether or not the row has an amount. For example,
                            ' "15" adds 15 per row that selects this code.
                            TotalTax = TotalTax + (CType(TaxCode.Formula.ToString, Decimal))
                        End If
                    End If

                Next
            End If
            ' The expense rows use their billed amount box as the base for "N" formulas, where the
            ' timesheet rows use their total amount box.
            If rblReport.SelectedValue = "3" Or rblReport.SelectedValue = "2" Then
                'for expense
                For i As Integer = 0 To grdExpenseBillingList.Rows.Count - 1
                    Dim DDTax1 As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridTax1"), DropDownList)
                        If Not DDTax1.SelectedItem.Text.ToString = "None" Then
                            TaxCode = TaxCodes.GetById(DDTax1.SelectedValue.ToString)
                        If TaxCode.Formula.StartsWith("N") Then
                            Dim txtGridTotalAmountExpense As TextBox = CType(grdExpenseBillingList.Rows(i).FindControl("txtGridBilledAmount"), TextBox)
                            If txtGridTotalAmountExpense.Text.Count > 0 Then
                                TaxCode.Formula = TaxCode.Formula.Substring(TaxCode.Formula.IndexOf("*") + 1)
                                TaxCode.Formula.Replace(" ", "")
                                TotalTax = TotalTax + (CType(TaxCode.Formula.ToString, Decimal)) * (CType(txtGridTotalAmountExpense.Text.ToString, Decimal))
                            End If
                        Else
                            TotalTax = TotalTax + (CType(TaxCode.Formula.ToString, Decimal))
                        End If
                    End If

                Next
            End If
            ' The box is overwritten, not added to, because TotalTax already covers every row in
            ' scope.
            txtOutOfGridTax1.Text = TotalTax.ToString
            GrandTotalFunction()
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
#End Region

#Region "DownGridBilledAmount ChangeFucntion For Tax 2"

    ''' <summary>
    ''' Uses the same calculation as the tax 1 recompute, but reads each row's tax 2 list and writes
    ''' the result to the tax 2 box. It runs from txtGridBilledAmount_TextChanged after the tax 1
    ''' recompute.
    ''' </summary>
    Public Sub DownGridBilledAmountChangeFunctionForTax2()
        Try
            Dim TaxCode As New TTS.TaxCode
            Dim TaxCodes As New TaxCodes
            Dim TotalTax As Decimal = 0
            If rblReport.SelectedValue = "3" Or rblReport.SelectedValue = "1" Then
                'for timesheet
                For i As Integer = 0 To grdTimeSheetBillingList.Rows.Count - 1
                    Dim DDTax2 As DropDownList = CType(grdTimeSheetBillingList.Rows(i).FindControl("ddGridTax2"), DropDownList)
                        If Not DDTax2.SelectedItem.Text.ToString = "None" Then
                            TaxCode = TaxCodes.GetById(DDTax2.SelectedValue.ToString)
                        If TaxCode.Formula.StartsWith("N") Then
                            Dim txtGridTotalAmount As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridTotalAmount"), TextBox)
                            If txtGridTotalAmount.Text.Count > 0 Then
                                ' The multiplier is taken from after the first "*". For example,
                                ' "N*0.1" on a billed amount of 80 adds 8 to the tax 2 total.
                                TaxCode.Formula = TaxCode.Formula.Substring(TaxCode.Formula.IndexOf("*") + 1)
                                TaxCode.Formula.Replace(" ", "")
                                TotalTax = TotalTax + (CType(TaxCode.Formula.ToString, Decimal)) * (CType(txtGridTotalAmount.Text.ToString, Decimal))
                            End If
                        Else
                            TotalTax = TotalTax + (CType(TaxCode.Formula.ToString, Decimal))
                        End If
                    End If

                Next
            End If
            If rblReport.SelectedValue = "3" Or rblReport.SelectedValue = "2" Then
                'for expense

                For i As Integer = 0 To grdExpenseBillingList.Rows.Count - 1
                    Dim DDTax2 As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridTax2"), DropDownList)
                        If Not DDTax2.SelectedItem.Text.ToString = "None" Then
                            TaxCode = TaxCodes.GetById(DDTax2.SelectedValue.ToString)
                        If TaxCode.Formula.StartsWith("N") Then
                            Dim txtGridTotalAmountExpense As TextBox = CType(grdExpenseBillingList.Rows(i).FindControl("txtGridBilledAmount"), TextBox)
                            If txtGridTotalAmountExpense.Text.Count > 0 Then
                                TaxCode.Formula = TaxCode.Formula.Substring(TaxCode.Formula.IndexOf("*") + 1)
                                TaxCode.Formula.Replace(" ", "")
                                TotalTax = TotalTax + (CType(TaxCode.Formula.ToString, Decimal)) * (CType(txtGridTotalAmountExpense.Text.ToString, Decimal))
                            End If
                        Else
                            TotalTax = TotalTax + (CType(TaxCode.Formula.ToString, Decimal))
                        End If
                    End If

                Next
            End If
            ' The tax 2 box then feeds GrandTotalFunction together with the sub total and the tax
            ' 1 box.
            txtOutOfGridTax2.Text = TotalTax.ToString
            GrandTotalFunction()

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

#End Region

#End Region

#Region "tax 1 function"
    ''' <summary>
    ''' Handles a change in a tax 1 list in either grid. When the changed list shows a real code,
    ''' the tax 1 total is recomputed over every row in scope, just as in
    ''' DownGridBilledAmountChangeFucntionForTax1. When the changed list is set to "None", the loops
    ''' are skipped and the tax 1 total is written as 0, whatever the other rows have selected.
    ''' </summary>
    Protected Sub ddGridTax1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim ddTax1 As DropDownList = DirectCast(sender, DropDownList)
            Dim ddTax1Grid As GridViewRow = DirectCast(ddTax1.NamingContainer, GridViewRow)

            Dim TaxCode As New TTS.TaxCode
            Dim TaxCodes As New TaxCodes
            Dim TotalTax As Decimal = 0

            ' This test looks only at the list that fired the event. Each row's own "None" test
            ' inside the loops decides which rows contribute.
            If Not ddTax1.SelectedItem.Text.ToString = "None" Then
                If rblReport.SelectedValue = "3" Or rblReport.SelectedValue = "1" Then
                    'for timesheet
                    For i As Integer = 0 To grdTimeSheetBillingList.Rows.Count - 1
                        Dim rowTax1 As DropDownList = CType(grdTimeSheetBillingList.Rows(i).FindControl("ddGridTax1"), DropDownList)

                        If Not rowTax1.SelectedItem.Text.ToString = "None" Then
                            TaxCode = TaxCodes.GetById(rowTax1.SelectedValue.ToString)
                            If TaxCode.Formula.StartsWith("N") Then
                                Dim txtGridTotalAmount As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridTotalAmount"), TextBox)
                                If txtGridTotalAmount.Text.Count > 0 Then
                                    TaxCode.Formula = TaxCode.Formula.Substring(TaxCode.Formula.IndexOf("*") + 1)
                                    TaxCode.Formula.Replace(" ", "")
                                    TotalTax = TotalTax + (CType(TaxCode.Formula.ToString, Decimal)) * (CType(txtGridTotalAmount.Text.ToString, Decimal))
                                End If
                            Else
                                TotalTax = TotalTax + (CType(TaxCode.Formula.ToString, Decimal))
                            End If
                        End If
                    Next
                End If
                If rblReport.SelectedValue = "3" Or rblReport.SelectedValue = "2" Then
                    'for expense

                    For i As Integer = 0 To grdExpenseBillingList.Rows.Count - 1
                        Dim rowTax1 As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridTax1"), DropDownList)

                        If Not rowTax1.SelectedItem.Text.ToString = "None" Then
                            TaxCode = TaxCodes.GetById(rowTax1.SelectedValue.ToString)
                            If TaxCode.Formula.StartsWith("N") Then
                                Dim txtGridTotalAmountExpense As TextBox = CType(grdExpenseBillingList.Rows(i).FindControl("txtGridBilledAmount"), TextBox)
                                If txtGridTotalAmountExpense.Text.Count > 0 Then
                                    TaxCode.Formula = TaxCode.Formula.Substring(TaxCode.Formula.IndexOf("*") + 1)
                                    TaxCode.Formula.Replace(" ", "")
                                    TotalTax = TotalTax + (CType(TaxCode.Formula.ToString, Decimal)) * (CType(txtGridTotalAmountExpense.Text.ToString, Decimal))
                                End If
                            Else
                                TotalTax = TotalTax + (CType(TaxCode.Formula.ToString, Decimal))
                            End If
                        End If
                    Next
                End If
            End If
            
            txtOutOfGridTax1.Text = TotalTax.ToString
            GrandTotalFunction()
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub
    ''' <summary>
    ''' Performs the same computation as ddGridTax1_SelectedIndexChanged. It recomputes over all
    ''' rows only when the changed list holds a real code, and otherwise writes 0 to the tax 1 box
    ''' before refreshing the grand total.
    ''' </summary>
    Protected Sub ddGridTax1_SelectedIndexChanged1(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim ddTax1 As DropDownList = DirectCast(sender, DropDownList)
            Dim ddTax1Grid As GridViewRow = DirectCast(ddTax1.NamingContainer, GridViewRow)

            Dim taxcode As New TTS.TaxCode
            Dim taxcodes As New TaxCodes
            Dim totaltax As Decimal = 0

            If Not ddTax1.SelectedItem.Text.ToString = "None" Then
                If rblReport.SelectedValue = "3" Or rblReport.SelectedValue = "1" Then
                    'for timesheet
                    For i As Integer = 0 To grdTimeSheetBillingList.Rows.Count - 1
                        Dim dd1tax1 As DropDownList = CType(grdTimeSheetBillingList.Rows(i).FindControl("ddGridTax1"), DropDownList)

                        If Not dd1tax1.SelectedItem.Text.ToString = "None" Then
                            taxcode = taxcodes.GetById(dd1tax1.SelectedValue.ToString)
                            If taxcode.Formula.StartsWith("N") Then
                                Dim gtxt As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridTotalAmount"), TextBox)
                                ' Row totals that are still empty are skipped for "N" formulas. A
                                ' fixed-amount formula in the Else branch is still added for that
                                ' row.
                                If gtxt.Text.Count > 0 Then
                                    taxcode.Formula = taxcode.Formula.Substring(taxcode.Formula.IndexOf("*") + 1)
                                    taxcode.Formula.Replace(" ", "")
                                    totaltax = totaltax + (CType(taxcode.Formula.ToString, Decimal)) * (CType(gtxt.Text.ToString, Decimal))
                                End If
                            Else
                                totaltax = totaltax + (CType(taxcode.Formula.ToString, Decimal))
                            End If
                        End If
                    Next
                End If
                If rblReport.SelectedValue = "3" Or rblReport.SelectedValue = "2" Then
                    'for expense

                    For i As Integer = 0 To grdExpenseBillingList.Rows.Count - 1
                        Dim dd1tax1 As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridTax1"), DropDownList)

                        If Not dd1tax1.SelectedItem.Text.ToString = "None" Then
                            taxcode = taxcodes.GetById(dd1tax1.SelectedValue.ToString)
                            If taxcode.Formula.StartsWith("N") Then
                                Dim gtxtexpense As TextBox = CType(grdExpenseBillingList.Rows(i).FindControl("txtGridBilledAmount"), TextBox)
                                If gtxtexpense.Text.Count > 0 Then
                                    taxcode.Formula = taxcode.Formula.Substring(taxcode.Formula.IndexOf("*") + 1)
                                    taxcode.Formula.Replace(" ", "")
                                    totaltax = totaltax + (CType(taxcode.Formula.ToString, Decimal)) * (CType(gtxtexpense.Text.ToString, Decimal))
                                End If
                            Else
                                totaltax = totaltax + (CType(taxcode.Formula.ToString, Decimal))
                            End If
                        End If
                    Next
                End If
            End If

            txtOutOfGridTax1.Text = totaltax.ToString
            GrandTotalFunction()
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub
    ''' <summary>
    ''' This is the tax 2 counterpart of ddGridTax1_SelectedIndexChanged. It recomputes the tax 2
    ''' total over every row in scope when the changed list holds a real code, and writes 0 when it
    ''' is set to "None". The tax 1 box is left untouched.
    ''' </summary>
    Protected Sub ddGridTax2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim ddTax2 As DropDownList = DirectCast(sender, DropDownList)
            Dim ddTax2Grid As GridViewRow = DirectCast(ddTax2.NamingContainer, GridViewRow)

            Dim TaxCode As New TTS.TaxCode
            Dim TaxCodes As New TaxCodes
            Dim TotalTax As Decimal = 0

            If Not ddTax2.SelectedItem.Text.ToString = "None" Then
                If rblReport.SelectedValue = "3" Or rblReport.SelectedValue = "1" Then
                    'for timesheet
                    For i As Integer = 0 To grdTimeSheetBillingList.Rows.Count - 1
                        Dim rowTax2 As DropDownList = CType(grdTimeSheetBillingList.Rows(i).FindControl("ddGridTax2"), DropDownList)

                        If Not rowTax2.SelectedItem.Text.ToString = "None" Then
                            TaxCode = TaxCodes.GetById(rowTax2.SelectedValue.ToString)
                            If TaxCode.Formula.StartsWith("N") Then
                                Dim txtGridTotalAmount As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridTotalAmount"), TextBox)
                                If txtGridTotalAmount.Text.Count > 0 Then
                                    TaxCode.Formula = TaxCode.Formula.Substring(TaxCode.Formula.IndexOf("*") + 1)
                                    TaxCode.Formula.Replace(" ", "")
                                    TotalTax = TotalTax + (CType(TaxCode.Formula.ToString, Decimal)) * (CType(txtGridTotalAmount.Text.ToString, Decimal))
                                End If
                            Else
                                TotalTax = TotalTax + (CType(TaxCode.Formula.ToString, Decimal))
                            End If
                        End If
                    Next
                End If

                If rblReport.SelectedValue = "3" Or rblReport.SelectedValue = "2" Then
                    'for expense

                    For i As Integer = 0 To grdExpenseBillingList.Rows.Count - 1
                        Dim rowTax2 As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridTax2"), DropDownList)

                        If Not rowTax2.SelectedItem.Text.ToString = "None" Then
                            TaxCode = TaxCodes.GetById(rowTax2.SelectedValue.ToString)
                            If TaxCode.Formula.StartsWith("N") Then
                                Dim txtGridTotalAmountExpense As TextBox = CType(grdExpenseBillingList.Rows(i).FindControl("txtGridBilledAmount"), TextBox)
                                If txtGridTotalAmountExpense.Text.Count > 0 Then
                                    TaxCode.Formula = TaxCode.Formula.Substring(TaxCode.Formula.IndexOf("*") + 1)
                                    TaxCode.Formula.Replace(" ", "")
                                    TotalTax = TotalTax + (CType(TaxCode.Formula.ToString, Decimal)) * (CType(txtGridTotalAmountExpense.Text.ToString, Decimal))
                                End If
                            Else
                                TotalTax = TotalTax + (CType(TaxCode.Formula.ToString, Decimal))
                            End If
                        End If
                    Next
                End If
            End If
            
            txtOutOfGridTax2.Text = TotalTax.ToString
            GrandTotalFunction()
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub
    ''' <summary>
    ''' Performs the same computation as ddGridTax2_SelectedIndexChanged, writing to the tax 2 box
    ''' and then refreshing the grand total.
    ''' </summary>
    Protected Sub ddGridTax2_SelectedIndexChanged1(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim DDTAX2 As DropDownList = DirectCast(sender, DropDownList)
            Dim ddTax2Grid As GridViewRow = DirectCast(DDTAX2.NamingContainer, GridViewRow)

            Dim taxcode As New TTS.TaxCode
            Dim taxcodes As New TaxCodes
            Dim totaltax As Decimal = 0

            If Not DDTAX2.SelectedItem.Text.ToString = "None" Then
                If rblReport.SelectedValue = "3" Or rblReport.SelectedValue = "1" Then
                    'for timesheet
                    For i As Integer = 0 To grdTimeSheetBillingList.Rows.Count - 1
                        Dim dd2tax2 As DropDownList = CType(grdTimeSheetBillingList.Rows(i).FindControl("ddGridTax2"), DropDownList)

                        If Not dd2tax2.SelectedItem.Text.ToString = "None" Then
                            taxcode = taxcodes.GetById(dd2tax2.SelectedValue.ToString)
                            If taxcode.Formula.StartsWith("N") Then
                                Dim gtxt As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridTotalAmount"), TextBox)
                                If gtxt.Text.Count > 0 Then
                                    taxcode.Formula = taxcode.Formula.Substring(taxcode.Formula.IndexOf("*") + 1)
                                    taxcode.Formula.Replace(" ", "")
                                    totaltax = totaltax + (CType(taxcode.Formula.ToString, Decimal)) * (CType(gtxt.Text.ToString, Decimal))
                                End If
                            Else
                                totaltax = totaltax + (CType(taxcode.Formula.ToString, Decimal))
                            End If
                        End If
                    Next
                End If
                If rblReport.SelectedValue = "3" Or rblReport.SelectedValue = "2" Then
                    'for expense

                    For i As Integer = 0 To grdExpenseBillingList.Rows.Count - 1
                        Dim dd2tax2 As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridTax2"), DropDownList)

                        If Not dd2tax2.SelectedItem.Text.ToString = "None" Then
                            taxcode = taxcodes.GetById(dd2tax2.SelectedValue.ToString)
                            If taxcode.Formula.StartsWith("N") Then
                                Dim txtGridTotalAmountExpense As TextBox = CType(grdExpenseBillingList.Rows(i).FindControl("txtGridBilledAmount"), TextBox)
                                If txtGridTotalAmountExpense.Text.Count > 0 Then
                                    taxcode.Formula = taxcode.Formula.Substring(taxcode.Formula.IndexOf("*") + 1)
                                    taxcode.Formula.Replace(" ", "")
                                    totaltax = totaltax + (CType(taxcode.Formula.ToString, Decimal)) * (CType(txtGridTotalAmountExpense.Text.ToString, Decimal))
                                End If
                            Else
                                totaltax = totaltax + (CType(taxcode.Formula.ToString, Decimal))
                            End If
                        End If
                    Next
                End If
            End If
            
            txtOutOfGridTax2.Text = totaltax.ToString
            GrandTotalFunction()
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub
#End Region

#Region "Save"

    'Save Function
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Saving proceeds only when neither duplicate label is visible. txtInvoiceNo_TextChanged
        ' and txtPONumber_TextChanged show these labels when a matching invoice already exists,
        ' and ViewState keeps their visibility across postbacks. When a label is visible, the
        ' click does nothing and the page simply re-renders.
        If Not lblinvoiceno.Visible AndAlso Not lblPO.Visible Then
            Try
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                'INSERT INTO TABLE Invoice
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                Dim Invoice As New TTS.Invoice
                Dim ObjInvoiceTimesheets As New InvoiceTimesheets
                Dim ObjInvoiceExpenses As New InvoiceExpenses
                ' One fixed status Guid is used both for the invoice and for every line record
                ' created below it.
                Dim InitialStatusId As Guid = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")

                Dim ObjInvoices As New Invoices
                Invoice.AccountId = Session("ses_objEmployee").AccountId
                Invoice.ClientId = New Guid(ddClientName.SelectedValue)
                Invoice.CreatedById = Session("ses_objEmployee").EmployeeId
                ' The creation and status-change times are the server clock converted into the
                ' employee's time zone. FindSystemTimeZoneById throws when the stored zone id is
                ' unknown, which ends on the error page.
                Invoice.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                ' The totals are copied as the text of the total boxes. They therefore reflect the
                ' last recalculation the handlers made, not a fresh sum at save time.
                Invoice.GrandTotal = txtOutOfGrid3GrandTotal.Text.ToString
                Invoice.InvoiceDate = CType(txtInvoiceDate.Text.ToString, Date)
                ' The invoice number must convert to Integer. Text that does not convert throws
                ' here, before anything is saved.
                Invoice.InvoiceNo = CType(txtInvoiceNo.Text.ToString, Integer)
                Invoice.PONumber = txtPONumber.Text.ToString
                Invoice.ProjectId = New Guid(ddProjectName.SelectedValue.ToString)
                Invoice.TaskId = New Guid(ddParentTask.SelectedValue.ToString)
                Invoice.SubTotal = txtOutOfGridSubTotal.Text.ToString
                Invoice.Tax1 = txtOutOfGridTax1.Text.ToString
                Invoice.Tax2 = txtOutOfGridTax2.Text.ToString
                Invoice.StatusId = InitialStatusId
                Invoice.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                Invoice.CurrencyId = New Guid(ddCurrency.SelectedValue.ToString)
                If txtInvoiceDescription.Text.Count > 0 Then
                    Invoice.Description = txtInvoiceDescription.Text.ToString
                End If
                ' The header is saved first, and the returned object replaces the local one, so
                ' Invoice.InvoiceId holds the id that every line record below links to through
                ' InvoiceId.
                Invoice = ObjInvoices.Save(Invoice, True, True)


                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ' INSERT INTO TIMESHEET BILLING TABLE
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                If rblReport.SelectedValue = "3" Or rblReport.SelectedValue = "1" Then
                    ' One InvoiceTimesheet record is saved per timesheet grid row. Every row is
                    ' saved, including rows whose billing boxes were left blank.
                    For i As Integer = 0 To grdTimeSheetBillingList.Rows.Count - 1
                        Dim ObjInvoiceTimeSheetBilling As New TTS.InvoiceTimesheet
                        Dim ddGridProjectName As DropDownList = CType(grdTimeSheetBillingList.Rows(i).FindControl("ddGridProjectName"), DropDownList)
                        Dim ddGridTaskName As DropDownList = CType(grdTimeSheetBillingList.Rows(i).FindControl("ddGridTaskName"), DropDownList)
                        Dim txtGridDescription As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridDescription"), TextBox)
                        Dim txtGridActualBillingRate As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridActualBillingRate"), TextBox)
                        Dim txtGridBillingRate As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridBillingRate"), TextBox)
                        Dim txtGridActualHours As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridActualHours"), TextBox)
                        Dim txtGridBillingHours As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridBillingHours"), TextBox)
                        Dim ddGridTax1 As DropDownList = CType(grdTimeSheetBillingList.Rows(i).FindControl("ddGridTax1"), DropDownList)
                        Dim ddGridTax2 As DropDownList = CType(grdTimeSheetBillingList.Rows(i).FindControl("ddGridTax2"), DropDownList)
                        Dim txtGridTotalAmount As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridTotalAmount"), TextBox)



                        ObjInvoiceTimeSheetBilling.AccountId = Invoice.AccountId
                        ObjInvoiceTimeSheetBilling.TotalAmount = txtGridTotalAmount.Text.ToString
                        ObjInvoiceTimeSheetBilling.ActualBillingRate = txtGridActualBillingRate.Text.ToString
                        ObjInvoiceTimeSheetBilling.ActualHours = txtGridActualHours.Text.ToString
                        ObjInvoiceTimeSheetBilling.BillHours = txtGridBillingHours.Text.ToString
                        ObjInvoiceTimeSheetBilling.BillingRate = txtGridBillingRate.Text.ToString
                        ObjInvoiceTimeSheetBilling.CreatedById = Invoice.CreatedById
                        ObjInvoiceTimeSheetBilling.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        If txtGridDescription.Text.Count > 0 Then
                            ObjInvoiceTimeSheetBilling.Description = txtGridDescription.Text.ToString
                        End If
                        ' EmployeeId on each line is the invoice creator, not an id read from the
                        ' source timesheet row.
                        ObjInvoiceTimeSheetBilling.EmployeeId = Invoice.CreatedById
                        ObjInvoiceTimeSheetBilling.InvoiceId = Invoice.InvoiceId
                        ObjInvoiceTimeSheetBilling.ProjectId = New Guid(ddGridProjectName.SelectedValue.ToString)
                        ObjInvoiceTimeSheetBilling.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        ObjInvoiceTimeSheetBilling.StatusId = InitialStatusId
                        ObjInvoiceTimeSheetBilling.TaskId = New Guid(ddGridTaskName.SelectedValue.ToString)
                        ' The timesheet date is read from source row i, which relies on grid row i
                        ' pairing with source row i as GridRows set up. Running Save before a
                        ' populate cannot happen, because the buttons stay disabled until then.
                        ObjInvoiceTimeSheetBilling.TimesheetDate = CType(ViewState("DataTableForGrid"), DataTable).Rows(i)("TimesheetDate")
                        ' The "None" entry of a tax list stores its placeholder Guid, so a line
                        ' without taxes still parses here.
                        ObjInvoiceTimeSheetBilling.TaxCodeId = New Guid(ddGridTax1.SelectedValue.ToString)
                        ObjInvoiceTimeSheetBilling.TaxCodeId1 = New Guid(ddGridTax2.SelectedValue.ToString)
                        ObjInvoiceTimesheets.Save(ObjInvoiceTimeSheetBilling, False, True)
                        ObjInvoiceTimeSheetBilling = Nothing
                    Next
                End If


                
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                'INSERT INTO InvoiceExpense TABLE
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                If rblReport.SelectedValue = "3" Or rblReport.SelectedValue = "2" Then
                    ' One InvoiceExpense record is saved per expense grid row, linked to the
                    ' invoice id returned above.
                    For i As Integer = 0 To grdExpenseBillingList.Rows.Count - 1
                        Dim ObjInvoiceExpenseBilling As New TTS.InvoiceExpense
                        Dim ddGridExpenseProjectName As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridExpenseProjectName"), DropDownList)
                        Dim ddGridExpenseName As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridExpenseName"), DropDownList)
                        Dim ddGridExpenseType As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridExpenseType"), DropDownList)
                        Dim txtGridDescription As TextBox = CType(grdExpenseBillingList.Rows(i).FindControl("txtGridDescription"), TextBox)
                        Dim txtGridActualAmount As TextBox = CType(grdExpenseBillingList.Rows(i).FindControl("txtGridActualAmount"), TextBox)
                        Dim ddGridTax1 As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridTax1"), DropDownList)
                        Dim ddGridTax2 As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridTax2"), DropDownList)
                        Dim txtGridBilledAmount As TextBox = CType(grdExpenseBillingList.Rows(i).FindControl("txtGridBilledAmount"), TextBox)


                        ObjInvoiceExpenseBilling.AccountId = Invoice.AccountId
                        ObjInvoiceExpenseBilling.ActualAmount = txtGridActualAmount.Text.ToString
                        ObjInvoiceExpenseBilling.BillableAmount = txtGridBilledAmount.Text.ToString
                        ObjInvoiceExpenseBilling.CreatedById = Invoice.CreatedById
                        ObjInvoiceExpenseBilling.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        If txtGridDescription.Text.ToString.Count > 0 Then
                            ObjInvoiceExpenseBilling.Description = txtGridDescription.Text.ToString
                        End If
                        ObjInvoiceExpenseBilling.ExpenseTypeId = New Guid(ddGridExpenseType.SelectedValue.ToString)
                        ObjInvoiceExpenseBilling.InvoiceId = Invoice.InvoiceId
                        ' The expense line's project comes from the header project list, not from
                        ' the row's own project list.
                        ObjInvoiceExpenseBilling.ProjectId = New Guid(ddProjectName.SelectedValue.ToString)
                        ObjInvoiceExpenseBilling.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        ObjInvoiceExpenseBilling.StatusId = InitialStatusId
                        ObjInvoiceExpenseBilling.TaxCodeId = New Guid(ddGridTax1.SelectedValue.ToString)
                        ObjInvoiceExpenseBilling.TaxCode1Id = New Guid(ddGridTax2.SelectedValue.ToString)
                        ObjInvoiceExpenseBilling.ExpenseId = New Guid(ddGridExpenseName.SelectedValue.ToString)
                        ObjInvoiceExpenses.Save(ObjInvoiceExpenseBilling, False, True)
                        ObjInvoiceExpenseBilling = Nothing
                    Next
                End If
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            ' This line is reached only when the Try block completed. On failure, the Redirect in
            ' the catch ends the response first, so the user lands on ErrorPage.aspx instead of
            ' the invoice list.
            Response.Redirect("Invoice.aspx")
        End If
    End Sub
#End Region

    'To validate Invoice No

    Protected Sub txtInvoiceNo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Looks up existing invoices of the account with the typed number and shows lblinvoiceno
        ' when at least one is found. The save buttons check that label. The number goes through
        ' Convert.ToInt16, so anything above 32767 or non-numeric throws and redirects to the
        ' error page, even though the save itself converts to Integer.
        Try
            Dim arrinvlist As New ArrayList
            Dim ObjInvoices As New Invoices
            'Calling existing Function to get result 
            arrinvlist = ObjInvoices.GetInvoices(True, "", Convert.ToInt16(txtInvoiceNo.Text), "", #1/1/1900#, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, Nothing, Nothing, Nothing, Nothing, "", "", "", "", "")
            ' Visible is kept in ViewState, so the result of this check still blocks both saves on
            ' later postbacks, until the number is changed to one with no match.
            If arrinvlist.Count > 0 Then
                lblinvoiceno.Visible = True
            Else
                lblinvoiceno.Visible = False
            End If
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub

    'To validate PONumber 

    Protected Sub txtPONumber_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Looks up invoices of the account with the typed PO number and shows lblPO when any
        ' exist. Both save buttons refuse to save while it is visible. The text is passed as
        ' typed, with no trimming.
        Try
            Dim arrinvlist As New ArrayList
            Dim ObjInvoices As New Invoices
            'Calling existing Function to get result 
            arrinvlist = ObjInvoices.GetInvoices(True, "", Nothing, txtPONumber.Text, #1/1/1900#, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, Nothing, Nothing, Nothing, Nothing, "", "", "", "", "")


            If arrinvlist.Count > 0 Then
                lblPO.Visible = True
            Else
                lblPO.Visible = False
            End If
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    'Save and print function
    Private Sub btnSavePrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSavePrint.Click
        ' Saves exactly as btnSave_Click does, with the same duplicate-label guard, header-first
        ' order and line loops, then opens the print page for the new invoice instead of returning
        ' to the list.
        If Not lblinvoiceno.Visible AndAlso Not lblPO.Visible Then
            ' The id is declared outside the Try so that the redirect after it can use it once the
            ' save succeeds.
            Dim savedInvoiceId As String = String.Empty
            Try
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''' 
                'INSERT INTO TABLE Invoice 
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                Dim Invoice As New TTS.Invoice
                Dim ObjInvoiceTimesheets As New InvoiceTimesheets
                Dim ObjInvoiceExpenses As New InvoiceExpenses
                Dim InitialStatusId As Guid = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")

                Dim ObjInvoices As New Invoices
                Invoice.AccountId = Session("ses_objEmployee").AccountId
                Invoice.ClientId = New Guid(ddClientName.SelectedValue)
                Invoice.CreatedById = Session("ses_objEmployee").EmployeeId
                Invoice.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                Invoice.GrandTotal = txtOutOfGrid3GrandTotal.Text.ToString
                Invoice.InvoiceDate = CType(txtInvoiceDate.Text.ToString, Date)
                Invoice.InvoiceNo = CType(txtInvoiceNo.Text.ToString, Integer)
                Invoice.PONumber = txtPONumber.Text.ToString
                Invoice.ProjectId = New Guid(ddProjectName.SelectedValue.ToString)
                Invoice.TaskId = New Guid(ddParentTask.SelectedValue.ToString)
                Invoice.SubTotal = txtOutOfGridSubTotal.Text.ToString
                Invoice.Tax1 = txtOutOfGridTax1.Text.ToString
                Invoice.Tax2 = txtOutOfGridTax2.Text.ToString
                Invoice.StatusId = InitialStatusId
                Invoice.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                Invoice.CurrencyId = New Guid(ddCurrency.SelectedValue.ToString)
                If txtInvoiceDescription.Text.Count > 0 Then
                    Invoice.Description = txtInvoiceDescription.Text.ToString
                End If
                Invoice = ObjInvoices.Save(Invoice, True, True)

                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ' INSERT INTO TIMESHEET BILLING TABLE 
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                If rblReport.SelectedValue = "3" Or rblReport.SelectedValue = "1" Then
                    For i As Integer = 0 To grdTimeSheetBillingList.Rows.Count - 1
                        Dim ObjInvoiceTimeSheetBilling As New TTS.InvoiceTimesheet
                        Dim ddGridProjectName As DropDownList = CType(grdTimeSheetBillingList.Rows(i).FindControl("ddGridProjectName"), DropDownList)
                        Dim ddGridTaskName As DropDownList = CType(grdTimeSheetBillingList.Rows(i).FindControl("ddGridTaskName"), DropDownList)
                        Dim txtGridDescription As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridDescription"), TextBox)
                        Dim txtGridActualBillingRate As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridActualBillingRate"), TextBox)
                        Dim txtGridBillingRate As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridBillingRate"), TextBox)
                        Dim txtGridActualHours As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridActualHours"), TextBox)
                        Dim txtGridBillingHours As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridBillingHours"), TextBox)
                        Dim ddGridTax1 As DropDownList = CType(grdTimeSheetBillingList.Rows(i).FindControl("ddGridTax1"), DropDownList)
                        Dim ddGridTax2 As DropDownList = CType(grdTimeSheetBillingList.Rows(i).FindControl("ddGridTax2"), DropDownList)
                        Dim txtGridTotalAmount As TextBox = CType(grdTimeSheetBillingList.Rows(i).FindControl("txtGridTotalAmount"), TextBox)

                        ObjInvoiceTimeSheetBilling.AccountId = Invoice.AccountId
                        ObjInvoiceTimeSheetBilling.TotalAmount = txtGridTotalAmount.Text.ToString
                        ObjInvoiceTimeSheetBilling.ActualBillingRate = txtGridActualBillingRate.Text.ToString
                        ObjInvoiceTimeSheetBilling.ActualHours = txtGridActualHours.Text.ToString
                        ObjInvoiceTimeSheetBilling.BillHours = txtGridBillingHours.Text.ToString
                        ObjInvoiceTimeSheetBilling.BillingRate = txtGridBillingRate.Text.ToString
                        ObjInvoiceTimeSheetBilling.CreatedById = Invoice.CreatedById
                        ObjInvoiceTimeSheetBilling.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        If txtGridDescription.Text.Count > 0 Then
                            ObjInvoiceTimeSheetBilling.Description = txtGridDescription.Text.ToString
                        End If
                        ObjInvoiceTimeSheetBilling.EmployeeId = Invoice.CreatedById
                        ObjInvoiceTimeSheetBilling.InvoiceId = Invoice.InvoiceId
                        ObjInvoiceTimeSheetBilling.ProjectId = New Guid(ddGridProjectName.SelectedValue.ToString)
                        ObjInvoiceTimeSheetBilling.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        ObjInvoiceTimeSheetBilling.StatusId = InitialStatusId
                        ObjInvoiceTimeSheetBilling.TaskId = New Guid(ddGridTaskName.SelectedValue.ToString)
                        ObjInvoiceTimeSheetBilling.TimesheetDate = CType(ViewState("DataTableForGrid"), DataTable).Rows(i)("TimesheetDate")
                        ObjInvoiceTimeSheetBilling.TaxCodeId = New Guid(ddGridTax1.SelectedValue.ToString)
                        ObjInvoiceTimeSheetBilling.TaxCodeId1 = New Guid(ddGridTax2.SelectedValue.ToString)
                        ObjInvoiceTimesheets.Save(ObjInvoiceTimeSheetBilling, False, True)
                        ObjInvoiceTimeSheetBilling = Nothing
                    Next
                End If

                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                'INSERT INTO InvoiceExpense TABLE 
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                If rblReport.SelectedValue = "3" Or rblReport.SelectedValue = "2" Then
                    For i As Integer = 0 To grdExpenseBillingList.Rows.Count - 1
                        Dim ObjInvoiceExpenseBilling As New TTS.InvoiceExpense
                        Dim ddGridExpenseProjectName As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridExpenseProjectName"), DropDownList)
                        Dim ddGridExpenseName As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridExpenseName"), DropDownList)
                        Dim ddGridExpenseType As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridExpenseType"), DropDownList)
                        Dim txtGridDescription As TextBox = CType(grdExpenseBillingList.Rows(i).FindControl("txtGridDescription"), TextBox)
                        Dim txtGridActualAmount As TextBox = CType(grdExpenseBillingList.Rows(i).FindControl("txtGridActualAmount"), TextBox)
                        Dim ddGridTax1 As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridTax1"), DropDownList)
                        Dim ddGridTax2 As DropDownList = CType(grdExpenseBillingList.Rows(i).FindControl("ddGridTax2"), DropDownList)
                        Dim txtGridBilledAmount As TextBox = CType(grdExpenseBillingList.Rows(i).FindControl("txtGridBilledAmount"), TextBox)

                        ObjInvoiceExpenseBilling.AccountId = Invoice.AccountId
                        ObjInvoiceExpenseBilling.ActualAmount = txtGridActualAmount.Text.ToString
                        ObjInvoiceExpenseBilling.BillableAmount = txtGridBilledAmount.Text.ToString
                        ObjInvoiceExpenseBilling.CreatedById = Invoice.CreatedById
                        ObjInvoiceExpenseBilling.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

                        If txtGridDescription.Text.ToString.Count > 0 Then
                            ObjInvoiceExpenseBilling.Description = txtGridDescription.Text.ToString
                        End If
                        ObjInvoiceExpenseBilling.ExpenseTypeId = New Guid(ddGridExpenseType.SelectedValue.ToString)
                        ObjInvoiceExpenseBilling.InvoiceId = Invoice.InvoiceId
                        ObjInvoiceExpenseBilling.ProjectId = New Guid(ddProjectName.SelectedValue.ToString)
                        ObjInvoiceExpenseBilling.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        ObjInvoiceExpenseBilling.StatusId = InitialStatusId
                        ObjInvoiceExpenseBilling.TaxCodeId = New Guid(ddGridTax1.SelectedValue.ToString)
                        ObjInvoiceExpenseBilling.TaxCode1Id = New Guid(ddGridTax2.SelectedValue.ToString)
                        ObjInvoiceExpenseBilling.ExpenseId = New Guid(ddGridExpenseName.SelectedValue.ToString)
                        ObjInvoiceExpenses.Save(ObjInvoiceExpenseBilling, False, True)
                        ObjInvoiceExpenseBilling = Nothing
                    Next
                End If
                ' The id is captured only after all line records are saved, which is the last step
                ' inside the Try.
                savedInvoiceId = Invoice.InvoiceId.ToString
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            ' This line is reached only after a successful save; an exception redirects to the
            ' error page first. The invoice id is passed to InvoicePrint.aspx as the InvoiceId
            ' query value.
            Response.Redirect("InvoicePrint.aspx?InvoiceId=" + savedInvoiceId)
        End If
    End Sub
    'Backbutton function 
    Private Sub btnBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBack.Click
        ' Returns to the invoice list without saving. Nothing entered on this page is kept.
        Response.Redirect("Invoice.aspx")
    End Sub

End Class
