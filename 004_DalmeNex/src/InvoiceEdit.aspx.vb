Imports TTS
Imports System.Data
Imports System.Web.UI.WebControls

''' <summary>
''' Edits one existing invoice that belongs to the signed-in employee's account, as an ASP.NET Web
''' Forms page. Page_Load checks the session and that the invoice's account matches the employee's,
''' binds the header dropdowns, restores the saved header values, and then calls btnPopulate_Click,
''' which builds a timesheet grid and an expense grid from saved invoice lines plus billable data.
''' The billable tables are kept in ViewState under DataTableForGrid and DataTableForGridExpense,
''' and later postback handlers read them to refresh actual rates, hours and amounts. The
''' text-change and tax-selection handlers recompute the subtotal, the two tax totals and the grand
''' total from the grid boxes. btnSave_Click writes the header and every grid row back through the
''' TTS collection classes and then redirects. Most methods wrap their body in a Try with an empty
''' Catch, so a step that throws silently ends the rest of that method.
''' </summary>
Public Class InvoiceEdit
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request. The guards, the ownership check and LoadTag always run, while the
    ''' dropdown binding and the restoring of saved values happen only on the first load, because
    ''' ViewState carries control contents across postbacks. Inside the first-load block the order
    ''' matters, since each list is filtered by the selection made just before it.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Without the ses_object_type session entry the user is sent to Login.aspx.
            ' Response.Redirect ends the request by aborting the thread, and the runtime re-raises
            ' that abort after the empty Catch, so nothing below runs.
            If Session("ses_object_type") Is Nothing Then
                Response.Redirect("Login.aspx")
                Response.End()
            End If
            ' In VB, comparing a String to Nothing with = is also true for an empty string, so
            ' both a missing and an empty InvoiceId query value stop the page here.
            If Request.QueryString("InvoiceId") = Nothing Then
                Response.Write("You are not authorize to use this page")
                Response.End()
            End If
            ' A query value that is not a valid GUID makes this constructor throw. The empty Catch
            ' swallows the exception, and the page renders without any of the steps below.
            Dim objInvoiceId As New System.Guid(Request.QueryString("InvoiceId").ToString())
            ' The invoice is fetched here only for its AccountId, which is compared with the
            ' session employee's account. An invoice of another account ends the response with a
            ' message. Session values are used late-bound here, as they are throughout the class.
            If CType(New TTS.Invoices().GetById(objInvoiceId.ToString), TTS.Invoice).AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
                Response.Write("You are not authorized to view this page.")
                Response.End()
            End If
            ' Header tags are configured on every request, postbacks included, before the
            ' first-load block.
            LoadTag()
            If Not IsPostBack Then
                ' Lists are bound before the SelectedValue assignments below, so those assignments
                ' pick from real items. Once a list has items, assigning an id that is not among
                ' them throws, and the Catch ends the load.
                ClientDropDown()
                TaxDropDown()
                CurrencyDropDown()
                Dim objInvoice As New TTS.Invoice
                Dim objInvoices As New TTS.Invoices
                ' Fetches the invoice again for its full set of fields; the record read in the
                ' ownership check above is not kept.
                objInvoice = objInvoices.GetById(objInvoiceId.ToString)
                txtInvoiceDate.Text = objInvoice.InvoiceDate.ToShortDateString
                txtInvoiceNo.Text = objInvoice.InvoiceNo.ToString
                txtPONumber.Text = objInvoice.PONumber.ToString

                ' The client must be selected before ProjectDropDown runs, because that method
                ' filters projects by ddClientName.SelectedValue.
                ddClientName.SelectedValue = objInvoice.ClientId.ToString
                ddCurrency.SelectedValue = objInvoice.CurrencyId.ToString
                ' Both Nothing and an empty string compare equal to Nothing in VB, so the
                ' description box stays empty in either case.
                If objInvoice.Description <> Nothing Then
                    txtInvoiceDescription.Text = objInvoice.Description

                End If
                ' Projects are bound only after the client is selected, and tasks only after the
                ' project is selected, because each list reads the parent dropdown's current
                ' value.
                ProjectDropDown()
                ddProjectName.SelectedValue = objInvoice.ProjectId.ToString
                ProjectTaskDropDown()
                ddParentTask.SelectedValue = objInvoice.TaskId.ToString

                ' Builds both grids from the restored client, project and task selections and from
                ' the billing-cycle date boxes. Passing Nothing for the event arguments works
                ' because the handler uses neither argument.
                btnPopulate_Click(btnPopulate, Nothing)

                ' The totals are written from the stored invoice after the grids are built.
                ' Nothing on first load recomputes them from the grid rows, so the saved figures
                ' are shown.
                txtOutOfGrid3GrandTotal.Text = objInvoice.GrandTotal.ToString
                txtOutOfGridSubTotal.Text = objInvoice.SubTotal.ToString
                txtOutOfGridTax1.Text = objInvoice.Tax1.ToString
                txtOutOfGridTax2.Text = objInvoice.Tax2.ToString
            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Looks up the page's tag user controls by ID, asks the start tag to set file privileges, and
    ''' sets each header text to Invoice. If a control is absent or of another type, the cast or
    ''' member call fails and the Catch skips the remaining tags.
    ''' </summary>
    Private Sub LoadTag()
        Try
            Dim objTagStartTags As StartTags = Me.Page.FindControl("tagStartTags")
            objTagStartTags.SetFilePrivileges()
            Dim objTagHeader As HeaderTag = Me.Page.FindControl("tagHeader")
            objTagHeader.strHeader = "Invoice"
            Dim ActivityAdd As FormTagA = Me.Page.FindControl("tagFormA")
            ActivityAdd.strHeader = "Invoice"
            Dim objTagFormC As FormTagC = Me.Page.FindControl("tagFormC")
            objTagFormC.strHeader = "Invoice"
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Binds the client list for the employee's account. The session account id is the only
    ''' argument that comes from session or page state; every other argument is a fixed literal.
    ''' Item values are ClientId, so later code reads the client as a GUID string.
    ''' </summary>
    Private Sub ClientDropDown()
        Try
            Dim objClient As New TTS.Client
            Dim objClients As New TTS.Clients
            Dim arrList As New ArrayList
            arrList = objClients.GetClients(True, "", 0, "", "", "", "", "", "", "", "", "", "", "", "", 0D, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "")
            ddClientName.DataSource = arrList
            ddClientName.DataValueField = "ClientId"
            ddClientName.DataTextField = "ClientName"
            ' After binding, the first client is selected until Page_Load assigns the invoice's
            ' client.
            ddClientName.DataBind()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Binds the projects of the currently selected client within the employee's account.
    ''' ddClientName_SelectedIndexChanged calls it again whenever the client changes.
    ''' </summary>
    Private Sub ProjectDropDown()
        Try
            Dim objProject As New TTS.Project
            Dim objProjects As New TTS.Projects
            Dim arrList As New ArrayList
            arrList = objProjects.GetProjects(True, "", 0, "", ddClientName.SelectedValue.ToString, "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0, False, 0D, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
            ddProjectName.DataSource = arrList
            ddProjectName.DataValueField = "ProjectId"
            ddProjectName.DataTextField = "ProjectName"
            ddProjectName.DataBind()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Binds the task list for the header project selection, then puts a placeholder entry first.
    ''' </summary>
    Private Sub ProjectTaskDropDown()
        Try
            Dim objTask As New TTS.Task
            Dim objTasks As New TTS.Tasks
            Dim arrList As New ArrayList
            arrList = objTasks.GetTasks(True, "", 0, ddProjectName.SelectedValue.ToString, "00000000-0000-0000-0000-000000000000", "", "", "", "", "", 0, 0, #1/1/1900#, #1/1/1900#, "", "", False, False, False, False, False, 0, 0D, 0, "", "", 0D, "", 0D, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "")
            ' The placeholder has the text <None> and the empty GUID as its value. Because it is
            ' inserted at index 0 after the query, it is the item selected by default after
            ' binding.
            objTask.TaskName = "<None>"
            objTask.TaskId = New System.Guid("00000000-0000-0000-0000-000000000000")
            arrList.Insert(0, objTask)
            ' The placeholder exposes the same TaskId and TaskName properties that DataValueField
            ' and DataTextField read from the queried tasks.
            ddParentTask.DataSource = arrList
            ddParentTask.DataValueField = "TaskId"
            ddParentTask.DataTextField = "TaskName"
            ddParentTask.DataBind()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A single tax code list feeds both header tax dropdowns. Unlike the grid tax lists built by
    ''' ddGridTax1Function and ddGridTax2Function, no None entry is added here.
    ''' </summary>
    Private Sub TaxDropDown()
        Try
            Dim objTaxCode As New TTS.TaxCode
            Dim objTaxCodes As New TTS.TaxCodes
            Dim arrList As New ArrayList
            arrList = objTaxCodes.GetTaxCodes(True, "", 0, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "")
            ' Binding the same ArrayList to both lists gives them identical items in the same
            ' order.
            ddTax1.DataSource = arrList
            ddTax2.DataSource = arrList
            ddTax1.DataValueField = "TaxCodeId"
            ddTax2.DataValueField = "TaxCodeId"
            ddTax1.DataTextField = "Name"
            ddTax2.DataTextField = "Name"
            ddTax1.DataBind()
            ddTax2.DataBind()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CurrencyDropDown()
        Try
            Dim objCurrency As New TTS.Currency
            Dim objCurrencys As New TTS.Currencys
            Dim arrList As New ArrayList
            ' Currencies are loaded with three empty string arguments and no account id, so this
            ' list does not depend on the session account.
            arrList = objCurrencys.GetCurrencys("", "", "")
            ddCurrency.DataSource = arrList
            ddCurrency.DataValueField = "CurrencyId"
            ddCurrency.DataTextField = "Name"
            ddCurrency.DataBind()

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Builds the timesheet grid. It reads the invoice's saved timesheet lines and the billable
    ''' timesheet data for the header selections, and keeps the billable table in ViewState for
    ''' later postbacks. It then binds one grid row per billable row, fills each row's dropdowns,
    ''' and copies the saved lines into the rows in order.
    ''' </summary>
    Private Sub GridRows()
        Try
            Dim objInvoiceTimeSheet As New TTS.InvoiceTimesheet
            Dim objInvoiceTimesheets As New TTS.InvoiceTimesheets
            ' Holds the saved timesheet lines of this invoice, filtered by the InvoiceId query
            ' value. The nth row of this table later fills the nth grid row.
            Dim dtInvoiceTimeSheetId As DataTable = objInvoiceTimesheets.GetInvoiceTimesheetDataTable(True, "", Request.QueryString("InvoiceId").ToString, "", "", "", 0D, 0D, 0D, 0D, "", "", 0D, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", #1/1/1900#, "", "", "", "", "", "", "", "", Nothing, Nothing)
            ' Holds the billable timesheet data for the account, the selected client, project and
            ' task, and the two billing-cycle date boxes. Its row count decides how many grid rows
            ' there are, and its BillingRate and BillableHours columns supply the actual values.
            Dim dtTimesheetBilling As DataTable = objInvoiceTimesheets.GetInvoiceTimesheetbyDataTable(Session("ses_objEmployee").AccountId.ToString, ddClientName.SelectedValue.ToString, ddProjectName.SelectedValue.ToString, ddParentTask.SelectedValue.ToString, txtBillingCycleStartDate.Text.ToString, txtBillingCycleEndDate.Text.ToString)
            ' Kept in ViewState so that ddGridProjectNameFunction, the grid selection handlers and
            ' ddProjectName_SelectedIndexChanged can filter it on later postbacks without querying
            ' again. It must be stored before the dropdown loop below, which reads it.
            ViewState("DataTableForGrid") = dtTimesheetBilling
            ' The display table carries only the column headers and the saved line id. All visible
            ' values are written straight into each row's template controls after binding.
            Dim dt As New DataTable 'defining a table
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
            Dim dr As DataRow 'declaring a row
            ' Rows are counted from the billable table, but the ids come from the saved table at
            ' the same index, so the saved table needs at least as many rows. With three billable
            ' rows and two saved lines, index 2 throws and the Catch leaves the grid unbound.
            For intRow As Integer = 0 To dtTimesheetBilling.Rows.Count - 1
                dr = dt.NewRow
                dr("InvoiceTimesheetId") = dtInvoiceTimeSheetId.Rows(intRow)("InvoiceTimesheetId").ToString
                dt.Rows.Add(dr)
            Next
            ' Binding creates the template controls that the loops below find by ID in each
            ' GridViewRow.
            grdTimeSheetBillingList.DataSource = dt
            grdTimeSheetBillingList.DataBind()
            ' Gives each row its own project, task and two tax lists. Only the dropdowns are used
            ' in this pass; the text boxes are filled in the next loop.
            For i As Integer = 0 To grdTimeSheetBillingList.Rows.Count - 1
                Dim ddGridProjectName As DropDownList = grdTimeSheetBillingList.Rows(i).FindControl("ddGridProjectName")
                Dim ddGridTaskName As DropDownList = grdTimeSheetBillingList.Rows(i).FindControl("ddGridTaskName")
                Dim txtGridDescription As TextBox = grdTimeSheetBillingList.Rows(i).FindControl("txtGridDescription")
                Dim txtGridActualBillingRate As TextBox = grdTimeSheetBillingList.Rows(i).FindControl("txtGridActualBillingRate")
                Dim txtGridBillingRate As TextBox = grdTimeSheetBillingList.Rows(i).FindControl("txtGridBillingRate")
                Dim txtGridActualHours As TextBox = grdTimeSheetBillingList.Rows(i).FindControl("txtGridActualHours")
                Dim txtGridBillingHours As TextBox = grdTimeSheetBillingList.Rows(i).FindControl("txtGridBillingHours")
                Dim ddGridTax1 As DropDownList = grdTimeSheetBillingList.Rows(i).FindControl("ddGridTax1")
                Dim ddGridTax2 As DropDownList = grdTimeSheetBillingList.Rows(i).FindControl("ddGridTax2")
                Dim txtGridTotalAmount As TextBox = grdTimeSheetBillingList.Rows(i).FindControl("txtGridTotalAmount")


                ' The project list is narrowed to projects present in the ViewState billing table.
                ' The task list follows the header project; ProjectTaskDropDownGrid later rebinds
                ' a row's tasks by that row's own project.
                ddGridProjectNameFunction(ddGridProjectName)
                ddGridTaskNameFunction(ddGridTaskName)
                ddGridTax1Function(ddGridTax1)
                ddGridTax2Function(ddGridTax2)
            Next
            Dim n As Int32 = 0



            ' Pairs saved lines with grid rows by position, using n as the grid row index. If
            ' there are more saved lines than grid rows, Rows(n) throws and the fill stops.
            For Each objDataRow As DataRow In dtInvoiceTimeSheetId.Rows

                Dim ddGridProjectName As DropDownList = grdTimeSheetBillingList.Rows(n).FindControl("ddGridProjectName")
                Dim ddGridTaskName As DropDownList = grdTimeSheetBillingList.Rows(n).FindControl("ddGridTaskName")

                Dim txtGridDescription As TextBox = grdTimeSheetBillingList.Rows(n).FindControl("txtGridDescription")
                Dim txtGridActualBillingRate As TextBox = grdTimeSheetBillingList.Rows(n).FindControl("txtGridActualBillingRate")
                Dim txtGridBillingRate As TextBox = grdTimeSheetBillingList.Rows(n).FindControl("txtGridBillingRate")
                Dim txtGridActualHours As TextBox = grdTimeSheetBillingList.Rows(n).FindControl("txtGridActualHours")
                Dim txtGridBillingHours As TextBox = grdTimeSheetBillingList.Rows(n).FindControl("txtGridBillingHours")
                Dim ddGridTax1 As DropDownList = grdTimeSheetBillingList.Rows(n).FindControl("ddGridTax1")
                Dim ddGridTax2 As DropDownList = grdTimeSheetBillingList.Rows(n).FindControl("ddGridTax2")
                Dim txtGridTotalAmount As TextBox = grdTimeSheetBillingList.Rows(n).FindControl("txtGridTotalAmount")
                Dim dtInvoiceTimeSheetData As DataTable = ViewState("DataTableForGrid")
                ' Finds the billable row that matches the row's current project selection and the
                ' saved line's task id; at this point the project dropdown still shows the first
                ' item left by binding. SingleOrDefault returns Nothing when no row matches, and
                ' reading a column then throws; it also throws when more than one row matches. In
                ' either case the Catch ends the fill for this row and every later row.
                Dim objAvailableRowData = dtInvoiceTimeSheetData.Select("ProjectId = '" & ddGridProjectName.SelectedValue.ToString & "' AND TaskId = '" & objDataRow("TaskId").ToString & "' ").SingleOrDefault()
                ' The actual rate and actual hours come from the billable data, while the billed
                ' rate, hours, description, taxes and total come from the saved line.
                txtGridActualBillingRate.Text = objAvailableRowData("BillingRate").ToString()
                txtGridActualHours.Text = objAvailableRowData("BillableHours").ToString()
                ddProjectName.SelectedValue = objDataRow("ProjectId").ToString()
                ddGridTaskName.SelectedValue = objDataRow("TaskId").ToString()
                txtGridDescription.Text = objDataRow("Description").ToString()

                txtGridBillingRate.Text = objDataRow("BillingRate").ToString()

                txtGridBillingHours.Text = objDataRow("BillHours").ToString()
                ' Each tax selection must be an id present in the row's tax list. The empty GUID
                ' matches the None entry added by ddGridTax1Function and ddGridTax2Function.
                ddGridTax1.SelectedValue = objDataRow("TaxCodeId").ToString()
                ddGridTax2.SelectedValue = objDataRow("TaxCodeId1").ToString()
                txtGridTotalAmount.Text = objDataRow("TotalAmount").ToString()
                n = n + 1
            Next

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Builds the expense grid the same way as GridRows, with its own saved-line table, its own
    ''' billable expense table and the ViewState key DataTableForGridExpense.
    ''' </summary>
    Private Sub BottomGridRows()
        Try
            Dim objInvoiceExpenses As New TTS.InvoiceExpenses
            Dim objInvoiceTimesheets As New TTS.InvoiceTimesheets
            ' Holds the saved expense lines of this invoice; their InvoiceExpenseId values become
            ' the grid row ids.
            Dim dtInvoiceExpenseId As DataTable = objInvoiceExpenses.GetInvoiceExpenseDataTable(True, "", Request.QueryString("InvoiceId").ToString, "", "", "", "", 0D, "", "", 0D, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", Nothing, Nothing)
            ' Holds the billable expenses for the account, client, header project, billing-cycle
            ' dates and selected currency. This table sets the expense row count and supplies
            ' NetAmount as the actual amount.
            Dim dtExpenseBilling As DataTable = objInvoiceTimesheets.GetInvoiceExpenseByDataTable(Session("ses_objEmployee").AccountId.ToString, ddClientName.SelectedValue.ToString, ddProjectName.SelectedValue.ToString, txtBillingCycleStartDate.Text.ToString, txtBillingCycleEndDate.Text.ToString, ddCurrency.SelectedValue)
            ' ddGridExpenseProjectNameFunction and ddGridExpenseProjectName_SelectedIndexChanged
            ' read this table back on later postbacks.
            ViewState("DataTableForGridExpense") = dtExpenseBilling
            Dim dt As New DataTable 'defining a table
            dt.Columns.Add("Project Name", GetType(String))
            dt.Columns.Add("Expense Name", GetType(String))
            dt.Columns.Add("Expense Type", GetType(String))
            dt.Columns.Add("Description", GetType(String))
            dt.Columns.Add("Actual Amount", GetType(String))
            dt.Columns.Add("Tax 1", GetType(String))
            dt.Columns.Add("Tax 2", GetType(String))
            dt.Columns.Add("Billed Amount", GetType(String))
            dt.Columns.Add("InvoiceExpenseBillingId", GetType(String))
            Dim dr As DataRow 'declaring a row
            ' Uses the same positional pairing as GridRows, so the saved expense table must have
            ' at least as many rows as the billable table.
            For intRow As Integer = 0 To dtExpenseBilling.Rows.Count - 1

                dr = dt.NewRow
                ' The id column names differ: the source column InvoiceExpenseId is copied into
                ' InvoiceExpenseBillingId.
                dr("InvoiceExpenseBillingId") = dtInvoiceExpenseId.Rows(intRow)("InvoiceExpenseId").ToString
                dt.Rows.Add(dr)
            Next
            grdExpenseBillingList.DataSource = dt
            grdExpenseBillingList.DataBind()
            For i As Integer = 0 To grdExpenseBillingList.Rows.Count - 1
                Dim ddGridExpenseProjectName As DropDownList = grdExpenseBillingList.Rows(i).FindControl("ddGridExpenseProjectName")
                Dim ddGridExpenseName As DropDownList = grdExpenseBillingList.Rows(i).FindControl("ddGridExpenseName")
                Dim ddGridExpenseType As DropDownList = grdExpenseBillingList.Rows(i).FindControl("ddGridExpenseType")
                Dim txtGridDescription As TextBox = grdExpenseBillingList.Rows(i).FindControl("txtGridDescription")
                Dim txtGridActualAmount As TextBox = grdExpenseBillingList.Rows(i).FindControl("txtGridActualAmount")
                Dim ddGridTax1 As DropDownList = grdExpenseBillingList.Rows(i).FindControl("ddGridTax1")
                Dim ddGridTax2 As DropDownList = grdExpenseBillingList.Rows(i).FindControl("ddGridTax2")
                Dim txtGridBilledAmount As TextBox = grdExpenseBillingList.Rows(i).FindControl("txtGridBilledAmount")

                ' The expense project list is narrowed by the ViewState expense table, so this
                ' call must run after that table is stored above.
                ddGridExpenseProjectNameFunction(ddGridExpenseProjectName)
                ddGridExpenseNameFunction(ddGridExpenseName)
                ddGridExpenseTypeFunction(ddGridExpenseType)


                ' These tax dropdowns are filled by the same helpers as the timesheet grid, so
                ' both grids carry a None entry first.
                ddGridTax1Function(ddGridTax1)
                ddGridTax2Function(ddGridTax2)
            Next
            Dim n As Int32 = 0

            ' Saved expense lines fill the grid rows in order, with n as the row index.
            For Each objDataRow As DataRow In dtInvoiceExpenseId.Rows


                Dim ddGridExpenseName As DropDownList = grdExpenseBillingList.Rows(n).FindControl("ddGridExpenseName")
                Dim ddGridExpenseProjectName As DropDownList = grdExpenseBillingList.Rows(n).FindControl("ddGridExpenseProjectName")
                Dim ddGridExpenseType As DropDownList = grdExpenseBillingList.Rows(n).FindControl("ddGridExpenseType")
                Dim txtGridDescription As TextBox = grdExpenseBillingList.Rows(n).FindControl("txtGridDescription")
                Dim txtGridActualAmount As TextBox = grdExpenseBillingList.Rows(n).FindControl("txtGridActualAmount")
                Dim ddGridTax1 As DropDownList = grdExpenseBillingList.Rows(n).FindControl("ddGridTax1")
                Dim ddGridTax2 As DropDownList = grdExpenseBillingList.Rows(n).FindControl("ddGridTax2")
                Dim txtGridBilledAmount As TextBox = grdExpenseBillingList.Rows(n).FindControl("txtGridBilledAmount")
                Dim dtInvoiceTimeSheetData As DataTable = ViewState("DataTableForGridExpense")
                ' Matches the row's current project selection with the saved expense id. If
                ' nothing matches, objAvailableRowData is Nothing and the next line throws, which
                ' ends the fill.
                Dim objAvailableRowData = dtInvoiceTimeSheetData.Select("ProjectId = '" & ddGridExpenseProjectName.SelectedValue.ToString & "' AND ExpenseId = '" & objDataRow("ExpenseId").ToString & "'").SingleOrDefault()


                ' NetAmount from the billable data becomes the actual amount; the billed amount
                ' further down comes from the saved line's BillableAmount.
                txtGridActualAmount.Text = objAvailableRowData("NetAmount").ToString()
                ddGridExpenseProjectName.SelectedValue = objDataRow("ProjectId").ToString()
                ddGridExpenseName.SelectedValue = objDataRow("ExpenseId").ToString()
                ddGridExpenseType.SelectedValue = objDataRow("ExpenseTypeId").ToString()
                txtGridDescription.Text = objDataRow("Description").ToString()
                txtGridBilledAmount.Text = objDataRow("BillableAmount").ToString()
                n = n + 1
            Next

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Binds every expense of the employee's account into one row's expense dropdown, using
    ''' ExpenseId values. No placeholder entry is added.
    ''' </summary>
    Protected Sub ddGridExpenseNameFunction(ByRef ddGridExpenseName As DropDownList)
        Try
            Dim objExpense As New TTS.Expense
            Dim objExpenses As New TTS.Expenses
            Dim arrList As New ArrayList
            arrList = objExpenses.GetExpenses(True, "", 0, "", "", 0D, False, False, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "")
            ddGridExpenseName.DataSource = arrList
            ddGridExpenseName.DataValueField = "ExpenseId"
            ddGridExpenseName.DataTextField = "Name"
            ddGridExpenseName.DataBind()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Binds the account's expense types into one row's type dropdown, using ExpenseTypeId values.
    ''' </summary>
    Protected Sub ddGridExpenseTypeFunction(ByRef ddGridExpenseType As DropDownList)
        Try
            Dim objExpenseType As New TTS.ExpenseType
            Dim objExpenseTypes As New TTS.ExpenseTypes
            Dim arrList As New ArrayList
            arrList = objExpenseTypes.GetExpenseTypes(True, "", 0, "", "", False, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "")
            ddGridExpenseType.DataSource = arrList
            ddGridExpenseType.DataValueField = "ExpenseTypeId"
            ddGridExpenseType.DataTextField = "Name"
            ddGridExpenseType.DataBind()
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Binds the account's tax codes into a grid row's first tax dropdown, with a None entry first.
    ''' </summary>
    Protected Sub ddGridTax1Function(ByRef ddGridTax1 As DropDownList)
        Try
            Dim objTaxCode As New TTS.TaxCode
            Dim objTaxCodes As New TTS.TaxCodes
            Dim arrList As New ArrayList
            arrList = objTaxCodes.GetTaxCodes(True, "", 0, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "")
            ' The None entry has the empty GUID as its value and the exact text None. The
            ' tax-summing methods skip a row by comparing SelectedItem.Text with None, so changing
            ' this text changes which rows they look up by id.
            objTaxCode.TaxCodeId = New System.Guid("00000000-0000-0000-0000-000000000000")
            objTaxCode.Name = "None"
            arrList.Insert(0, objTaxCode)
            ddGridTax1.DataSource = arrList
            ddGridTax1.DataValueField = "TaxCodeId"
            ddGridTax1.DataTextField = "Name"
            ddGridTax1.DataBind()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the same list as ddGridTax1Function, separately, for the second tax dropdown. The
    ''' second-tax totals compare against the same None text.
    ''' </summary>
    Protected Sub ddGridTax2Function(ByRef ddGridTax2 As DropDownList)
        Try
            Dim objTaxCode As New TTS.TaxCode
            Dim objTaxCodes As New TTS.TaxCodes
            Dim arrList As New ArrayList
            arrList = objTaxCodes.GetTaxCodes(True, "", 0, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "")
            objTaxCode.TaxCodeId = New System.Guid("00000000-0000-0000-0000-000000000000")
            objTaxCode.Name = "None"
            arrList.Insert(0, objTaxCode)
            ddGridTax2.DataSource = arrList
            ddGridTax2.DataValueField = "TaxCodeId"
            ddGridTax2.DataTextField = "Name"
            ddGridTax2.DataBind()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Binds the client's projects into a grid row's project dropdown, then removes each project
    ''' that has no row in the ViewState billing table. For example, with projects A, B and C and
    ''' billable rows only for A and C, B is removed. If the ViewState table is not set yet, Select
    ''' throws after binding and the dropdown keeps the full list.
    ''' </summary>
    Protected Sub ddGridProjectNameFunction(ByRef ddGridProjectName As DropDownList)
        Try
            Dim dtTimeSheetBillingList As DataTable = ViewState("DataTableForGrid")
            Dim objProject As New TTS.Project
            Dim ProjectList As New TTS.Projects
            Dim arrList As New ArrayList
            arrList = ProjectList.GetProjects(True, "", 0, "", ddClientName.SelectedValue.ToString, "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0, False, 0D, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
            ddGridProjectName.DataSource = arrList
            ddGridProjectName.DataValueField = "ProjectId"
            ddGridProjectName.DataTextField = "ProjectName"
            ddGridProjectName.DataBind()
            ' The loop walks the bound source list rather than the Items collection, so removing
            ' items inside the loop does not disturb the enumeration.
            For Each objpro As TTS.Project In arrList
                ' DataTable.Select builds a filter expression from the project id text, and Count
                ' is the number of rows it returns.
                Dim intProjectCount As Integer = dtTimeSheetBillingList.Select("ProjectId='" + objpro.ProjectId.ToString + "'").Count
                If intProjectCount = 0 Then
                    ' FindByValue locates the bound item by the same ProjectId text that
                    ' DataValueField uses.
                    ddGridProjectName.Items.Remove(ddGridProjectName.Items.FindByValue(objpro.ProjectId.ToString))
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Applies the same narrowing as ddGridProjectNameFunction, but against the expense table in
    ''' ViewState, so an expense row offers only projects that have billable expenses.
    ''' </summary>
    Protected Sub ddGridExpenseProjectNameFunction(ByRef ddGridProjectName As DropDownList)
        Try
            Dim dtTimeSheetBillingList As DataTable = ViewState("DataTableForGridExpense")
            Dim ProjectList As New TTS.Projects
            Dim arrList As New ArrayList
            arrList = ProjectList.GetProjects(True, "", 0, "", ddClientName.SelectedValue.ToString, "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0, False, 0D, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
            ddGridProjectName.DataSource = arrList
            ddGridProjectName.DataValueField = "ProjectId"
            ddGridProjectName.DataTextField = "ProjectName"
            ddGridProjectName.DataBind()
            For Each objpro As TTS.Project In arrList
                Dim intProjectCount As Integer = dtTimeSheetBillingList.Select("ProjectId='" + objpro.ProjectId.ToString + "'").Count
                If intProjectCount = 0 Then
                    ddGridProjectName.Items.Remove(ddGridProjectName.Items.FindByValue(objpro.ProjectId.ToString))
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Binds the tasks of the header project into one row's task dropdown. Unlike
    ''' ProjectTaskDropDown, it adds no &lt;None&gt; entry.
    ''' </summary>
    Protected Sub ddGridTaskNameFunction(ByRef ddGridTaskName As DropDownList)
        Try
            Dim objTask As New TTS.Task
            Dim objTasks As New TTS.Tasks
            Dim arrList As New ArrayList
            arrList = objTasks.GetTasks(True, "", 0, ddProjectName.SelectedValue.ToString, "00000000-0000-0000-0000-000000000000", "", "", "", "", "", 0, 0, #1/1/1900#, #1/1/1900#, "", "", False, False, False, False, False, 0, 0D, 0, "", "", 0D, "", 0D, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "")
            ddGridTaskName.DataSource = arrList
            ddGridTaskName.DataValueField = "TaskId"
            ddGridTaskName.DataTextField = "TaskName"
            ddGridTaskName.DataBind()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reloads the projects for the new client, then the tasks for the new project selection. The
    ''' order matters because ProjectDropDown resets the project choice that ProjectTaskDropDown
    ''' reads. The grids stay as they are until Populate runs again.
    ''' </summary>
    Protected Sub ddClientName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ProjectDropDown()
            ProjectTaskDropDown()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rebinds the header tasks, then refreshes the actual rate and hours of every timesheet row
    ''' from the ViewState billing table, using that row's current project and task selections.
    ''' </summary>
    Protected Sub ddProjectName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ProjectTaskDropDown()
            Dim dtTimeSheetBillingList As DataTable = ViewState("DataTableForGrid")
            ' Uses the ViewState table's row count to index the grid rows. GridRows binds one grid
            ' row per row of that table, so the counts line up as long as both come from the same
            ' GridRows call.
            For grdRow As Integer = 0 To dtTimeSheetBillingList.Rows.Count - 1
                Dim ddGridProjectName As DropDownList = grdTimeSheetBillingList.Rows(grdRow).FindControl("ddGridProjectName")
                Dim ddGridTaskName As DropDownList = grdTimeSheetBillingList.Rows(grdRow).FindControl("ddGridTaskName")
                Dim txtGridDescription As TextBox = grdTimeSheetBillingList.Rows(grdRow).FindControl("txtGridDescription")
                Dim txtGridActualBillingRate As TextBox = grdTimeSheetBillingList.Rows(grdRow).FindControl("txtGridActualBillingRate")
                Dim txtGridBillingRate As TextBox = grdTimeSheetBillingList.Rows(grdRow).FindControl("txtGridBillingRate")
                Dim txtGridActualHours As TextBox = grdTimeSheetBillingList.Rows(grdRow).FindControl("txtGridActualHours")
                Dim txtGridBillingHours As TextBox = grdTimeSheetBillingList.Rows(grdRow).FindControl("txtGridBillingHours")
                Dim ddGridTax1 As DropDownList = grdTimeSheetBillingList.Rows(grdRow).FindControl("ddGridTax1")
                Dim ddGridTax2 As DropDownList = grdTimeSheetBillingList.Rows(grdRow).FindControl("ddGridTax2")
                Dim txtGridTotalAmount As TextBox = grdTimeSheetBillingList.Rows(grdRow).FindControl("txtGridTotalAmount")
                Dim dtInvoiceTimeSheetData As DataTable = ViewState("DataTableForGrid")
                ' If no billable row matches, the result is Nothing and the next line throws,
                ' which ends the refresh for the remaining rows.
                Dim objAvailableRowData = dtInvoiceTimeSheetData.Select("ProjectId = '" & ddGridProjectName.SelectedValue.ToString & "' AND TaskId = '" & ddGridTaskName.SelectedValue.ToString & "' ").SingleOrDefault()
                txtGridActualBillingRate.Text = objAvailableRowData("BillingRate").ToString()
                txtGridActualHours.Text = objAvailableRowData("BillableHours").ToString()
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds both grids from the current header selections. Each builder has its own Try, so a
    ''' failure in the timesheet grid does not stop the expense grid.
    ''' </summary>
    Protected Sub btnPopulate_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            GridRows()
            BottomGridRows()
        Catch ex As Exception

        End Try
    End Sub

        ''' <summary>
        ''' The NamingContainer of a control inside a GridView template is its GridViewRow, which
        ''' identifies the row whose task list must follow the new project.
        ''' </summary>
        Protected Sub ddGridProjectName_SelectedIndexChanged(sender As Object, e As EventArgs)
            Try
                Dim drpsender As DropDownList = sender
                Dim row As GridViewRow = drpsender.NamingContainer
                ProjectTaskDropDownGrid(drpsender, row)
            Catch ex As Exception

            End Try
        End Sub


        ''' <summary>
        ''' Rebinds one timesheet row's task dropdown with the tasks of the project chosen in that
        ''' row. The row is located in grdTimeSheetBillingList by its RowIndex.
        ''' </summary>
        Private Sub ProjectTaskDropDownGrid(ByRef drpsender As DropDownList, row As GridViewRow)
            Try
                Dim objTask As New TTS.Task
                Dim objTasks As New TTS.Tasks
                Dim arrayProjectTask As New ArrayList
                Dim ddGridTaskName As DropDownList = grdTimeSheetBillingList.Rows(row.RowIndex).FindControl("ddGridTaskName")
                arrayProjectTask = objTasks.GetTasks(True, "", 0, drpsender.SelectedValue.ToString, "00000000-0000-0000-0000-000000000000", "", "", "", "", "", 0, 0, #1/1/1900#, #1/1/1900#, "", "", False, False, False, False, False, 0, 0D, 0, "", "", 0D, "", 0D, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "")
                ddGridTaskName.DataSource = arrayProjectTask
                ddGridTaskName.DataValueField = "TaskId"
                ddGridTaskName.DataTextField = "TaskName"
                ddGridTaskName.DataBind()
            Catch ex As Exception

            End Try
        End Sub

    ''' <summary>
    ''' A task change refreshes the actual rate and hours on every timesheet row, not only the
    ''' sender's, from the ViewState billing table.
    ''' </summary>
    Protected Sub ddGridTaskName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim dtTimeSheetBillingList As DataTable = ViewState("DataTableForGrid")
            For grdRow As Integer = 0 To dtTimeSheetBillingList.Rows.Count - 1
                Dim ddGridProjectName As DropDownList = grdTimeSheetBillingList.Rows(grdRow).FindControl("ddGridProjectName")
                Dim ddGridTaskName As DropDownList = grdTimeSheetBillingList.Rows(grdRow).FindControl("ddGridTaskName")
                Dim txtGridDescription As TextBox = grdTimeSheetBillingList.Rows(grdRow).FindControl("txtGridDescription")
                Dim txtGridActualBillingRate As TextBox = grdTimeSheetBillingList.Rows(grdRow).FindControl("txtGridActualBillingRate")
                Dim txtGridBillingRate As TextBox = grdTimeSheetBillingList.Rows(grdRow).FindControl("txtGridBillingRate")
                Dim txtGridActualHours As TextBox = grdTimeSheetBillingList.Rows(grdRow).FindControl("txtGridActualHours")
                Dim txtGridBillingHours As TextBox = grdTimeSheetBillingList.Rows(grdRow).FindControl("txtGridBillingHours")
                Dim ddGridTax1 As DropDownList = grdTimeSheetBillingList.Rows(grdRow).FindControl("ddGridTax1")
                Dim ddGridTax2 As DropDownList = grdTimeSheetBillingList.Rows(grdRow).FindControl("ddGridTax2")
                Dim txtGridTotalAmount As TextBox = grdTimeSheetBillingList.Rows(grdRow).FindControl("txtGridTotalAmount")
                Dim dtInvoiceTimeSheetData As DataTable = ViewState("DataTableForGrid")
                Dim objAvailableRowData = dtInvoiceTimeSheetData.Select("ProjectId = '" & ddGridProjectName.SelectedValue.ToString & "' AND TaskId = '" & ddGridTaskName.SelectedValue.ToString & "' ").SingleOrDefault()
                txtGridActualBillingRate.Text = objAvailableRowData("BillingRate").ToString()
                txtGridActualHours.Text = objAvailableRowData("BillableHours").ToString()
            Next

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Works like the task handler, except that the rate is read from the billing-table column
    ''' named by the row's rate-type selection. Each option value must therefore be a column name of
    ''' that table.
    ''' </summary>
    Protected Sub ddGridRateType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim dtTimeSheetBillingList As DataTable = ViewState("DataTableForGrid")
            For grdRow As Integer = 0 To dtTimeSheetBillingList.Rows.Count - 1
                Dim ddGridProjectName As DropDownList = grdTimeSheetBillingList.Rows(grdRow).FindControl("ddGridProjectName")
                Dim ddGridRateType As DropDownList = grdTimeSheetBillingList.Rows(grdRow).FindControl("ddGridRateType")
                Dim ddGridTaskName As DropDownList = grdTimeSheetBillingList.Rows(grdRow).FindControl("ddGridTaskName")
                Dim txtGridDescription As TextBox = grdTimeSheetBillingList.Rows(grdRow).FindControl("txtGridDescription")
                Dim txtGridActualBillingRate As TextBox = grdTimeSheetBillingList.Rows(grdRow).FindControl("txtGridActualBillingRate")
                Dim txtGridBillingRate As TextBox = grdTimeSheetBillingList.Rows(grdRow).FindControl("txtGridBillingRate")
                Dim txtGridActualHours As TextBox = grdTimeSheetBillingList.Rows(grdRow).FindControl("txtGridActualHours")
                Dim txtGridBillingHours As TextBox = grdTimeSheetBillingList.Rows(grdRow).FindControl("txtGridBillingHours")
                Dim ddGridTax1 As DropDownList = grdTimeSheetBillingList.Rows(grdRow).FindControl("ddGridTax1")
                Dim ddGridTax2 As DropDownList = grdTimeSheetBillingList.Rows(grdRow).FindControl("ddGridTax2")
                Dim txtGridTotalAmount As TextBox = grdTimeSheetBillingList.Rows(grdRow).FindControl("txtGridTotalAmount")
                Dim dtInvoiceTimeSheetData As DataTable = ViewState("DataTableForGrid")
                Dim objAvailableRowData = dtInvoiceTimeSheetData.Select("ProjectId = '" & ddGridProjectName.SelectedValue.ToString & "' AND TaskId = '" & ddGridTaskName.SelectedValue.ToString & "' ").SingleOrDefault()
                ' An unknown column name throws. CStr also throws on a DBNull cell, where ToString
                ' would give an empty string. Either failure ends the loop through the Catch.
                txtGridActualBillingRate.Text = CStr(objAvailableRowData(ddGridRateType.SelectedValue.ToString))
                txtGridActualHours.Text = objAvailableRowData("BillableHours").ToString()
            Next

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the actual amount of every expense row from the NetAmount column of the ViewState
    ''' expense table, matched on that row's project and expense selections.
    ''' </summary>
    Protected Sub ddGridExpenseProjectName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
        Dim dtTimeSheetBillingList As DataTable = ViewState("DataTableForGridExpense")
            For grdRow As Integer = 0 To dtTimeSheetBillingList.Rows.Count - 1
                Dim ddGridExpenseProjectName As DropDownList = grdExpenseBillingList.Rows(grdRow).FindControl("ddGridExpenseProjectName")
                Dim ddGridExpenseName As DropDownList = grdExpenseBillingList.Rows(grdRow).FindControl("ddGridExpenseName")
                Dim ddGridExpenseType As DropDownList = grdExpenseBillingList.Rows(grdRow).FindControl("ddGridExpenseType")
                Dim txtGridDescription As TextBox = grdExpenseBillingList.Rows(grdRow).FindControl("txtGridDescription")
                Dim txtGridActualAmount As TextBox = grdExpenseBillingList.Rows(grdRow).FindControl("txtGridActualAmount")
                Dim ddGridTax1 As DropDownList = grdExpenseBillingList.Rows(grdRow).FindControl("ddGridTax1")
                Dim ddGridTax2 As DropDownList = grdExpenseBillingList.Rows(grdRow).FindControl("ddGridTax2")
                Dim txtGridBilledAmount As TextBox = grdExpenseBillingList.Rows(grdRow).FindControl("txtGridBilledAmount")
                Dim dtExpenseData As DataTable = ViewState("DataTableForGridExpense")
                ' If nothing matches, the result is Nothing and the next line throws, ending the
                ' refresh for later rows.
                Dim objAvailableRowData = dtExpenseData.Select("ProjectId = '" & ddGridExpenseProjectName.SelectedValue.ToString & "' AND ExpenseId = '" & ddGridExpenseName.SelectedValue.ToString & "'").SingleOrDefault()

                txtGridActualAmount.Text = objAvailableRowData("NetAmount").ToString()

                Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Recomputes the edited row's total as billed rate times billed hours, then the subtotal over
    ''' both grids, then the grand total. Tax totals are not recalculated here; GrandTotalFunction
    ''' adds whatever the tax boxes already hold.
    ''' </summary>
    Protected Sub txtGridBillingRate_TextChanged(sender As Object, e As EventArgs)
        Try
            Dim txtGridBillingRate As TextBox = sender
            Dim row As GridViewRow = txtGridBillingRate.NamingContainer
            Dim txtGridBillingHours As TextBox = grdTimeSheetBillingList.Rows(row.RowIndex).FindControl("txtGridBillingHours")
            Dim txtGridTotalAmount As TextBox = grdTimeSheetBillingList.Rows(row.RowIndex).FindControl("txtGridTotalAmount")
            ' The row total is updated only when hours are filled in. CDec parses with the current
            ' culture, and non-numeric text throws, which leaves every total unchanged. Example: a
            ' rate of 50 and hours of 2.5 give 125.0.
            If (txtGridBillingHours.Text).Count > 0 Then
                txtGridTotalAmount.Text = CStr(CDec(txtGridBillingRate.Text.ToString) * CDec(txtGridBillingHours.Text.ToString))
            End If
            ' The subtotal sums every timesheet total and every expense billed amount, skipping
            ' empty boxes. Totals of 125.0 and 80 plus an expense of 20 give 225.0.
            Dim intOutofGridSubTotal As Decimal = 0
            For i As Int32 = 0 To grdTimeSheetBillingList.Rows.Count - 1
                Dim txtGridTotalAmountPopulatingData As TextBox = grdTimeSheetBillingList.Rows(i).FindControl("txtGridTotalAmount")
                If (txtGridTotalAmountPopulatingData.Text).Count > 0 Then
                    intOutofGridSubTotal = intOutofGridSubTotal + CDec(txtGridTotalAmountPopulatingData.Text.ToString)
                End If
            Next
            ' Expense billed amounts go into the same subtotal, so timesheet rows and expense rows
            ' share one SubTotal.
            For i As Int32 = 0 To grdExpenseBillingList.Rows.Count - 1
                Dim txtGridTotalAmountPopulatingData As TextBox = grdExpenseBillingList.Rows(i).FindControl("txtGridBilledAmount")
                If (txtGridTotalAmountPopulatingData.Text).Count > 0 Then
                    intOutofGridSubTotal = intOutofGridSubTotal + CDec(txtGridTotalAmountPopulatingData.Text.ToString)
                End If
            Next
            txtOutOfGridSubTotal.Text = intOutofGridSubTotal.ToString
            ' Must follow the subtotal assignment, because GrandTotalFunction reads the subtotal
            ' box.
            GrandTotalFunction()
            ' Moves focus to the row's hours box and adds a client-side onfocus handler that calls
            ' SetCursorToTextEnd with the box's id.
            txtGridBillingHours.Focus()
            txtGridBillingHours.Attributes.Add("onfocus", "return SetCursorToTextEnd(this.id);")

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Mirrors txtGridBillingRate_TextChanged for the hours box: it recomputes the row total, the
    ''' subtotal over both grids and the grand total.
    ''' </summary>
    Protected Sub txtGridBillingHours_TextChanged(sender As Object, e As EventArgs)
        Try
            Dim txtGridBillingHours As TextBox = sender
            Dim row As GridViewRow = txtGridBillingHours.NamingContainer
            Dim txtGridBillingRate As TextBox = grdTimeSheetBillingList.Rows(row.RowIndex).FindControl("txtGridBillingRate")
            Dim txtGridTotalAmount As TextBox = grdTimeSheetBillingList.Rows(row.RowIndex).FindControl("txtGridTotalAmount")
            ' Only the rate is checked for content. An empty or non-numeric hours value makes CDec
            ' throw, and nothing below is updated.
            If (txtGridBillingRate.Text).Count > 0 Then
                txtGridTotalAmount.Text = CStr(CDec(txtGridBillingRate.Text.ToString) * CDec(txtGridBillingHours.Text.ToString))
            End If
            Dim intOutOfGridSubTotal As Decimal = 0
            For i As Int32 = 0 To grdTimeSheetBillingList.Rows.Count - 1
                Dim txtGridTotalAmountPopulatingData As TextBox = grdTimeSheetBillingList.Rows(i).FindControl("txtGridTotalAmount")
                If (txtGridTotalAmountPopulatingData.Text).Count > 0 Then
                    intOutOfGridSubTotal = intOutOfGridSubTotal + CDec(txtGridTotalAmountPopulatingData.Text.ToString)
                End If
            Next
            For i As Int32 = 0 To grdExpenseBillingList.Rows.Count - 1
                Dim txtGridTotalAmountPopulatingData As TextBox = grdExpenseBillingList.Rows(i).FindControl("txtGridBilledAmount")
                If (txtGridTotalAmountPopulatingData.Text).Count > 0 Then
                    intOutOfGridSubTotal = intOutOfGridSubTotal + CDec(txtGridTotalAmountPopulatingData.Text.ToString)
                End If
            Next
            txtOutOfGridSubTotal.Text = intOutOfGridSubTotal.ToString
            GrandTotalFunction()
            ' Of the two Focus calls, the later one decides, so focus ends on the row's first tax
            ' dropdown.
            txtGridBillingHours.Focus()
            Dim ddGridTax1 As DropDownList = grdTimeSheetBillingList.Rows(row.RowIndex).FindControl("ddGridTax1")
            ddGridTax1.Focus()

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The grand total is the subtotal plus tax 2 plus tax 1, with an empty tax box counted as
    ''' zero. For example, 225.0 + 22.5 + 11.25 gives 258.75.
    ''' </summary>
    Public Sub GrandTotalFunction()
        Try
            ' An empty or non-numeric subtotal makes this CDec throw, and the grand total keeps
            ' its old text.
            Dim intGrandTotal As Decimal = CDec(txtOutOfGridSubTotal.Text.ToString)
            If (txtOutOfGridTax2.Text).Count > 0 Then
                intGrandTotal = intGrandTotal + CDec(txtOutOfGridTax2.Text.ToString)
            End If
            If (txtOutOfGridTax1.Text).Count <> 0 Then
                intGrandTotal = intGrandTotal + CDec(txtOutOfGridTax1.Text.ToString)
            End If
            txtOutOfGrid3GrandTotal.Text = intGrandTotal.ToString
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Recomputes the subtotal over both grids after an expense billed amount changes, then both
    ''' tax totals, then the grand total. The subtotal must be set first, because each tax method
    ''' ends by calling GrandTotalFunction, which reads it. The grand total is therefore computed
    ''' three times, and the last pass includes both new taxes.
    ''' </summary>
    Protected Sub txtGridBilledAmount_TextChanged(sender As Object, e As EventArgs)
        Try
            Dim txtGridBilledAmount As TextBox = sender
            Dim intOutOfGridSubTotal As Decimal = 0
            For i As Int32 = 0 To grdTimeSheetBillingList.Rows.Count - 1
                Dim txtGridTotalAmountPopulatingData As TextBox = grdTimeSheetBillingList.Rows(i).FindControl("txtGridTotalAmount")
                If (txtGridTotalAmountPopulatingData.Text).Count > 0 Then
                    intOutOfGridSubTotal = intOutOfGridSubTotal + CDec(txtGridTotalAmountPopulatingData.Text.ToString)
                End If
            Next
            For i As Int32 = 0 To grdExpenseBillingList.Rows.Count - 1
                Dim txtGridTotalAmountPopulatingData As TextBox = grdExpenseBillingList.Rows(i).FindControl("txtGridBilledAmount")
                If (txtGridTotalAmountPopulatingData.Text).Count > 0 Then
                    intOutOfGridSubTotal = intOutOfGridSubTotal + CDec(txtGridTotalAmountPopulatingData.Text.ToString)
                End If
            Next
            txtOutOfGridSubTotal.Text = intOutOfGridSubTotal.ToString
            DownGridBilledAmountChangeFucntionForTax1()
            DownGridBilledAmountChangeFunctionForTax2()
            GrandTotalFunction()
            txtGridBilledAmount.Attributes.Add("onfocus", "return SetCursorToTextEnd(this.id);")

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Recomputes the first-tax total over all rows of both grids. Rows whose first tax dropdown
    ''' shows None are skipped; each other row loads its tax code by id and reads its Formula.
    ''' </summary>
    Public Sub DownGridBilledAmountChangeFucntionForTax1()
        Try
            Dim objTaxCode As New TTS.TaxCode
            Dim objTaxCodes As New TaxCodes
            Dim intOutOfGridTax As Decimal = 0
            For i As Integer = 0 To grdTimeSheetBillingList.Rows.Count - 1
                Dim ddGridTax1 As DropDownList = grdTimeSheetBillingList.Rows(i).FindControl("ddGridTax1")
                ' SelectedItem is the row's current tax choice. The None entry from
                ' ddGridTax1Function is recognised by its text, not by its value.
                If ddGridTax1.SelectedItem.Text.ToString <> "None" Then
                    objTaxCode = objTaxCodes.GetById(ddGridTax1.SelectedValue.ToString)
                    ' A formula that starts with N is treated as a rate applied to the row amount;
                    ' any other formula is parsed whole and added as a fixed amount. If an N
                    ' formula has no asterisk, IndexOf returns -1, so Substring(0) keeps the whole
                    ' text, CDec throws, and the tax box keeps its old value.
                    If objTaxCode.Formula.StartsWith("N") Then
                        Dim txtGridTotalAmountPopulatingData As TextBox = grdTimeSheetBillingList.Rows(i).FindControl("txtGridTotalAmount")
                        ' For an N formula, a row with an empty amount adds nothing.
                        If (txtGridTotalAmountPopulatingData.Text).Count > 0 Then
                            ' Keeps only the text after the first asterisk. With the formula N*0.1
                            ' and a row total of 125.0, the rate text is 0.1 and the row adds
                            ' 12.50.
                            objTaxCode.Formula = objTaxCode.Formula.Substring(objTaxCode.Formula.IndexOf("*") + 1)
                            objTaxCode.Formula.Replace(" ", "")
                            intOutOfGridTax = intOutOfGridTax + CDec(objTaxCode.Formula.ToString) * CDec(txtGridTotalAmountPopulatingData.Text.ToString)
                        End If
                    Else
                        ' A fixed-amount formula adds its full value once per taxed row, whatever
                        ' the row amount: two rows with the formula 5 add 10.
                        intOutOfGridTax = intOutOfGridTax + CDec(objTaxCode.Formula.ToString)
                    End If
                End If
            Next
            ' The expense grid is summed the same way, using each row's billed amount as the base.
            For i As Integer = 0 To grdExpenseBillingList.Rows.Count - 1
                Dim ddGridTax1 As DropDownList = grdExpenseBillingList.Rows(i).FindControl("ddGridTax1")
                If ddGridTax1.SelectedItem.Text.ToString <> "None" Then
                    objTaxCode = objTaxCodes.GetById(ddGridTax1.SelectedValue.ToString)
                    If objTaxCode.Formula.StartsWith("N") Then
                        Dim txtGridTotalAmountPopulatingData As TextBox = grdExpenseBillingList.Rows(i).FindControl("txtGridBilledAmount")
                        If (txtGridTotalAmountPopulatingData.Text).Count > 0 Then
                            objTaxCode.Formula = objTaxCode.Formula.Substring(objTaxCode.Formula.IndexOf("*") + 1)
                            objTaxCode.Formula.Replace(" ", "")
                            intOutOfGridTax = intOutOfGridTax + CDec(objTaxCode.Formula.ToString) * CDec(txtGridTotalAmountPopulatingData.Text.ToString)
                        End If
                    Else
                        intOutOfGridTax = intOutOfGridTax + CDec(objTaxCode.Formula.ToString)
                    End If
                End If
            Next
            ' The box is written before GrandTotalFunction runs, so the grand total picks up the
            ' new tax 1.
            txtOutOfGridTax1.Text = intOutOfGridTax.ToString
            GrandTotalFunction()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Works like the first-tax method, except that it reads each row's second tax dropdown and
    ''' writes txtOutOfGridTax2.
    ''' </summary>
    Public Sub DownGridBilledAmountChangeFunctionForTax2()
        Try
            Dim objTaxCode As New TTS.TaxCode
            Dim objTaxCodes As New TaxCodes
            Dim intOutOfGridTax As Decimal = 0
            For i As Integer = 0 To grdTimeSheetBillingList.Rows.Count - 1
                Dim ddGridTax1 As DropDownList = grdTimeSheetBillingList.Rows(i).FindControl("ddGridTax2")
                If ddGridTax1.SelectedItem.Text.ToString <> "None" Then
                    objTaxCode = objTaxCodes.GetById(ddGridTax1.SelectedValue.ToString)
                    If objTaxCode.Formula.StartsWith("N") Then
                        Dim txtGridTotalAmountPopulatingData As TextBox = grdTimeSheetBillingList.Rows(i).FindControl("txtGridTotalAmount")
                        If (txtGridTotalAmountPopulatingData.Text).Count > 0 Then
                            objTaxCode.Formula = objTaxCode.Formula.Substring(objTaxCode.Formula.IndexOf("*") + 1)
                            objTaxCode.Formula.Replace(" ", "")
                            intOutOfGridTax = intOutOfGridTax + CDec(objTaxCode.Formula.ToString) * CDec(txtGridTotalAmountPopulatingData.Text.ToString)
                        End If
                    Else
                        intOutOfGridTax = intOutOfGridTax + CDec(objTaxCode.Formula.ToString)
                    End If
                End If
            Next
            For i As Integer = 0 To grdExpenseBillingList.Rows.Count - 1
                Dim ddGridTax1 As DropDownList = grdExpenseBillingList.Rows(i).FindControl("ddGridTax2")
                If ddGridTax1.SelectedItem.Text.ToString <> "None" Then
                    objTaxCode = objTaxCodes.GetById(ddGridTax1.SelectedValue.ToString)
                    If objTaxCode.Formula.StartsWith("N") Then
                        Dim txtGridTotalAmountPopulatingData As TextBox = grdExpenseBillingList.Rows(i).FindControl("txtGridBilledAmount")
                        If (txtGridTotalAmountPopulatingData.Text).Count > 0 Then
                            objTaxCode.Formula = objTaxCode.Formula.Substring(objTaxCode.Formula.IndexOf("*") + 1)
                            objTaxCode.Formula.Replace(" ", "")
                            intOutOfGridTax = intOutOfGridTax + CDec(objTaxCode.Formula.ToString) * CDec(txtGridTotalAmountPopulatingData.Text.ToString)
                        End If
                    Else
                        intOutOfGridTax = intOutOfGridTax + CDec(objTaxCode.Formula.ToString)
                    End If
                End If
            Next
            ' The second-tax box is written before GrandTotalFunction runs, so the grand total
            ' includes it.
            txtOutOfGridTax2.Text = intOutOfGridTax.ToString
            GrandTotalFunction()
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Recalculates the first-tax total over both grids when a row's first tax dropdown changes,
    ''' using the same N-formula and fixed-amount rules as
    ''' DownGridBilledAmountChangeFucntionForTax1, then refreshes the grand total.
    ''' </summary>
    Protected Sub ddGridTax1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim drpsender As DropDownList = sender
            Dim row As GridViewRow = drpsender.NamingContainer
            Dim objTaxCode As New TTS.TaxCode
            Dim objTaxCodes As New TaxCodes
            Dim decOutOfGridTax1 As Decimal = 0
            If drpsender.SelectedItem.Text.ToString <> "None" Then
                For i As Integer = 0 To grdTimeSheetBillingList.Rows.Count - 1
                    Dim ddGridTax1 As DropDownList = grdTimeSheetBillingList.Rows(i).FindControl("ddGridTax1")
                    If ddGridTax1.SelectedItem.Text.ToString <> "None" Then
                        objTaxCode = objTaxCodes.GetById(ddGridTax1.SelectedValue.ToString)
                        If objTaxCode.Formula.StartsWith("N") Then
                            Dim txtGridTotalAmount As TextBox = grdTimeSheetBillingList.Rows(i).FindControl("txtGridTotalAmount")
                            If txtGridTotalAmount.Text.Length > 0 Then
                                objTaxCode.Formula = objTaxCode.Formula.Substring(objTaxCode.Formula.IndexOf("*") + 1)
                                objTaxCode.Formula.Replace(" ", "")


                                decOutOfGridTax1 = decOutOfGridTax1 + CDec(objTaxCode.Formula.ToString) * CDec(txtGridTotalAmount.Text.ToString)
                            End If
                        Else
                            decOutOfGridTax1 = decOutOfGridTax1 + CDec(objTaxCode.Formula.ToString)
                        End If
                    End If
                Next
                ' Expense rows add their tax on their billed amount, using the same rules as the
                ' timesheet rows above.
                For i As Integer = 0 To grdExpenseBillingList.Rows.Count - 1
                    Dim ddGridTax1 As DropDownList = grdExpenseBillingList.Rows(i).FindControl("ddGridTax1")
                    If ddGridTax1.SelectedItem.Text.ToString <> "None" Then
                        objTaxCode = objTaxCodes.GetById(ddGridTax1.SelectedValue.ToString)
                        If objTaxCode.Formula.StartsWith("N") Then
                            Dim txtGridTotalAmount As TextBox = grdExpenseBillingList.Rows(i).FindControl("txtGridBilledAmount")
                            If txtGridTotalAmount.Text.Length > 0 Then
                                objTaxCode.Formula = objTaxCode.Formula.Substring(objTaxCode.Formula.IndexOf("*") + 1)
                                objTaxCode.Formula.Replace(" ", "")
                                decOutOfGridTax1 = decOutOfGridTax1 + CDec(objTaxCode.Formula.ToString) * CDec(txtGridTotalAmount.Text.ToString)
                            End If
                        Else
                            decOutOfGridTax1 = decOutOfGridTax1 + CDec(objTaxCode.Formula.ToString)
                        End If
                    End If
                Next
            End If
            txtOutOfGridTax1.Text = decOutOfGridTax1.ToString
            GrandTotalFunction()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Repeats ddGridTax1_SelectedIndexChanged statement for statement and writes the same
    ''' first-tax total.
    ''' </summary>
    Protected Sub ddGridTax1_SelectedIndexChanged1(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim drpsender As DropDownList = sender
            Dim row As GridViewRow = drpsender.NamingContainer
            Dim objTaxCode As New TTS.TaxCode
            Dim objTaxCodes As New TaxCodes
            Dim decOutOfGridTax1 As Decimal = 0
            If drpsender.SelectedItem.Text.ToString <> "None" Then
                For i As Integer = 0 To grdTimeSheetBillingList.Rows.Count - 1
                    Dim ddGridTax1 As DropDownList = grdTimeSheetBillingList.Rows(i).FindControl("ddGridTax1")
                    If ddGridTax1.SelectedItem.Text.ToString <> "None" Then
                        objTaxCode = objTaxCodes.GetById(ddGridTax1.SelectedValue.ToString)
                        If objTaxCode.Formula.StartsWith("N") Then
                            Dim txtGridTotalAmount As TextBox = grdTimeSheetBillingList.Rows(i).FindControl("txtGridTotalAmount")
                            If txtGridTotalAmount.Text.Length > 0 Then
                                objTaxCode.Formula = objTaxCode.Formula.Substring(objTaxCode.Formula.IndexOf("*") + 1)
                                objTaxCode.Formula.Replace(" ", "")


                                decOutOfGridTax1 = decOutOfGridTax1 + CDec(objTaxCode.Formula.ToString) * CDec(txtGridTotalAmount.Text.ToString)
                            End If
                        Else
                            decOutOfGridTax1 = decOutOfGridTax1 + CDec(objTaxCode.Formula.ToString)
                        End If
                    End If
                Next
                For i As Integer = 0 To grdExpenseBillingList.Rows.Count - 1
                    Dim ddGridTax1 As DropDownList = grdExpenseBillingList.Rows(i).FindControl("ddGridTax1")
                    If ddGridTax1.SelectedItem.Text.ToString <> "None" Then
                        objTaxCode = objTaxCodes.GetById(ddGridTax1.SelectedValue.ToString)
                        If objTaxCode.Formula.StartsWith("N") Then
                            Dim txtGridTotalAmount As TextBox = grdExpenseBillingList.Rows(i).FindControl("txtGridBilledAmount")
                            If txtGridTotalAmount.Text.Length > 0 Then
                                objTaxCode.Formula = objTaxCode.Formula.Substring(objTaxCode.Formula.IndexOf("*") + 1)
                                objTaxCode.Formula.Replace(" ", "")


                                decOutOfGridTax1 = decOutOfGridTax1 + CDec(objTaxCode.Formula.ToString) * CDec(txtGridTotalAmount.Text.ToString)
                            End If
                        Else
                            decOutOfGridTax1 = decOutOfGridTax1 + CDec(objTaxCode.Formula.ToString)
                        End If
                    End If
                Next
            End If
            txtOutOfGridTax1.Text = decOutOfGridTax1.ToString
            GrandTotalFunction()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Second-tax counterpart of ddGridTax1_SelectedIndexChanged: it sums over each row's second
    ''' tax dropdown and writes txtOutOfGridTax2.
    ''' </summary>
    Protected Sub ddGridTax2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim drpsender As DropDownList = sender
            Dim row As GridViewRow = drpsender.NamingContainer
            Dim objTaxCode As New TTS.TaxCode
            Dim objTaxCodes As New TaxCodes
            Dim decOutOfGridTax1 As Decimal = 0
            If drpsender.SelectedItem.Text.ToString <> "None" Then
                For i As Integer = 0 To grdTimeSheetBillingList.Rows.Count - 1
                    Dim ddGridTax1 As DropDownList = grdTimeSheetBillingList.Rows(i).FindControl("ddGridTax2")
                    If ddGridTax1.SelectedItem.Text.ToString <> "None" Then
                        objTaxCode = objTaxCodes.GetById(ddGridTax1.SelectedValue.ToString)
                        If objTaxCode.Formula.StartsWith("N") Then
                            Dim txtGridTotalAmount As TextBox = grdTimeSheetBillingList.Rows(i).FindControl("txtGridTotalAmount")
                            If txtGridTotalAmount.Text.Length > 0 Then
                                objTaxCode.Formula = objTaxCode.Formula.Substring(objTaxCode.Formula.IndexOf("*") + 1)
                                objTaxCode.Formula.Replace(" ", "")
                                decOutOfGridTax1 = decOutOfGridTax1 + CDec(objTaxCode.Formula.ToString) * CDec(txtGridTotalAmount.Text.ToString)
                            End If
                        Else
                            decOutOfGridTax1 = decOutOfGridTax1 + CDec(objTaxCode.Formula.ToString)
                        End If
                    End If
                Next
                For i As Integer = 0 To grdExpenseBillingList.Rows.Count - 1
                    Dim ddGridTax1 As DropDownList = grdExpenseBillingList.Rows(i).FindControl("ddGridTax2")
                    If ddGridTax1.SelectedItem.Text.ToString <> "None" Then
                        objTaxCode = objTaxCodes.GetById(ddGridTax1.SelectedValue.ToString)
                        If objTaxCode.Formula.StartsWith("N") Then
                            Dim txtGridTotalAmount As TextBox = grdExpenseBillingList.Rows(i).FindControl("txtGridBilledAmount")
                            If txtGridTotalAmount.Text.Length > 0 Then
                                objTaxCode.Formula = objTaxCode.Formula.Substring(objTaxCode.Formula.IndexOf("*") + 1)
                                objTaxCode.Formula.Replace(" ", "")
                                decOutOfGridTax1 = decOutOfGridTax1 + CDec(objTaxCode.Formula.ToString) * CDec(txtGridTotalAmount.Text.ToString)
                            End If
                        Else
                            decOutOfGridTax1 = decOutOfGridTax1 + CDec(objTaxCode.Formula.ToString)
                        End If
                    End If
                Next
            End If
            txtOutOfGridTax2.Text = decOutOfGridTax1.ToString
            GrandTotalFunction()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Repeats ddGridTax2_SelectedIndexChanged statement for statement.
    ''' </summary>
    Protected Sub ddGridTax2_SelectedIndexChanged1(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim drpsender As DropDownList = sender
            Dim row As GridViewRow = drpsender.NamingContainer
            Dim objTaxCode As New TTS.TaxCode
            Dim objTaxCodes As New TaxCodes
            Dim decOutOfGridTax1 As Decimal = 0
            If drpsender.SelectedItem.Text.ToString <> "None" Then
                For i As Integer = 0 To grdTimeSheetBillingList.Rows.Count - 1
                    Dim ddGridTax1 As DropDownList = grdTimeSheetBillingList.Rows(i).FindControl("ddGridTax2")
                    If ddGridTax1.SelectedItem.Text.ToString <> "None" Then
                        objTaxCode = objTaxCodes.GetById(ddGridTax1.SelectedValue.ToString)
                        If objTaxCode.Formula.StartsWith("N") Then
                            Dim txtGridTotalAmount As TextBox = grdTimeSheetBillingList.Rows(i).FindControl("txtGridTotalAmount")
                            If txtGridTotalAmount.Text.Length > 0 Then
                                objTaxCode.Formula = objTaxCode.Formula.Substring(objTaxCode.Formula.IndexOf("*") + 1)
                                objTaxCode.Formula.Replace(" ", "")
                                decOutOfGridTax1 = decOutOfGridTax1 + CDec(objTaxCode.Formula.ToString) * CDec(txtGridTotalAmount.Text.ToString)
                            End If
                        Else
                            decOutOfGridTax1 = decOutOfGridTax1 + CDec(objTaxCode.Formula.ToString)
                        End If
                    End If
                Next
                For i As Integer = 0 To grdExpenseBillingList.Rows.Count - 1
                    Dim ddGridTax1 As DropDownList = grdExpenseBillingList.Rows(i).FindControl("ddGridTax2")
                    If ddGridTax1.SelectedItem.Text.ToString <> "None" Then
                        objTaxCode = objTaxCodes.GetById(ddGridTax1.SelectedValue.ToString)
                        If objTaxCode.Formula.StartsWith("N") Then
                            Dim txtGridTotalAmount As TextBox = grdExpenseBillingList.Rows(i).FindControl("txtGridBilledAmount")
                            If txtGridTotalAmount.Text.Length > 0 Then
                                objTaxCode.Formula = objTaxCode.Formula.Substring(objTaxCode.Formula.IndexOf("*") + 1)
                                objTaxCode.Formula.Replace(" ", "")
                                decOutOfGridTax1 = decOutOfGridTax1 + CDec(objTaxCode.Formula.ToString) * CDec(txtGridTotalAmount.Text.ToString)
                            End If
                        Else
                            decOutOfGridTax1 = decOutOfGridTax1 + CDec(objTaxCode.Formula.ToString)
                        End If
                    End If
                Next
            End If
            txtOutOfGridTax2.Text = decOutOfGridTax1.ToString
            GrandTotalFunction()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes the edited invoice back. It loads the stored invoice, overwrites the header fields
    ''' and totals from the page, and saves it; then it loads, updates and saves each timesheet line
    ''' and each expense line by its grid data key. Each save is a separate call, so an exception
    ''' partway leaves the invoice and any lines saved before it in place.
    ''' </summary>
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim objInvoice As New TTS.Invoice
            Dim objInvoiceTimesheets As New TTS.InvoiceTimesheets
            Dim objInvoiceExpenses As New TTS.InvoiceExpenses
            ' A fixed status id that is stamped on the invoice and on every saved line.
            Dim objStatusId As New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            Dim objInvoices As New TTS.Invoices
            Dim objInvoiceTimesheet As TTS.InvoiceTimesheet
            Dim objInvoiceExpense As TTS.InvoiceExpense
            ' The invoice is reloaded from the query-string id, so fields not set below keep their
            ' stored values.
            objInvoice = objInvoices.GetById(Request.QueryString("InvoiceId").ToString)

            Try
                objInvoice.AccountId = Session("ses_objEmployee").AccountId
                objInvoice.ClientId = New System.Guid(ddClientName.SelectedValue)
                objInvoice.ModifyById = Session("ses_objEmployee").EmployeeId
                ' Uses the current server time converted into the employee's time zone. An unknown
                ' zone id throws, which sends the user to the error page.
                objInvoice.ModificationDate = System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                ' The totals are parsed from the header boxes as they stand, so they reflect the
                ' last recomputation by the change handlers. An empty box makes CDec throw.
                objInvoice.GrandTotal = CDec(txtOutOfGrid3GrandTotal.Text.ToString)
                objInvoice.InvoiceDate = CDate(txtInvoiceDate.Text.ToString)
                ' CInt throws for an invoice number that is not an integer, which routes the user
                ' to the error page.
                objInvoice.InvoiceNo = CInt(txtInvoiceNo.Text.ToString)
                objInvoice.PONumber = txtPONumber.Text.ToString
                objInvoice.SubTotal = CDec(txtOutOfGridSubTotal.Text.ToString)
                objInvoice.Tax1 = CDec(txtOutOfGridTax1.Text.ToString)
                objInvoice.Tax2 = CDec(txtOutOfGridTax2.Text.ToString)
                objInvoice.StatusId = objStatusId
                objInvoice.StatusChangeDate = System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objInvoice.CurrencyId = New System.Guid(ddCurrency.SelectedValue.ToString)
                ' An empty description box leaves the stored description unchanged; it does not
                ' clear it.
                If txtInvoiceDescription.Text.Count > 0 Then
                    objInvoice.Description = txtInvoiceDescription.Text.ToString
                End If

                ' Save returns the invoice whose AccountId, CreatedById and InvoiceId are then
                ' copied into every line.
                objInvoice = objInvoices.Save(objInvoice, True, True)
                For grdRowCount As Integer = 0 To grdTimeSheetBillingList.Rows.Count - 1
                    objInvoiceTimesheet = New TTS.InvoiceTimesheet
                    ' Each row's record is fetched by that row's grid data key, so the keys must
                    ' be saved line ids for GetById to find them.
                    objInvoiceTimesheet = objInvoiceTimesheets.GetById(grdTimeSheetBillingList.DataKeys(grdRowCount).Value.ToString)
                    Dim ddGridProjectName As DropDownList = grdTimeSheetBillingList.Rows(grdRowCount).FindControl("ddGridProjectName")
                    Dim ddGridTaskName As DropDownList = grdTimeSheetBillingList.Rows(grdRowCount).FindControl("ddGridTaskName")
                    Dim ddGridRateType As DropDownList = grdTimeSheetBillingList.Rows(grdRowCount).FindControl("ddGridRateType")
                    Dim txtGridDescription As TextBox = grdTimeSheetBillingList.Rows(grdRowCount).FindControl("txtGridDescription")
                    Dim txtGridActualBillingRate As TextBox = grdTimeSheetBillingList.Rows(grdRowCount).FindControl("txtGridActualBillingRate")
                    Dim txtGridBillingRate As TextBox = grdTimeSheetBillingList.Rows(grdRowCount).FindControl("txtGridBillingRate")
                    Dim txtGridActualHours As TextBox = grdTimeSheetBillingList.Rows(grdRowCount).FindControl("txtGridActualHours")
                    Dim txtGridBillingHours As TextBox = grdTimeSheetBillingList.Rows(grdRowCount).FindControl("txtGridBillingHours")
                    Dim ddGridTax1 As DropDownList = grdTimeSheetBillingList.Rows(grdRowCount).FindControl("ddGridTax1")
                    Dim ddGridTax2 As DropDownList = grdTimeSheetBillingList.Rows(grdRowCount).FindControl("ddGridTax2")
                    Dim txtGridTotalAmount As TextBox = grdTimeSheetBillingList.Rows(grdRowCount).FindControl("txtGridTotalAmount")

                    objInvoiceTimesheet.AccountId = objInvoice.AccountId
                    ' Each line's numbers are parsed from the row's boxes with CDec. An empty box
                    ' in any row throws and sends the user to the error page, after earlier rows
                    ' have already been saved.
                    objInvoiceTimesheet.TotalAmount = CDec(txtGridTotalAmount.Text.ToString)
                    objInvoiceTimesheet.ActualBillingRate = CDec(txtGridActualBillingRate.Text.ToString)
                    objInvoiceTimesheet.ActualHours = CDec(txtGridActualHours.Text.ToString)
                    objInvoiceTimesheet.BillHours = CDec(txtGridBillingHours.Text.ToString)
                    objInvoiceTimesheet.BillingRate = CDec(txtGridBillingRate.Text.ToString)
                    ' Both the modifier and the employee of each line are set to the invoice's
                    ' CreatedById.
                    objInvoiceTimesheet.ModifyById = objInvoice.CreatedById
                    objInvoiceTimesheet.ModificationDate = System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    If txtGridDescription.Text.Count > 0 Then
                        objInvoiceTimesheet.Description = txtGridDescription.Text.ToString
                    End If
                    objInvoiceTimesheet.EmployeeId = objInvoice.CreatedById
                    objInvoiceTimesheet.InvoiceId = objInvoice.InvoiceId
                    objInvoiceTimesheet.ProjectId = New System.Guid(ddGridProjectName.SelectedValue.ToString)
                    objInvoiceTimesheet.StatusChangeDate = System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    objInvoiceTimesheet.StatusId = objStatusId
                    objInvoiceTimesheet.TaskId = New System.Guid(ddGridTaskName.SelectedValue.ToString)
                    ' Tax ids are parsed from the row's dropdowns, and the None entry's value
                    ' parses to the empty GUID.
                    objInvoiceTimesheet.TaxCodeId = New System.Guid(ddGridTax1.SelectedValue.ToString)
                    objInvoiceTimesheet.TaxCodeId1 = New System.Guid(ddGridTax2.SelectedValue.ToString)
                    objInvoiceTimesheets.Save(objInvoiceTimesheet, False, True)
                    objInvoiceTimesheet = Nothing

                Next
                ' Expense rows are saved only after every timesheet row has been saved.
                For grdRowCount As Integer = 0 To grdExpenseBillingList.Rows.Count - 1
                    objInvoiceExpense = New TTS.InvoiceExpense
                    ' Each expense line is fetched by the expense grid's data key for that row.
                    objInvoiceExpense = objInvoiceExpenses.GetById(grdExpenseBillingList.DataKeys(grdRowCount).Value.ToString)
                    Dim ddGridExpenseProjectName As DropDownList = grdExpenseBillingList.Rows(grdRowCount).FindControl("ddGridExpenseProjectName")
                    Dim ddGridExpenseName As DropDownList = grdExpenseBillingList.Rows(grdRowCount).FindControl("ddGridExpenseName")
                    Dim ddGridExpenseType As DropDownList = grdExpenseBillingList.Rows(grdRowCount).FindControl("ddGridExpenseType")
                    Dim txtGridDescription As TextBox = grdExpenseBillingList.Rows(grdRowCount).FindControl("txtGridDescription")
                    Dim txtGridActualAmount As TextBox = grdExpenseBillingList.Rows(grdRowCount).FindControl("txtGridActualAmount")
                    Dim ddGridTax1 As DropDownList = grdExpenseBillingList.Rows(grdRowCount).FindControl("ddGridTax1")
                    Dim ddGridTax2 As DropDownList = grdExpenseBillingList.Rows(grdRowCount).FindControl("ddGridTax2")
                    Dim txtGridBilledAmount As TextBox = grdExpenseBillingList.Rows(grdRowCount).FindControl("txtGridBilledAmount")
                    objInvoiceExpense.AccountId = objInvoice.AccountId
                    ' The actual amount comes from the box filled from NetAmount, and the billed
                    ' amount comes from the editable box.
                    objInvoiceExpense.ActualAmount = CDec(txtGridActualAmount.Text.ToString)
                    objInvoiceExpense.BillableAmount = CDec(txtGridBilledAmount.Text.ToString)
                    objInvoiceExpense.ModifyById = objInvoice.CreatedById
                    objInvoiceExpense.ModificationDate = System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    ' As with the header, an empty description keeps the line's stored
                    ' description.
                    If txtGridDescription.Text.ToString.Count > 0 Then
                        objInvoiceExpense.Description = txtGridDescription.Text.ToString
                    End If
                    objInvoiceExpense.ExpenseTypeId = New System.Guid(ddGridExpenseType.SelectedValue.ToString)
                    objInvoiceExpense.InvoiceId = objInvoice.InvoiceId
                    objInvoiceExpense.ProjectId = New System.Guid(ddProjectName.SelectedValue.ToString)
                    objInvoiceExpense.StatusChangeDate = System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    objInvoiceExpense.StatusId = objStatusId
                    objInvoiceExpense.TaxCodeId = New System.Guid(ddGridTax1.SelectedValue.ToString)
                    objInvoiceExpense.TaxCode1Id = New System.Guid(ddGridTax2.SelectedValue.ToString)
                    objInvoiceExpenses.Save(objInvoiceExpense, False, True)
                    objInvoiceExpense = Nothing
                Next
            Catch ex As Exception
                ' Stores the exception for ErrorPage.aspx before redirecting. Redirect ends the
                ' request with a thread abort; the outer Catch receives it, but the runtime
                ' re-raises it, so the redirect to Invoice.aspx below is not reached on this path.
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            ' Reached only when every save has succeeded; it returns the user to Invoice.aspx.
            Response.Redirect("Invoice.aspx")
        Catch ex As Exception

        End Try
    End Sub

End Class
