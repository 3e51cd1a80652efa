Imports System.Data
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html.simpleparser
Imports TTS

Public Class AccountExpenseDetail
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' GeneralPreferences and objGeneralPreferences both hold the preferences of the logged-in
    ''' account. Page_Load fills each one separately on every request. The grid page size is read
    ''' from GeneralPreferences, while btnAdd_Click reads CurrencySymbol from objGeneralPreferences.
    ''' </summary>
    Dim GeneralPreferences As New GeneralPreferences
    Dim GeneralPreferencess As New GeneralPreferencess
    ''' <summary>
    ''' Reloaded for the session account twice in every Page_Load. Apart from those assignments,
    ''' this code-behind never reads it.
    ''' </summary>
    Public objExpenseSetup As New ExpenseSetup
    Public objExpenseSetups As New ExpenseSetups
    ''' <summary>
    ''' Holds the expense line currently being edited. SetValue and imgupdate_Click reload it by id,
    ''' GetValuse fills it from the form, and the Save handlers persist it. Each request starts with
    ''' a fresh object, so its AccountExpenseDetailId stays empty until one of those handlers loads
    ''' a row.
    ''' </summary>
    Private objAccountExpenseDetail As New TTS.AccountExpenseDetail
    Private objAccountExpenseDetails As New AccountExpenseDetails
    Private objGeneralPreferences As New GeneralPreferences
    Private objGeneralPreferencess As New GeneralPreferencess
    ''' <summary>
    ''' Holds the expense sheet the page shows. VerifyData loads it from the query-string id or from
    ''' ViewState("AccountExpenseId"). LoadTag, the navigation links and the approval labels read
    ''' its Description, StatusId and StatusChangeDate.
    ''' </summary>
    Private objAccountExpense As New TTS.AccountExpense
    Private objAccountExpenses As New AccountExpenses
    Private objExpense As New TTS.Expense
    Private objExpenses As New Expenses
    ''' <summary>
    ''' Tax code of the selected expense type, set by GetExpeseValue. Only its Formula text is
    ''' carried across postbacks, through ViewState("Formula"). TaxCalculation reads that ViewState
    ''' copy, not this field.
    ''' </summary>
    Protected objTaxCode As New TTS.TaxCode
    Private objTaxCodes As New TaxCodes
    ''' <summary>
    ''' Passed to TTS.Utilities.GetStatus when radStatus is filled. No code in this class changes it
    ''' from True.
    ''' </summary>
    Private bSetStatusEnabeDisable As Boolean = True
    ''' <summary>
    ''' Shared by DataGrid and both BindGrid overloads, which each overwrite it with the current
    ''' detail rows. If no sheet id can be resolved, it stays an empty table, and DataGrid then
    ''' shows the "No Expense Entry Detail found" message.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' Sheet id as text. Page_Load replaces the "" start value with the query-string value, which
    ''' is Nothing when the key is absent. Most checks use "= Nothing", and for strings VB treats
    ''' Nothing and "" alike, so those checks mean "no id". When it is empty, VerifyData, the grid
    ''' loaders and the exports fall back to ViewState("AccountExpenseId").
    ''' </summary>
    Dim strAccountExpenseId As String = ""
    ''' <summary>
    ''' Set True by VerifyData in the branches its inline comments label submitted, approved and
    ''' rejected. Page_Load uses it to bind and show GrdApproval and the submitted-by/submitted-on
    ''' labels.
    ''' </summary>
    Protected bApprovalDetail As Boolean = False

    ''' <summary>
    ''' Column list for the on-screen grid, with AccountExpenseDetailId kept first. The date is SQL
    ''' Server CONVERT style 107 ("Mon dd, yyyy", twelve characters), cut to 12 characters. Amount
    ''' is text: currency symbol, a space, then the output of dbo.F_AddThousandSeparators. Sorting
    ''' and the LIKE search in BindGrid therefore work on these text forms, not on the raw date or
    ''' number.
    ''' </summary>
    Dim strField() As String = {"tblAccountExpenseDetail.AccountExpenseDetailId", "tblAccountExpenseDetail.ID", "LEFT(CONVERT(VARCHAR,tblAccountExpenseDetail.ExpenseEntryDate, 107), 12) as ExpenseEntryDate", "tblProject.ProjectName as ProjectName", "tblExpense.Name as ExpenseName", _
                           "tblAccountExpenseDetail.Description", "(tblCurrency.Symbol + ' ' + dbo.F_AddThousandSeparators(tblAccountExpenseDetail.Amount)) as  Amount", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' Same columns as strField without AccountExpenseDetailId. The Word, Excel, PDF and CSV
    ''' exports use this list, so the internal key is not written to the files.
    ''' </summary>
    Dim strFieldWithoutId() As String = {"tblAccountExpenseDetail.ID", "LEFT(CONVERT(VARCHAR,tblAccountExpenseDetail.ExpenseEntryDate, 107), 12) as ExpenseEntryDate", "tblProject.ProjectName as ProjectName", "tblExpense.Name as ExpenseName", _
                           "tblAccountExpenseDetail.Description", "(tblCurrency.Symbol + ' ' + dbo.F_AddThousandSeparators(tblAccountExpenseDetail.Amount)) as  Amount", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' The LEFT OUTER joins keep a detail row even when its project, expense, currency or status
    ''' has no matching row. In that case the joined name column comes back null instead of the row
    ''' being dropped.
    ''' </summary>
    Dim strJoin() As String = {" LEFT OUTER JOIN tblProject on tblAccountExpenseDetail.ProjectId = tblProject.ProjectId", " LEFT OUTER JOIN tblExpense on tblAccountExpenseDetail.ExpenseId = tblExpense.ExpenseId" _
                              , " LEFT OUTER JOIN tblCurrency on tblAccountExpenseDetail.CurrencyId = tblCurrency.CurrencyId", " LEFT OUTER JOIN tblStatus on tblAccountExpenseDetail.StatusId = tblStatus.StatusId"}

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Secure the page for invalid login
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        ' Preferences are loaded before anything else. Later in Page_Load a second copy goes into
        ' GeneralPreferences, and that copy sets the grid page size.
        objGeneralPreferences = objGeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString())
        ' Request.QueryString returns Nothing when the key is absent. This leaves
        ' strAccountExpenseId null, so VerifyData takes its ViewState branch instead.
        strAccountExpenseId = Request.QueryString("AccountExpenseId")
        objExpenseSetup = objExpenseSetups.GetById(Session("ses_objEmployee").AccountId.ToString())
        ' VerifyData must run before LoadTag and the navigation links. It loads objAccountExpense,
        ' whose Description they display, and it sets bApprovalDetail, which is tested further
        ' down.
        VerifyData()
        If Not Request.QueryString("AccountExpenseId") Is Nothing Then
            btnPrint.Visible = True
        End If
        LoadTag()
        ' Registered on every request, including postbacks. The client function
        ' setupResponsiveTables therefore runs again after each render of the grids.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        objExpenseSetup = objExpenseSetups.GetById(Session("ses_objEmployee").AccountId.ToString())
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString())
        ' Navigation, lookup lists and grids are built only on the first request. On postbacks the
        ' controls keep their items and selections through view state, and the event handlers
        ' rebind only what they change.
        If Not IsPostBack Then

            Grd.PageSize = GeneralPreferences.PageSize.Size
            Dim tagNavigation As NavigationTag = CType(Me.Page.FindControl("tagNavigation"), NavigationTag)
            With tagNavigation
                .AddLink("My Expense Sheet", "AccountExpense.aspx")
                ' The link text gets " - " only when the sheet has a description. "Trip" gives
                ' "Trip - My Expense Entry", while an empty description gives just "My Expense
                ' Entry".
                .AddLink(objAccountExpense.Description & IIf(objAccountExpense.Description.Length = 0, "", " - ") & "My Expense Entry", "AccountExpenseDetail.aspx?AccountExpenseId=" & strAccountExpenseId)

            End With
            Dim tagMenu As MenuTag = CType(Me.Page.FindControl("tagMenu"), MenuTag)
            ' The fixed menu id and caption select this page's entry in the menu control.
            tagMenu.strMenuId = "318b650a-47c3-4b39-9c6d-0bc758f25a3b"
            tagMenu.strMenuItem = "My Expense Sheet"
            ' The sheet-status, employee and reimbursement-currency lists must be bound before
            ' SetValueAccountExpesne, because that method selects the sheet's stored values inside
            ' them.
            FillExpenseSheetStatusRadioList()
            EmployeeDropDown()
            ReimbursementCurrencyDropDown()

            ' AccountExpenseId is a Guid, so comparing with Nothing tests for Guid.Empty. A sheet
            ' that has not been loaded or saved skips loading the header fields.
            If Not objAccountExpense.AccountExpenseId = Nothing Then

                SetValueAccountExpesne()

            End If
            DataGrid()
            FillStatusRadioList()
            ClientDropDown()
            ProjectDropDown()
            ' Called without a project id, so the task list holds only the "<None>" entry until a
            ' project is chosen.
            TaskDropDown()
            ExpenseDropDown()
            PaymentMethodDropDown()
            CurrencyDropDown()
            TaxZoneDropDown()
            ' Reads the first expense in ddExpense, which is selected by default. This sets
            ' ViewState("Formula") and ViewState("IsShowQuantity") before any row is edited, so
            ' ClearValue and SetValue know whether the tax and quantity fields apply.
            GetExpeseValue()
            If bApprovalDetail = True Then
                DataGridApproval()
            End If

            ' IsEmployeeHaveRole is called with two fixed role ids. When it returns False, the
            ' employee selector is locked and keeps whatever EmployeeDropDown or
            ' SetEmployeeDropdown selected.
            If Not Session("ses_objEmployee").IsEmployeeHaveRole("afd634e4-7d2e-4ed2-b74b-e15bb2f4e845", "40660cae-ea8f-420c-966f-eb0d1eb4a023") Then
                ddEmployee.Enabled = False
            End If
        End If

        ' Both notice labels are hidden at the start of every request. Handlers such as
        ' imgSave_Click and btnUpdateExpense_Click run after Page_Load and switch them back on for
        ' that one response only.
        LabID.Visible = False
        labupdate.Visible = False
        If bApprovalDetail = True Then
            GrdApproval.Visible = True
            labSubmittedBy.Visible = True
            labSubmittedOn.Visible = True

            labSubmittedBy.Text = objAccountExpense.Employee().FullName
            ' ToLongDateString formats with the server thread's current culture.
            labSubmittedOn.Text = objAccountExpense.StatusChangeDate.ToLongDateString()

            ' This sets the control with id "FormTagC1". LoadTag sets a different control,
            ' "tagFormC", with the "My Expense Entry Detail" header.
            Dim tagFormC As FormTagC = CType(Me.Page.FindControl("FormTagC1"), FormTagC)
            tagFormC.strHeader = objAccountExpense.Description & IIf(objAccountExpense.Description.Length = 0, "", " - ") & "Expense Approval Detail"
        Else
            GrdApproval.Visible = False
            labSubmittedBy.Visible = False
            labSubmittedOn.Visible = False
        End If

        Dim strApproval As String = ""
        ' Any non-empty Approval query value makes the page read-only. Both grids are disabled,
        ' the edit buttons and the ninth grid column are hidden, and the header inputs are
        ' disabled. btnback_Click reads the same value to return to ExpenseApproval.aspx.
        If Not Request.QueryString("Approval") = Nothing Then
            strApproval = Request.QueryString("Approval")
            If Not strApproval = "" Then
                Grd.Enabled = False
                GrdApproval.Enabled = False
                btnAdd.Visible = False
                btnCancel.Visible = False
                btnDeleteExpense.Visible = False
                btnSaveMore.Visible = False
                btnSubmited.Visible = False
                btnUpdateExpense.Visible = False
                Grd.Columns(8).Visible = False

                ddEmployee.Enabled = False
                txtDescriptionExpense.Enabled = False
                txtExpenseDate.Enabled = False
                ddReimbursementCurrency.Enabled = False
            End If
        End If


        ' Runs last, so its status-based locks override the visibility set earlier by VerifyData
        ' and by the approval block above.
        CheckExpenseStatus()

    End Sub

    ''' <summary>
    ''' Reloads the sheet from the store by strAccountExpenseId instead of reusing
    ''' objAccountExpense, then locks the form for two status ids. Its comparisons use the ids
    ''' VerifyData labels submitted and approved. In the submitted case btnSubmited stays visible so
    ''' the sheet can be unsubmitted; in the approved case it is hidden too. Nothing happens while
    ''' no sheet id has been resolved.
    ''' </summary>
    Public Sub CheckExpenseStatus()

        Dim objCurrentExpense As New TTS.AccountExpense
        Dim objCurrentExpenses As New AccountExpenses

        If Not strAccountExpenseId = "" Then

            objCurrentExpense = objCurrentExpenses.GetById(strAccountExpenseId)

            If objCurrentExpense.StatusId.ToString() = "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5" Then
                Grd.Enabled = False
                GrdApproval.Enabled = False
                btnAdd.Visible = False
                btnCancel.Visible = False
                btnDeleteExpense.Visible = False
                btnSaveMore.Visible = False
                btnUpdateExpense.Visible = False
                Grd.Columns(8).Visible = False
                ddEmployee.Enabled = False
                txtDescriptionExpense.Enabled = False
                txtExpenseDate.Enabled = False
                ddReimbursementCurrency.Enabled = False

            End If
            If objCurrentExpense.StatusId.ToString() = "0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36" Then
                Grd.Enabled = False
                GrdApproval.Enabled = False
                btnAdd.Visible = False
                btnCancel.Visible = False
                btnDeleteExpense.Visible = False
                btnSaveMore.Visible = False
                btnSubmited.Visible = False
                btnUpdateExpense.Visible = False
                Grd.Columns(8).Visible = False
                ddEmployee.Enabled = False
                txtDescriptionExpense.Enabled = False
                txtExpenseDate.Enabled = False
                ddReimbursementCurrency.Enabled = False


            End If

        End If
    End Sub

    ''' <summary>
    ''' Loads the sheet and sets button visibility from its status. The first branch uses the
    ''' query-string id and stops the response when the sheet's AccountId differs from the session
    ''' account. The second branch is used on postbacks of a sheet created on this page: the query
    ''' string has no id, but SaveValuesAccountExpesne has stored one in ViewState.
    ''' </summary>
    Private Sub VerifyData()
        If Not strAccountExpenseId = Nothing Then
            objAccountExpense = objAccountExpenses.GetById(strAccountExpenseId)
            ' The session AccountId is parsed into a Guid for comparison. On a mismatch the
            ' request ends here, before any control is changed.
            If objAccountExpense.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
                Response.Write("You are not authorized to view this page.")
                Response.End()
            End If

            btnUpdateExpense.Visible = True
            btnDeleteExpense.Visible = True
            ' JavaScriptStringEncode escapes the description for use inside a JavaScript string
            ' literal. When confirm returns false, the click is cancelled and no postback is sent.
            btnDeleteExpense.Attributes("onclick") = "javascript:return confirm('Delete AccountExpenseDetail named " & HttpUtility.JavaScriptStringEncode(objAccountExpense.Description) & " ?')"
            ' Branch per status: draft allows full editing. Submitted offers only "UnSubmit" and
            ' turns on the approval view. Approved hides every action. Rejected allows editing
            ' again while still showing the approval history.
            If objAccountExpense.StatusId.ToString() = "35dcbd01-8b93-4cfa-9039-8d38370c869a" Then  'check draft
                btnSubmited.Visible = True
                btnAdd.Visible = True
                btnCancel.Visible = True
                imgDelete.Visible = True
                imgSave.Visible = True
                imgupdate.Visible = True
                btnUpdateExpense.Visible = True
                btnDeleteExpense.Visible = True
                btnSubmited.Text = "Submit Expense Sheet"
                btnSubmited.ToolTip = "Submit Expense Sheet"
            ElseIf objAccountExpense.StatusId.ToString() = "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5" Then 'check submit
                btnSubmited.Visible = True
                btnAdd.Visible = False
                btnCancel.Visible = False
                imgDelete.Visible = False
                imgSave.Visible = False
                imgupdate.Visible = False
                btnUpdateExpense.Visible = False
                btnDeleteExpense.Visible = False
                btnSubmited.Text = "UnSubmit Expense Sheet"
                btnSubmited.ToolTip = "UnSubmit Expense Sheet"
                bApprovalDetail = True
            ElseIf objAccountExpense.StatusId.ToString() = "0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36" Then 'check  Approved
                btnSubmited.Visible = False
                btnAdd.Visible = False
                btnCancel.Visible = False
                imgDelete.Visible = False
                imgSave.Visible = False
                imgupdate.Visible = False
                btnUpdateExpense.Visible = False
                btnDeleteExpense.Visible = False
                bApprovalDetail = True

            ElseIf objAccountExpense.StatusId.ToString() = "8acad98c-b189-40fc-9448-625495d14b75" Then 'check   Rejected
                btnSubmited.Visible = True
                btnAdd.Visible = True
                btnCancel.Visible = True
                imgDelete.Visible = True
                imgSave.Visible = True
                imgupdate.Visible = True
                btnUpdateExpense.Visible = True
                btnDeleteExpense.Visible = True
                btnSubmited.Text = "Submit Expense Sheet"
                btnSubmited.ToolTip = "Submit Expense Sheet"
                bApprovalDetail = True

            End If


        Else
            ' Reached when the page was opened without an id. After the first save of a new sheet,
            ' ViewState("AccountExpenseId") holds the saved id and is copied back into
            ' strAccountExpenseId for the rest of the request.
            If Not ViewState("AccountExpenseId") = Nothing Then
                strAccountExpenseId = CStr(ViewState("AccountExpenseId"))
                objAccountExpense = objAccountExpenses.GetById(strAccountExpenseId)
                btnUpdateExpense.Visible = True
                btnDeleteExpense.Visible = True
                ' Printing becomes available as soon as the new sheet has been saved.
                btnPrint.Visible = True
                btnDeleteExpense.Attributes("onclick") = "javascript:return confirm('Delete AccountExpenseDetail named " & HttpUtility.JavaScriptStringEncode(objAccountExpense.Description) & " ?')"

                ' In this branch draft and rejected share the editable layout.
                If objAccountExpense.StatusId.ToString() = "35dcbd01-8b93-4cfa-9039-8d38370c869a" Or _
                    objAccountExpense.StatusId.ToString() = "8acad98c-b189-40fc-9448-625495d14b75" Then  'check draft , and rejected
                    btnSubmited.Visible = True
                    btnAdd.Visible = True
                    btnCancel.Visible = True
                    imgDelete.Visible = True
                    imgSave.Visible = True
                    imgupdate.Visible = True
                    btnUpdateExpense.Visible = True
                    btnDeleteExpense.Visible = True
                    btnSubmited.Text = "Submit Expense Sheet"
                    btnSubmited.ToolTip = "Submit Expense Sheet"
                ElseIf objAccountExpense.StatusId.ToString() = "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5" Then 'check submit
                    btnSubmited.Visible = True
                    btnAdd.Visible = False
                    btnCancel.Visible = False
                    imgDelete.Visible = False
                    imgSave.Visible = False
                    imgupdate.Visible = False
                    btnUpdateExpense.Visible = False
                    btnDeleteExpense.Visible = False
                    btnSubmited.Text = "UnSubmit Expense Sheet"
                    btnSubmited.ToolTip = "UnSubmit Expense Sheet"
                    bApprovalDetail = True
                ElseIf objAccountExpense.StatusId.ToString() = "0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36" Then 'check  Approved
                    btnSubmited.Visible = False
                    btnAdd.Visible = False
                    btnCancel.Visible = False
                    imgDelete.Visible = False
                    imgSave.Visible = False
                    imgupdate.Visible = False
                    btnUpdateExpense.Visible = False
                    btnDeleteExpense.Visible = False
                    bApprovalDetail = True

                    bApprovalDetail = True
                ElseIf objAccountExpense.StatusId.ToString() = "8acad98c-b189-40fc-9448-625495d14b75" Then 'check   Rejected
                    btnSubmited.Visible = True
                    btnAdd.Visible = True
                    btnCancel.Visible = True
                    imgDelete.Visible = True
                    imgSave.Visible = True
                    imgupdate.Visible = True
                    btnUpdateExpense.Visible = True
                    btnDeleteExpense.Visible = True
                    btnSubmited.Text = "Submit Expense Sheet"
                    btnSubmited.ToolTip = "Submit Expense Sheet"
                    bApprovalDetail = True

                End If

            End If
        End If
    End Sub


    ''' <summary>
    ''' Writes the sheet description into the headers of four page controls, followed by " - " and a
    ''' fixed caption. With an empty description only the caption is shown, so "Trip" gives "Trip -
    ''' My Expense Entry Detail" and "" gives "My Expense Entry Detail".
    ''' </summary>
    Private Sub LoadTag()

        Dim tagStartTags As StartTags = CType(Me.Page.FindControl("tagStartTags"), StartTags)
        tagStartTags.SetFilePrivileges()
        Dim tagHeader As HeaderTag = CType(Me.Page.FindControl("tagHeader"), HeaderTag)
        tagHeader.strHeader = objAccountExpense.Description & IIf(objAccountExpense.Description.Length = 0, "", " - ") & "My Expense Entry"

        Dim tagFormA As FormTagA = CType(Me.Page.FindControl("tagFormA"), FormTagA)
        tagFormA.strHeader = objAccountExpense.Description & IIf(objAccountExpense.Description.Length = 0, "", " - ") & "My Expense Entry Detail"

        Dim tagFormA1 As FormTagA = CType(Me.Page.FindControl("FormTagA1"), FormTagA)
        tagFormA1.strHeader = objAccountExpense.Description & IIf(objAccountExpense.Description.Length = 0, "", " - ") & "My Expense Entry"

        Dim tagFormC As FormTagC = CType(Me.Page.FindControl("tagFormC"), FormTagC)
        tagFormC.strHeader = objAccountExpense.Description & IIf(objAccountExpense.Description.Length = 0, "", " - ") & "My Expense Entry Detail"
    End Sub

    ''' <summary>
    ''' Binds GrdApproval with the approval rows stored for this sheet and account. The approver
    ''' name is first name, middle initial and last name. ISNULL turns a missing middle initial into
    ''' '', because in SQL Server a null inside + concatenation would make the whole name null.
    ''' ApprovedOn uses the same 12-character style 107 text as the main grid.
    ''' </summary>
    Private Sub DataGridApproval()
        Dim arrFieldApproval() As String = {"tblAccountExpenseDetailApproval.AccountExpenseDetailApprovalId", "(tblEmployee.FirstName + ' ' + ISNULL(tblEmployee.MiddleInitial, '')+ ' ' + tblEmployee.LastName) as ApprovedByName", _
                               "LEFT(CONVERT(VARCHAR,tblAccountExpenseDetailApproval.ApprovedOn, 107), 12) as ApprovedOn", "tblStatus.Name as StatusName", "tblAccountExpenseDetailApproval.Comments", "tblProject.ProjectName as ProjectName"}
        Dim arrJoinApproval() As String = {" LEFT OUTER JOIN tblEmployee on tblAccountExpenseDetailApproval.ApprovedById = tblEmployee.EmployeeId", " LEFT OUTER JOIN tblStatus on tblAccountExpenseDetailApproval.StatusId = tblStatus.StatusId" _
                                  , " LEFT OUTER JOIN tblProject on tblAccountExpenseDetailApproval.ProjectId = tblProject.ProjectId"}

        Dim objApprovals As New AccountExpenseDetailApprovals
        Dim dt As New DataTable

        Try
            dt = objApprovals.GetAccountExpenseDetailApprovalDataTable(True, "", "", "", #1/1/1900#, "", "", "", Session("ses_objEmployee").AccountId.ToString(), strAccountExpenseId, Nothing, "", "", "", "", "", "", "", "", arrFieldApproval, arrJoinApproval, True, False)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        GrdApproval.DataSource = dt
        GrdApproval.DataBind()
    End Sub


    ''' <summary>
    ''' Fills the sheet-status list from TTS.Utilities.GetStatus, filtered by a fixed id. The status
    ''' that VerifyData's comment calls draft is then preselected, so a new sheet starts in that
    ''' status.
    ''' </summary>
    Private Sub FillExpenseSheetStatusRadioList()
        Dim objStatus As New TTS.Status
        Dim arlist As New ArrayList

        Try
            arlist = TTS.Utilities.GetStatus("", True, False, "3f14fbfe-3c8d-4ee1-8edb-f2397adf9aff")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ddExpenseSheetStatus.DataSource = arlist
        ddExpenseSheetStatus.DataValueField = "StatusId"
        ddExpenseSheetStatus.DataTextField = "Name"
        ddExpenseSheetStatus.SelectedIndex = 0
        ddExpenseSheetStatus.DataBind()
        ' For an existing sheet, SetValueAccountExpesne later replaces this selection with the
        ' sheet's own status.
        SetValuesExpenseSheetStatus("35dcbd01-8b93-4cfa-9039-8d38370c869a") ' Set radio button
    End Sub

    ''' <summary>
    ''' Selects the first item whose value equals the given id text, then stops. If nothing matches,
    ''' the previous selection remains.
    ''' </summary>
    Private Sub SetValuesExpenseSheetStatus(ByVal strExpenseSheetStatusId As String)
        Dim i As Integer = 0
        For i = 0 To ddExpenseSheetStatus.Items.Count - 1
            If strExpenseSheetStatusId = ddExpenseSheetStatus.Items(i).Value Then
                ddExpenseSheetStatus.SelectedIndex = i
                ddExpenseSheetStatus.DataBind()
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Binds the employee list for the session account. The pattern below recurs in every lookup
    ''' loader: with no row selected (ViewState("IDExpr") is Nothing) a fixed id is passed as a
    ''' filter. While a row is being edited, an empty string is passed in that position instead, so
    ''' the list is loaded without that filter.
    ''' </summary>
    Private Sub EmployeeDropDown()
        Dim objEmployee As New Employees
        Dim arLevel As New ArrayList
        Try
            arLevel = objEmployee.GetEmployees(True, "", "", "", "", "", "", "", "", "", IIf(Me.ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString(), _
                                               0, "", "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", 0D, "", 0D, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, _
                                               "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ddEmployee.DataSource = arLevel
        ddEmployee.DataValueField = "EmployeeId"
        ddEmployee.DataTextField = "FullName"
        ' The selected value is set before DataBind. ASP.NET list controls apply it once the items
        ' are bound. An existing selection is kept, and the first bind falls back to the logged-in
        ' employee.
        ddEmployee.SelectedValue = IIf(ddEmployee.SelectedValue = "", Session("ses_objEmployee").EmployeeId.ToString, ddEmployee.SelectedValue)
        ddEmployee.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the sheet's employee, only for a saved sheet. Matching compares Guid.ToString()
    ''' text, which is lowercase and hyphenated, with the item values, so those values must use the
    ''' same form. With no match the selection is unchanged.
    ''' </summary>
    Private Sub SetEmployeeDropdown()
        If Not objAccountExpense.AccountExpenseId = Nothing Then
            Dim i As Integer = 0
            For i = 0 To ddEmployee.Items.Count - 1
                If objAccountExpense.EmployeeId.ToString = ddEmployee.Items(i).Value Then
                    ddEmployee.SelectedValue = ddEmployee.Items(i).Value
                    ddEmployee.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same matching as SetEmployeeDropdown, applied to the sheet's ReimbursementCurrencyId in
    ''' ddReimbursementCurrency.
    ''' </summary>
    Private Sub SetReimbursementCurrencyDropdown()
        If Not objAccountExpense.AccountExpenseId = Nothing Then
            Dim i As Integer = 0
            For i = 0 To ddReimbursementCurrency.Items.Count - 1
                If objAccountExpense.ReimbursementCurrencyId.ToString = ddReimbursementCurrency.Items(i).Value Then
                    ddReimbursementCurrency.SelectedIndex = i
                    ddReimbursementCurrency.DataBind()

                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Binds the currencies returned as exchange-rate rows for the account, with CurrencyId as
    ''' value and Symbol as text. The inner join drops rate rows whose currency is missing.
    ''' CurrencyDropDown runs the identical query for the line-item currency.
    ''' </summary>
    Private Sub ReimbursementCurrencyDropDown()
        Dim arrJoin() As String
        Dim arrJoin1() As String
        ' In spite of its name, arrJoin carries the selected columns; arrJoin1 carries the join
        ' clause.
        arrJoin = {"tblCurrencyExchangeRate.CurrencyId", "tblCurrency.Symbol"}
        arrJoin1 = {" inner join tblCurrency on tblCurrencyExchangeRate.CurrencyId = tblCurrency.CurrencyId "}
        Dim dt As New DataTable
        Dim objCurrencyExchangeRates As New CurrencyExchangeRates
        Try
            dt = objCurrencyExchangeRates.GetCurrencyExchangeRateDataTable(True, _
                                                                            "", _
                                                                            Nothing, _
                                                                            "", _
                                                                            Nothing, _
                                                                            #1/1/1900#, _
                                                                            #1/1/1900#, _
                                                                            Session("ses_objEmployee").Account.CurrencyId.ToString(), _
                                                                            IIf(Me.ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), _
                                                                            #1/1/1900#, _
                                                                            #1/1/1900#, _
                                                                            "", _
                                                                            #1/1/1900#, _
                                                                            "", _
                                                                            Session("ses_objEmployee").AccountId.ToString(), _
                                                                            "", _
                                                                            "", _
                                                                            "", _
                                                                            "", _
                                                                            arrJoin, _
                                                                            arrJoin1)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddReimbursementCurrency.DataSource = dt
        ddReimbursementCurrency.DataValueField = "CurrencyId"
        ddReimbursementCurrency.DataTextField = "Symbol"
        ddReimbursementCurrency.DataBind()
    End Sub

    ''' <summary>
    ''' Binds radStatus with the statuses from TTS.Utilities.GetStatus and preselects the first one.
    ''' ClearValue later moves the selection to the second item.
    ''' </summary>
    Private Sub FillStatusRadioList()
        Dim objStatus As New TTS.Status
        Dim arlist As New ArrayList

        Try
            arlist = TTS.Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        radStatus.DataSource = arlist
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub

    ''' <summary>
    ''' Same first-match selection as SetValuesExpenseSheetStatus, but without a DataBind after
    ''' selecting.
    ''' </summary>
    Private Sub SetValuesStatus(ByVal strStatusId As String)
        Dim i As Integer = 0
        For i = 0 To radStatus.Items.Count - 1
            If strStatusId = radStatus.Items(i).Value Then
                radStatus.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' A "&lt;None&gt;" entry with ClientId Guid.Empty is inserted at index 0. Choosing it makes
    ''' DropDownValue return Guid.Empty for the client.
    ''' </summary>
    Private Sub ClientDropDown()
        Dim objClient As New TTS.Client
        Dim objClients As New Clients
        Dim arlist As New ArrayList

        Try
            arlist = objClients.GetClients(True, "", Nothing, "", "", "", "", "", "", "", "", "", "", "", "", Nothing, "", "", IIf(Me.ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        objClient.ClientName = "<None>"
        objClient.ClientId = Guid.Empty
        arlist.Insert(0, objClient)

        ddClient.DataSource = arlist
        ddClient.DataValueField = "ClientId"
        ddClient.DataTextField = "ClientName"
        ddClient.DataBind()

    End Sub


    Private Sub SetClientDropdown()
        If Not objAccountExpenseDetail.AccountExpenseDetailId = Nothing Then
            Dim i As Integer = 0
            For i = 0 To ddClient.Items.Count - 1
                If objAccountExpenseDetail.ClientId.ToString = ddClient.Items(i).Value Then
                    ddClient.SelectedIndex = i
                    ddClient.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' strClientId.Length is compared with Nothing, which for an Integer means 0. An empty client
    ''' id therefore loads every project of the account, and any other value filters the projects by
    ''' that client.
    ''' </summary>
    Private Sub ProjectDropDown(Optional ByRef strClientId As String = "")
        Dim objProject As New Projects
        Dim arlist As New ArrayList

        Try
            If strClientId.Length = Nothing Then
                arlist = objProject.GetProjects(True, "", Nothing, "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", Nothing, Nothing, Nothing, "", "", IIf(Me.ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
            Else
                arlist = objProject.GetProjects(True, "", Nothing, "", strClientId, "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", Nothing, Nothing, Nothing, "", "", IIf(Me.ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
            End If

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ddProject.DataSource = arlist
        ddProject.DataValueField = "ProjectId"
        ddProject.DataTextField = "ProjectName"
        ddProject.DataBind()
    End Sub

    Private Sub SetProjectDropdown()
        If Not objAccountExpenseDetail.AccountExpenseDetailId = Nothing Then
            Dim i As Integer = 0
            For i = 0 To ddProject.Items.Count - 1
                If objAccountExpenseDetail.ProjectId.ToString = ddProject.Items(i).Value Then
                    ddProject.SelectedIndex = i
                    ddProject.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Tasks are queried only when a project id is given. Either way a "&lt;None&gt;" entry is
    ''' inserted at index 0, so an empty project gives a list holding just that entry.
    ''' </summary>
    Private Sub TaskDropDown(Optional ByRef strProjectId As String = "")
        Dim objTask As New TTS.Task
        Dim objTasks As New Tasks
        Dim arlist As New ArrayList

        Try
            If strProjectId.Length > 0 Then
                arlist = objTasks.GetTasks(True, "", Nothing, strProjectId, "", "", "", "", "", "", Nothing, Nothing, #1/1/1900#, #1/1/1900#, "", "", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "", "", Nothing, "", Nothing, #1/1/1900#, #1/1/1900#, IIf(Me.ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", "", "", "", "", "", "", "", "", "", "")
            End If
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        objTask.TaskName = "<None>"
        objTask.TaskId = Nothing
        arlist.Insert(0, objTask)

        ddTask.DataSource = arlist
        ddTask.DataValueField = "TaskId"
        ddTask.DataTextField = "TaskName"
        ddTask.DataBind()
    End Sub

    Private Sub SetTaskDropdown()
        If Not objAccountExpenseDetail.AccountExpenseDetailId = Nothing Then
            Dim i As Integer = 0
            For i = 0 To ddTask.Items.Count - 1
                If objAccountExpenseDetail.TaskId.ToString = ddTask.Items(i).Value Then
                    ddTask.SelectedIndex = i
                    ddTask.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' No "&lt;None&gt;" entry is added here. Whenever the list has items, one of them is selected,
    ''' which GetExpeseValue relies on when it reads SelectedItem.
    ''' </summary>
    Private Sub ExpenseDropDown()
        Dim objExpense As New Expenses
        Dim arlist As New ArrayList

        Try
            arlist = objExpense.GetExpenses(True, "", Nothing, "", "", Nothing, Nothing, Nothing, IIf(Me.ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ddExpense.DataSource = arlist
        ddExpense.DataValueField = "ExpenseId"
        ddExpense.DataTextField = "Name"
        ddExpense.DataBind()
    End Sub

    Private Sub SetExpenseDropdown()
        If Not objAccountExpenseDetail.AccountExpenseDetailId = Nothing Then
            Dim i As Integer = 0
            For i = 0 To ddExpense.Items.Count - 1
                If objAccountExpenseDetail.ExpenseId.ToString = ddExpense.Items(i).Value Then
                    ddExpense.SelectedIndex = i
                    ddExpense.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub PaymentMethodDropDown()
        Dim objPaymentMethod As New PaymentMethods
        Dim arlist As New ArrayList

        Try
            arlist = objPaymentMethod.GetPaymentMethods(True, "", Nothing, "", IIf(Me.ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ddPaymentMethod.DataSource = arlist
        ddPaymentMethod.DataValueField = "PaymentMethodId"
        ddPaymentMethod.DataTextField = "Name"
        ddPaymentMethod.DataBind()
    End Sub

    Private Sub SetPaymentMethodDropdown()
        If Not objAccountExpenseDetail.AccountExpenseDetailId = Nothing Then
            Dim i As Integer = 0
            For i = 0 To ddPaymentMethod.Items.Count - 1
                If objAccountExpenseDetail.PaymentMethodId.ToString = ddPaymentMethod.Items(i).Value Then
                    ddPaymentMethod.SelectedIndex = i
                    ddPaymentMethod.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same query as ReimbursementCurrencyDropDown, bound to the line-item currency list that
    ''' ClearValue and CalcReimbursementAmount read.
    ''' </summary>
    Private Sub CurrencyDropDown()
        Dim arrJoin() As String
        Dim arrJoin1() As String
        arrJoin = {"tblCurrencyExchangeRate.CurrencyId", "tblCurrency.Symbol"}
        arrJoin1 = {" inner join tblCurrency on tblCurrencyExchangeRate.CurrencyId = tblCurrency.CurrencyId "}
        Dim dt As New DataTable
        Dim objCurrencyExchangeRates As New CurrencyExchangeRates
        Try
            dt = objCurrencyExchangeRates.GetCurrencyExchangeRateDataTable(True, _
                                                                            "", _
                                                                            Nothing, _
                                                                            "", _
                                                                            Nothing, _
                                                                            #1/1/1900#, _
                                                                            #1/1/1900#, _
                                                                            Session("ses_objEmployee").Account.CurrencyId.ToString(), _
                                                                            IIf(Me.ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), _
                                                                            #1/1/1900#, _
                                                                            #1/1/1900#, _
                                                                            "", _
                                                                            #1/1/1900#, _
                                                                            "", _
                                                                            Session("ses_objEmployee").AccountId.ToString(), _
                                                                            "", _
                                                                            "", _
                                                                            "", _
                                                                            "", _
                                                                            arrJoin, _
                                                                            arrJoin1)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddCurrency.DataSource = dt
        ddCurrency.DataValueField = "CurrencyId"
        ddCurrency.DataTextField = "Symbol"
        ddCurrency.DataBind()
    End Sub

    Private Sub SetCurrencyDropdown()
        If Not objAccountExpenseDetail.AccountExpenseDetailId = Nothing Then
            Dim i As Integer = 0
            For i = 0 To ddCurrency.Items.Count - 1
                If objAccountExpenseDetail.CurrencyId.ToString = ddCurrency.Items(i).Value Then
                    ddCurrency.SelectedIndex = i
                    ddCurrency.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Tax zones matter only while ViewState("Formula") is set. ClearValue, SetValue and GetValuse
    ''' touch ddTaxZone only in that case.
    ''' </summary>
    Private Sub TaxZoneDropDown()
        Dim objTaxZone As New TaxZones
        Dim arlist As New ArrayList

        Try
            arlist = objTaxZone.GetTaxZones(True, "", "", IIf(Me.ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ddTaxZone.DataSource = arlist
        ddTaxZone.DataValueField = "TaxZoneId"
        ddTaxZone.DataTextField = "Name"
        ddTaxZone.DataBind()
    End Sub

    Private Sub SetTaxZoneDropdown()
        If Not objAccountExpenseDetail.AccountExpenseDetailId = Nothing Then
            Dim i As Integer = 0
            For i = 0 To ddTaxZone.Items.Count - 1
                If objAccountExpenseDetail.TaxZoneId.ToString = ddTaxZone.Items(i).Value Then
                    ddTaxZone.SelectedIndex = i
                    ddTaxZone.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Loads the sheet's detail rows into dt and binds Grd in the order the query returns. Unlike
    ''' BindGrid, no stored sort is applied. The ViewState fallback lets a sheet created on this
    ''' page list its rows on later postbacks.
    ''' </summary>
    Private Sub DataGrid()

        Try
            If Not ViewState("AccountExpenseId") = Nothing And strAccountExpenseId = Nothing Then
                strAccountExpenseId = CStr(ViewState("AccountExpenseId"))
            End If

            If Not strAccountExpenseId = Nothing Then
                dt = objAccountExpenseDetails.GetAccountExpenseDetailDataTable(True, "", strAccountExpenseId, "", "", "", "", "", #1/1/1900#, Nothing, "", "", Nothing, "", Nothing, Nothing, "", Nothing, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), Nothing, "", "", "", "", "", "", "", "", "", "", strField, strJoin)
            End If

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Grd.DataSource = dt
        Grd.DataBind()

        ' An empty table, from a sheet with no lines or no sheet id at all, switches on the "no
        ' records" message below the grid.
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>" & "(No Expense Entry Detail found)"
        Else
            lblNoRecordMessage.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Page changes rebind through BindGrid, which keeps the stored sort but drops any search
    ''' filter, so the search box is cleared to match. ClearValue also clears Grd.SelectedIndex and
    ''' ViewState("IDExpr"), so no edit targets a row from the previous page.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex() ' Set the new Page index
        Grd.DataSource = BindGrid() ' Bind again
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' The chosen row's key goes into ViewState("IDExpr") first. The lookup loaders test that
    ''' value, so they load without the fixed-id filter before SetValue selects the row's stored
    ''' client, project, task and other values.
    ''' </summary>
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString()
        ClientDropDown()
        ProjectDropDown()
        TaskDropDown()
        ExpenseDropDown()
        PaymentMethodDropDown()
        CurrencyDropDown()
        TaxZoneDropDown()
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString())
        upAddIn.Visible = True
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' The direction toggles only when the same column is clicked again, and a new column always
    ''' starts ascending. Clicking Amount gives " ASC", clicking Amount again gives " DESC", and
    ''' then clicking ProjectName gives " ASC". The leading space lets the value be appended
    ''' straight after the column name.
    ''' </summary>
    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting
        If ViewState("sortExpr") = e.SortExpression Then
            If ViewState("sortExprType") IsNot Nothing Then
                If ViewState("sortExprType") = " DESC" Then
                    ViewState("sortExprType") = " ASC"
                ElseIf ViewState("sortExprType") = " ASC" Then
                    ViewState("sortExprType") = " DESC"
                End If
            End If
        Else
            ViewState("sortExprType") = " ASC"
        End If

        ViewState("sortExpr") = e.SortExpression
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Reloads the rows from the store on every call instead of reusing dt from an earlier request.
    ''' The stored sort, such as "ProjectName DESC", is applied only if a column has ever been
    ''' sorted; otherwise the table's default view is returned.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim bindData As New DataView 'To bind data to grid
        Try
            If Not ViewState("AccountExpenseId") = Nothing And strAccountExpenseId = Nothing Then
                strAccountExpenseId = CStr(ViewState("AccountExpenseId"))
            End If
            If Not strAccountExpenseId = Nothing Then
                dt = objAccountExpenseDetails.GetAccountExpenseDetailDataTable(True, "", strAccountExpenseId, "", "", "", "", "", #1/1/1900#, Nothing, "", "", Nothing, "", Nothing, Nothing, "", Nothing, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), Nothing, "", "", "", "", "", "", "", "", "", "", strField, strJoin)
            End If
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        If ViewState("sortExpr") IsNot Nothing Then
            bindData = New DataView()
            bindData.Table = dt
            bindData.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            bindData = dt.DefaultView
        End If
        Return bindData
    End Function

    ''' <summary>
    ''' Builds a DataView filtered by the search text across the displayed text columns, plus an
    ''' exact match on the numeric ID column. The stored sort is not applied here.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim bindData As New DataView 'To bind data to grid
        Try
            If Not ViewState("AccountExpenseId") = Nothing And strAccountExpenseId = Nothing Then
                strAccountExpenseId = CStr(ViewState("AccountExpenseId"))
            End If
            If Not strAccountExpenseId = Nothing Then
                dt = objAccountExpenseDetails.GetAccountExpenseDetailDataTable(True, "", strAccountExpenseId, "", "", "", "", "", #1/1/1900#, Nothing, "", "", Nothing, "", Nothing, Nothing, "", Nothing, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), Nothing, "", "", "", "", "", "", "", "", "", "", strField, strJoin)
            End If
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        bindData = New DataView()
        bindData.Table = dt
        bindData.Sort = String.Empty
        Dim strNumber As String = strSearch 'To filter Id field from grid
        Dim pattern As New System.Text.RegularExpressions.Regex("[^0-9]") 'To filter only the numbers from the string received.
        ' Only the digits of the search text are kept for the ID match. "#12" gives "12" and so
        ' "ID in (12)". "taxi" leaves "", TryParse fails, and iNumber stays 0, giving "ID in (0)".
        strNumber = pattern.Replace(strNumber, String.Empty) 'To get only the numbers from the string received.
        Dim iNumber As Integer = 0
        Integer.TryParse(strNumber, iNumber) 'To convert the string into integer
        'Finally filter the datview for the specified string value received from the search box.
        strSearch = Regex.Replace(strSearch.Replace("'", "''"), "[\[\]\*%]", "[$0]")
        ' The filter matches the formatted text forms built in strField: the style-107 date, and
        ' the amount including its currency symbol. ExpenseName is not among the searched columns.
        bindData.RowFilter = "ExpenseEntryDate LIKE '%" & strSearch & "%' Or ProjectName LIKE '%" & strSearch & "%' Or " & _
                                   " Description LIKE '%" & strSearch & "%' Or Amount LIKE '%" & strSearch & "%' Or " & _
                                   " StatusName LIKE '%" & strSearch & "%' Or ID in (" & iNumber & ")"

        Return bindData
    End Function



    ''' <summary>
    ''' Resets the edit panel to new-entry defaults. The date is today, Reimburse is checked, the
    ''' currency is the account's own, Billable is off and status is the second item. The tax and
    ''' quantity boxes are cleared only when the current expense uses them. Clearing
    ''' ViewState("IDExpr") and Grd.SelectedIndex makes later saves insert instead of update, which
    ''' is why the Save buttons are shown.
    ''' </summary>
    Private Sub ClearValue()
        ddClient.SelectedIndex = -1
        ddProject.SelectedIndex = -1
        ddTask.SelectedIndex = -1
        ddExpense.SelectedIndex = -1
        txtDescription.Text = ""
        txtExpenseEntryDate.Text = Now.ToShortDateString
        chkReimburse.Checked = True
        ddPaymentMethod.SelectedIndex = -1
        ddCurrency.SelectedValue = Session("ses_objEmployee").Account.CurrencyId.ToString()
        txtAmount.Text = ""
        If Not ViewState("Formula") Is Nothing Then
            ddTaxZone.SelectedIndex = -1
            txtTaxAmount.Text = ""
            txtNetAmount.Text = ""
        End If


        If Not ViewState("IsShowQuantity") Is Nothing Then
            If CBool(ViewState("IsShowQuantity")) Then
                txtQuantity.Text = ""
            End If
        End If


        chkBillable.Checked = False
        txtID.Text = ""
        ' Index 1 is the second status item, not the first one that FillStatusRadioList selects.
        radStatus.SelectedIndex = 1
        Grd.SelectedIndex = -1
        ViewState("IDExpr") = Nothing

        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
    End Sub

    ''' <summary>
    ''' Copies the loaded sheet into the header inputs. The dropdown setters run after the lists
    ''' have been bound by Page_Load.
    ''' </summary>
    Private Sub SetValueAccountExpesne()
        SetEmployeeDropdown()
        txtDescriptionExpense.Text = objAccountExpense.Description.ToString
        ' #1/1/1900# is the "no date" value: GetValuseAccountExpesne stores it for a blank box,
        ' and here it is shown as blank again.
        txtExpenseDate.Text = IIf(objAccountExpense.ExpenseDate = #1/1/1900#, "", objAccountExpense.ExpenseDate.ToShortDateString)
        SetReimbursementCurrencyDropdown()
        ' A zero total is shown as an empty box rather than "0".
        txtTotalReimbursement.Text = IIf(objAccountExpense.TotalReimbursement = 0, "", objAccountExpense.TotalReimbursement)
        SetValuesExpenseSheetStatus(objAccountExpense.StatusId.ToString)
    End Sub


    ''' <summary>
    ''' Loads one detail row by id and pushes its values into the edit panel. Tax and quantity
    ''' fields are filled only when ViewState says the current expense uses them. Save is then
    ''' hidden and Update/Delete shown, matching the state setButton produces while
    ''' ViewState("IDExpr") is set.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        Try
            objAccountExpenseDetail = objAccountExpenseDetails.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        SetClientDropdown()
        SetProjectDropdown()
        SetTaskDropdown()
        SetExpenseDropdown()
        txtDescription.Text = objAccountExpenseDetail.Description.ToString
        ' The #1/1/1900# date and zero amounts are shown as blank, the same convention the header
        ' fields use.
        txtExpenseEntryDate.Text = IIf(objAccountExpenseDetail.ExpenseEntryDate = #1/1/1900#, "", objAccountExpenseDetail.ExpenseEntryDate.ToShortDateString)
        chkReimburse.Checked = objAccountExpenseDetail.Reimburse
        SetPaymentMethodDropdown()
        SetCurrencyDropdown()
        txtAmount.Text = IIf(objAccountExpenseDetail.Amount = 0, "", objAccountExpenseDetail.Amount)
        If Not ViewState("Formula") Is Nothing Then
            SetTaxZoneDropdown()
            txtTaxAmount.Text = IIf(objAccountExpenseDetail.TaxAmount = 0, "", objAccountExpenseDetail.TaxAmount)
            txtNetAmount.Text = IIf(objAccountExpenseDetail.NetAmount = 0, "", objAccountExpenseDetail.NetAmount)

        End If

        If Not ViewState("IsShowQuantity") Is Nothing Then
            If CBool(ViewState("IsShowQuantity")) Then
                txtQuantity.Text = objAccountExpenseDetail.Quantity.ToString
            End If
        End If

        chkBillable.Checked = objAccountExpenseDetail.Billable
        txtID.Text = IIf(objAccountExpenseDetail.Id = 0, "", objAccountExpenseDetail.Id)
        SetValuesStatus(objAccountExpenseDetail.StatusId.ToString)


        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete AccountExpenseDetail named " & HttpUtility.JavaScriptStringEncode(objAccountExpenseDetail.Description) & " ?')"
    End Sub

    ''' <summary>
    ''' An empty search box rebinds the full, sorted view. ClearValue afterwards drops any row
    ''' selection, because the rebinding may move rows.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString.Replace("'", "''") ' To get the search string
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If
        Grd.DataBind()
        ClearValue()
    End Sub

    ''' <summary>
    ''' The Approval query value tells which list the user came from.
    ''' </summary>
    Private Sub btnback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnback.Click
        Dim strApproval As String = ""
        strApproval = Request.QueryString("Approval")
        If Not strApproval = "" Then
            Response.Redirect("ExpenseApproval.aspx")
        Else
            Response.Redirect("AccountExpense.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Saves edits to the selected row. The row is reloaded by id, checked for a duplicate ID,
    ''' filled from the form, and saved. The sheet total is then recomputed from the store and the
    ''' sheet saved with it, and the panel is closed and the grid rebound.
    ''' </summary>
    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgupdate.Click
        If Not Me.ViewState("IDExpr") Is Nothing Then
            Try
                objAccountExpenseDetail = objAccountExpenseDetails.GetById(Me.ViewState("IDExpr").ToString())
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            ' The duplicate check applies only when the typed ID differs from the row's stored ID.
            ' VB's And evaluates both operands, so IDCheck is called even when the ID is
            ' unchanged, and CInt needs txtID to hold a number either way.
            If Not objAccountExpenseDetail.Id = CInt(txtID.Text) And _
                    objAccountExpenseDetails.IDCheck(CInt(txtID.Text.ToString()), Session("ses_objEmployee").AccountId.ToString(), objAccountExpenseDetail.AccountExpenseId.ToString()) Then
                LabID.Visible = True
                setButton()
            Else
                GetValuse(True)
                SaveValues(objAccountExpenseDetail)
                ' The total is read after the detail has been saved, so it already includes the
                ' edited amounts. The sheet is then saved with that total.
                objAccountExpense.TotalReimbursement = GetTotalAmount()
                txtTotalReimbursement.Text = objAccountExpense.TotalReimbursement
                SaveValuesAccountExpesne(objAccountExpense)
                ClearValue()
                ' VerifyData reapplies the status-based buttons after the save. DataGrid rebinds
                ' in query order.
                VerifyData()
                upAddIn.Visible = False
                DataGrid()
                Grd.Focus()

            End If
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ClearValue()
        upAddIn.Visible = False
    End Sub

    ''' <summary>
    ''' Opens the panel for a new line. ClearValue resets the form, IDCheck proposes the next ID,
    ''' and GetExpeseValue refreshes the tax and quantity flags for the default expense.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ClearValue()
        Dim intValue As Integer
        ' One is added to the value IDCheck returns for the account, so a returned 41 suggests ID
        ' 42.
        intValue = objAccountExpenseDetails.IDCheck(Session("ses_objEmployee").AccountId.ToString()) + 1
        txtID.Text = intValue.ToString

        GetExpeseValue()
        upAddIn.Visible = True

        ' objAccountExpenseDetail has not been loaded on this request, so its id is empty and the
        ' preferred currency is applied.
        If objAccountExpenseDetail.AccountExpenseDetailId = Nothing Then

            Dim i As Integer = 0
            For i = 0 To ddCurrency.Items.Count - 1
                ' Selects the currency item whose value equals the preference's CurrencySymbol
                ' text. If none does, the account-currency selection made by ClearValue stays.
                If objGeneralPreferences.CurrencySymbol.ToString = ddCurrency.Items(i).Value Then
                    ddCurrency.SelectedIndex = i

                    Exit For
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Deletion changes status only: SetStatusGUID sets the status id commented "Delete" and
    ''' returns the updated row, which is then saved. The sheet total is recomputed afterwards, so
    ''' the total reflects the remaining amounts.
    ''' </summary>
    Private Sub imgDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgDelete.Click
        If Not Me.ViewState("IDExpr") Is Nothing Then
            Try
                objAccountExpenseDetail = objAccountExpenseDetails.SetStatusGUID(Me.ViewState("IDExpr").ToString(), "30c0ecbb-ef4c-405f-96c1-e18f5be92439") ' Delete the ID Information
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            SaveValues(objAccountExpenseDetail)
            objAccountExpense.TotalReimbursement = GetTotalAmount()
            txtTotalReimbursement.Text = objAccountExpense.TotalReimbursement
            SaveValuesAccountExpesne(objAccountExpense)
            ClearValue()
            VerifyData()
            upAddIn.Visible = False
            DataGrid()
            setButton()
            Grd.Focus()
        End If

    End Sub


    ''' <summary>
    ''' Adds a new line. The sheet header is built and saved first, and its saved id lands in
    ''' ViewState("AccountExpenseId"). The typed ID is then checked against the sheet. If the check
    ''' finds a duplicate, only the LabID notice is shown and nothing more is saved.
    ''' </summary>
    Private Sub imgSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgSave.Click
        GetValuseAccountExpesne()
        SaveValuesAccountExpesne(objAccountExpense)
        If objAccountExpenseDetails.IDCheck(CInt(txtID.Text.ToString()), Session("ses_objEmployee").AccountId.ToString(), objAccountExpense.AccountExpenseId.ToString()) Then
            LabID.Visible = True
            setButton()

        Else
            ' GetValuse without bEdit, and with no row selected, takes its new-row path: status
            ' from radStatus plus creator and creation time.
            GetValuse()
            SaveValues(objAccountExpenseDetail)
            objAccountExpense.TotalReimbursement = GetTotalAmount()
            txtTotalReimbursement.Text = objAccountExpense.TotalReimbursement
            SaveValuesAccountExpesne(objAccountExpense)
            ClearValue()
            VerifyData()
            upAddIn.Visible = False
            DataGrid()
            setButton()
            Grd.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Same flow as imgSave_Click, but the panel stays open for another entry. Afterwards the next
    ''' ID is proposed and all lookups are rebound.
    ''' </summary>
    Private Sub btnSaveMore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveMore.Click
        Dim intValue As Integer
        GetValuseAccountExpesne()
        SaveValuesAccountExpesne(objAccountExpense)
        If objAccountExpenseDetails.IDCheck(CInt(txtID.Text.ToString()), Session("ses_objEmployee").AccountId.ToString(), objAccountExpense.AccountExpenseId.ToString()) Then
            LabID.Visible = True
            setButton()
        Else
            GetValuse()
            SaveValues(objAccountExpenseDetail)
            objAccountExpense.TotalReimbursement = GetTotalAmount()
            txtTotalReimbursement.Text = objAccountExpense.TotalReimbursement
            SaveValuesAccountExpesne(objAccountExpense)
            ClearValue()
            VerifyData()
            ' The next ID is proposed after the save, so the value IDCheck returns already counts
            ' the line just added.
            intValue = objAccountExpenseDetails.IDCheck(Session("ses_objEmployee").AccountId.ToString()) + 1
            txtID.Text = intValue.ToString
            DataGrid()
            setButton()
            ' ClearValue has cleared ViewState("IDExpr"), so the lookups are reloaded with the
            ' fixed-id filter that new entries use.
            ClientDropDown()
            ProjectDropDown()
            TaskDropDown()
            ExpenseDropDown()
            PaymentMethodDropDown()
            CurrencyDropDown()
            TaxZoneDropDown()
        End If

    End Sub

    ''' <summary>
    ''' Copies the form into objAccountExpenseDetail. With a selected row, it keeps that row's id,
    ''' applies a status change through SetStatusGUID (which replaces the object) and stamps
    ''' modifier and time. Without one, it sets the new row's status and creation fields. Later
    ''' fields overwrite whatever object results.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)
        If Not ViewState("IDExpr") Is Nothing Then
            objAccountExpenseDetail.AccountExpenseDetailId = New Guid(ViewState("IDExpr").ToString())
            If Not objAccountExpenseDetail.StatusId = New Guid(radStatus.SelectedItem.Value) Then
                objAccountExpenseDetail = objAccountExpenseDetails.SetStatusGUID(Me.ViewState("IDExpr").ToString(), radStatus.SelectedItem.Value)
            End If
            ' The server's local time is converted to the employee's time zone, looked up by the
            ' id stored in the session. FindSystemTimeZoneById throws for an id the server does
            ' not know.
            objAccountExpenseDetail.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objAccountExpenseDetail.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        Else
            objAccountExpenseDetail.StatusId = New Guid(radStatus.SelectedItem.Value)
            objAccountExpenseDetail.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objAccountExpenseDetail.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objAccountExpenseDetail.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End If

        objAccountExpenseDetail.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString())
        objAccountExpenseDetail.AccountExpenseId = objAccountExpense.AccountExpenseId
        objAccountExpenseDetail.ClientId = DropDownValue(ddClient)
        objAccountExpenseDetail.ProjectId = DropDownValue(ddProject)
        objAccountExpenseDetail.TaskId = DropDownValue(ddTask)
        objAccountExpenseDetail.ExpenseId = DropDownValue(ddExpense)
        objAccountExpenseDetail.Description = txtDescription.Text.ToString
        ' A blank date means now. Other text is converted implicitly by VB using the current
        ' culture's date format.
        objAccountExpenseDetail.ExpenseEntryDate = IIf(txtExpenseEntryDate.Text = "", Now(), txtExpenseEntryDate.Text)
        objAccountExpenseDetail.Reimburse = chkReimburse.Checked
        objAccountExpenseDetail.PaymentMethodId = DropDownValue(ddPaymentMethod)
        objAccountExpenseDetail.CurrencyId = DropDownValue(ddCurrency)
        ' A blank amount is stored as 0. Other text is converted implicitly to the property's type
        ' using the current culture.
        objAccountExpenseDetail.Amount = IIf(txtAmount.Text = "", 0, txtAmount.Text)
        ' Tax zone, tax and net amount are taken only when the expense has a formula. Otherwise
        ' they keep the values the object already holds.
        If Not ViewState("Formula") Is Nothing Then
            objAccountExpenseDetail.TaxZoneId = DropDownValue(ddTaxZone)
            objAccountExpenseDetail.TaxAmount = IIf(txtTaxAmount.Text = "", 0, txtTaxAmount.Text)
            objAccountExpenseDetail.NetAmount = IIf(txtNetAmount.Text = "", 0, txtNetAmount.Text)
        End If

        If Not ViewState("IsShowQuantity") Is Nothing Then
            If CBool(ViewState("IsShowQuantity")) Then
                objAccountExpenseDetail.Quantity = txtQuantity.Text.ToString
            End If
        End If
        ' Rebinds the employee list. Its current selection is kept through the SelectedValue
        ' handling in EmployeeDropDown.
        EmployeeDropDown()

        objAccountExpenseDetail.Billable = chkBillable.Checked
        objAccountExpenseDetail.Id = IIf(txtID.Text = "", 0, txtID.Text)
    End Sub

    ''' <summary>
    ''' The parameter has the same name as the page field and hides it inside this method. Only
    ''' TSException is caught and redirected; any other exception propagates to the caller.
    ''' </summary>
    Private Sub SaveValues(ByVal objAccountExpenseDetail As TTS.AccountExpenseDetail)
        Try
            objAccountExpenseDetails.Save(objAccountExpenseDetail, False, True)
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub


    ''' <summary>
    ''' Returns the selected item's value parsed as a Guid. With an empty list the function ends
    ''' without a Return, so VB returns the default Guid, Guid.Empty.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        If dd.Items.Count > 0 Then
            Return New Guid(dd.SelectedItem.Value)
        End If
    End Function

    ''' <summary>
    ''' Copies the header inputs into objAccountExpense. An existing sheet gets its id and
    ''' modification stamp; a new one gets the status picked in ddExpenseSheetStatus and its
    ''' creation stamp. The total is always recomputed through GetTotalAmount.
    ''' </summary>
    Private Sub GetValuseAccountExpesne(Optional ByVal bEdit As Boolean = False)

        ' Is Nothing is true only for a null string, which is the case when the page has no
        ' AccountExpenseId in its query string and no id has yet been copied from ViewState.
        If Not strAccountExpenseId Is Nothing Then
            objAccountExpense.AccountExpenseId = New Guid(strAccountExpenseId)
            objAccountExpense.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objAccountExpense.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        Else
            objAccountExpense.StatusId = New Guid(ddExpenseSheetStatus.SelectedItem.Value)
            objAccountExpense.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objAccountExpense.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objAccountExpense.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End If

        objAccountExpense.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString())
        objAccountExpense.EmployeeId = DropDownValue(ddEmployee)
        objAccountExpense.Description = txtDescriptionExpense.Text.ToString
        ' A blank date is stored as #1/1/1900#, which SetValueAccountExpesne turns back into an
        ' empty box.
        objAccountExpense.ExpenseDate = IIf(txtExpenseDate.Text = "", #1/1/1900#, txtExpenseDate.Text)
        objAccountExpense.ReimbursementCurrencyId = DropDownValue(ddReimbursementCurrency)
        objAccountExpense.TotalReimbursement = GetTotalAmount()

    End Sub


    ''' <summary>
    ''' Saves the sheet header and stores the returned id in ViewState("AccountExpenseId").
    ''' VerifyData, the grids, the exports and btnSubmited_Click read that id on later requests. The
    ''' parameter hides the page field of the same name, so assigning Save's result changes only the
    ''' local variable. Only TSException is caught.
    ''' </summary>
    Private Sub SaveValuesAccountExpesne(ByVal objAccountExpense As TTS.AccountExpense)

        Try
            objAccountExpense = objAccountExpenses.Save(objAccountExpense, True, True)
            ViewState("AccountExpenseId") = objAccountExpense.AccountExpenseId.ToString()
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub

    ''' <summary>
    ''' Exports the detail rows, without the key column, as HTML rendered by a DataGrid, under a
    ''' Word content type and a .doc attachment name. Response.End stops the page so its own markup
    ''' is not appended to the file.
    ''' </summary>
    Private Sub btnWord_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click

        Dim objResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-word "
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        Using sw As New System.IO.StringWriter()
            Using hw As New System.Web.UI.HtmlTextWriter(sw)
                Dim dg As New DataGrid()
                Try
                    ' The same ViewState fallback as the grid loaders, so a sheet created on this
                    ' page can be exported before it has a query-string id.
                    If Not ViewState("AccountExpenseId") = Nothing And strAccountExpenseId = Nothing Then
                        strAccountExpenseId = ViewState("AccountExpenseId")
                    End If
                    If Not strAccountExpenseId = Nothing Then
                        dg.DataSource = objAccountExpenseDetails.GetAccountExpenseDetailDataTable(True, "", strAccountExpenseId, "", "", "", "", "", #1/1/1900#, Nothing, "", "", Nothing, "", Nothing, Nothing, "", Nothing, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), Nothing, "", "", "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin)
                    End If
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                ' Without a sheet id the DataSource is never set, and the exported grid is empty.
                dg.DataBind()
                dg.RenderControl(hw)
                objResponse.Write(sw.ToString())
                objResponse.End()

            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Same as btnWord_Click, but with the Excel content type and an .xls attachment name.
    ''' </summary>
    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click
        Dim objResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-excel"

        objResponse.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using sw As New System.IO.StringWriter()
            Using hw As New System.Web.UI.HtmlTextWriter(sw)
                Dim dg As New DataGrid()

                Try
                    If Not ViewState("AccountExpenseId") = Nothing And strAccountExpenseId = Nothing Then
                        strAccountExpenseId = ViewState("AccountExpenseId")
                    End If
                    If Not strAccountExpenseId = Nothing Then
                        dg.DataSource = objAccountExpenseDetails.GetAccountExpenseDetailDataTable(True, "", strAccountExpenseId, "", "", "", "", "", #1/1/1900#, Nothing, "", "", Nothing, "", Nothing, Nothing, "", Nothing, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), Nothing, "", "", "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin)
                    End If
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)
                objResponse.Write(sw.ToString())
                objResponse.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Renders the same HTML grid as the other exports, then lets iTextSharp's HTMLWorker parse it
    ''' into an A4 document. PdfWriter is bound to the response stream before Open, and Close writes
    ''' out the finished PDF before the response ends.
    ''' </summary>
    Private Sub btnPDF_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click
        Dim objResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/pdf"

        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Using sw As New System.IO.StringWriter()
            Using hw As New System.Web.UI.HtmlTextWriter(sw)
                Dim dg As New DataGrid()
                Try
                    If Not ViewState("AccountExpenseId") = Nothing And strAccountExpenseId = Nothing Then
                        strAccountExpenseId = ViewState("AccountExpenseId")
                    End If
                    If Not strAccountExpenseId = Nothing Then
                        dg.DataSource = objAccountExpenseDetails.GetAccountExpenseDetailDataTable(True, "", strAccountExpenseId, "", "", "", "", "", #1/1/1900#, Nothing, "", "", Nothing, "", Nothing, Nothing, "", Nothing, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), Nothing, "", "", "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin)
                    End If
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)
                Dim sr As New StringReader(sw.ToString())
                ' iTextSharp margin order is left, right, top, bottom: 10 points on three sides
                ' and none at the bottom.
                Dim pdfDoc As New Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New HTMLWorker(pdfDoc)
                PdfWriter.GetInstance(pdfDoc, objResponse.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()
                objResponse.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Writes the rows as CSV. The header line lists the column names, each followed by a comma.
    ''' Each data cell is wrapped in quotes with embedded quotes doubled, so a cell holding He said
    ''' "hi" is written as "He said ""hi""",. Without a sheet id the table has no columns, and the
    ''' file is a single line break.
    ''' </summary>
    Private Sub btnCSV_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        Dim dtEvents As New DataTable
        Dim sb As New System.Text.StringBuilder
        Dim iColCount As Integer
        Try
            If Not ViewState("AccountExpenseId") = Nothing And strAccountExpenseId = Nothing Then
                strAccountExpenseId = ViewState("AccountExpenseId")
            End If
            If Not strAccountExpenseId = Nothing Then
                dtEvents = objAccountExpenseDetails.GetAccountExpenseDetailDataTable(True, "", strAccountExpenseId, "", "", "", "", "", #1/1/1900#, Nothing, "", "", Nothing, "", Nothing, Nothing, "", Nothing, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), Nothing, "", "", "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin)
            End If
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        For iColCount = 0 To dtEvents.Columns.Count - 1
            sb.Append(dtEvents.Columns(iColCount).ColumnName + ",")
        Next
        sb.Append(vbCrLf)

        Dim iRowCount As Integer
        Dim iCellCount As Integer
        For iRowCount = 0 To dtEvents.Rows.Count - 1
            For iCellCount = 0 To dtEvents.Columns.Count - 1
                sb.Append("""" & dtEvents.Rows(iRowCount)(iCellCount).ToString().Replace("""", """""") & """,")
            Next
            sb.Append(vbCrLf)
        Next
        Response.Output.Write(sb.ToString)
        Response.Flush()
        Response.End()
    End Sub

    Private Sub ddClient_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddClient.SelectedIndexChanged
        ProjectDropDown(ddClient.SelectedItem.Value)
        ' Projects are reloaded for the chosen client first. Tasks are then loaded for whichever
        ' project is now selected, or reduced to "<None>" when the project list is empty.
        TaskDropDown(IIf(ddProject.SelectedIndex > -1, ddProject.SelectedValue, ""))
        setButton()
    End Sub

    ''' <summary>
    ''' Tasks are reloaded for the new project. setButton keeps the Save/Update buttons consistent
    ''' with ViewState("IDExpr") after the postback.
    ''' </summary>
    Private Sub ddProject_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddProject.SelectedIndexChanged
        TaskDropDown(ddProject.SelectedItem.Value)
        setButton()
    End Sub

    ''' <summary>
    ''' GetExpeseValue must run before TaxCalculation. It refreshes ViewState("Formula") from the
    ''' newly chosen expense type, which TaxCalculation then reads.
    ''' </summary>
    Private Sub ddExpense_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddExpense.SelectedIndexChanged
        GetExpeseValue()
        TaxCalculation()
        setButton()

    End Sub

    ''' <summary>
    ''' Loads the selected expense and stores its type's quantity flag and tax formula in ViewState,
    ''' so later postbacks know which fields apply. An empty formula is stored as Nothing, which the
    ''' "Is Nothing" tests elsewhere read as "no tax". Every caller also resets chkBillable to the
    ''' expense's Billable value, including the amount and net-amount change handlers.
    ''' </summary>
    Private Sub GetExpeseValue()
        If ddExpense.Items.Count > 0 Then
            Try
                objExpense = objExpenses.GetById(ddExpense.SelectedItem.Value)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            ViewState("IsShowQuantity") = objExpense.ExpenseType.IsShowQuantity
            objTaxCode = objExpense.ExpenseType.TaxCode
            ViewState("Formula") = IIf(objTaxCode.Formula = "", Nothing, objTaxCode.Formula)
            chkBillable.Checked = objExpense.Billable
        End If
    End Sub

    ''' <summary>
    ''' TaxCalculation recomputes the net amount from amount plus tax, so a value typed into this
    ''' box is replaced.
    ''' </summary>
    Private Sub txtNetAmount_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNetAmount.TextChanged
        TaxCalculation()
        GetExpeseValue()
        setButton()
    End Sub

    ''' <summary>
    ''' A selected row, meaning ViewState("IDExpr") is set, shows Update/Delete. Otherwise Save and
    ''' Save-and-more are shown. The change handlers call this after each postback so the buttons
    ''' match the edit mode.
    ''' </summary>
    Private Sub setButton()
        If ViewState("IDExpr") = Nothing Then
            imgSave.Visible = True
            btnSaveMore.Visible = True
            imgDelete.Visible = False
            imgupdate.Visible = False
        Else
            imgSave.Visible = False
            btnSaveMore.Visible = False
            imgDelete.Visible = True
            imgupdate.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Derives tax, net amount and reimbursement from the amount box and ViewState("Formula"), and
    ''' does nothing when there is no formula. A formula that converts straight to a number is a
    ''' fixed tax: formula "12.5" with amount 100 gives tax 12.5 and net 112.5. Otherwise the text
    ''' after the first five characters is taken as a rate: if that part is "0.1" and the amount is
    ''' 200, tax is 20 and net 220.
    ''' </summary>
    Private Sub TaxCalculation()

        Dim decTax As Decimal
        Dim decAmount As Decimal
        Dim decNetAmount As Decimal = 0
        Dim strFormula As String
        If Not ViewState("Formula") Is Nothing Then
            strFormula = CStr(ViewState("Formula"))
            decAmount = IIf(txtAmount.Text.Length = 0, 0, txtAmount.Text)
            Try
                ' Implicit conversion of the formula text to Decimal. If the text is not a number,
                ' this throws and the catch block below handles the rate form.
                decTax = strFormula
            Catch ex As Exception
                decTax = strFormula.Substring(5)
                decTax = decTax * decAmount
            End Try
            decNetAmount = decTax + decAmount
            txtNetAmount.Text = decNetAmount
            txtTaxAmount.Text = decTax
            ' The reimbursement total is updated from the new net amount in the same step.
            CalcReimbursementAmount(decNetAmount)
        End If

    End Sub

    ''' <summary>
    ''' Converts the net amount from the line currency into the reimbursement currency. With equal
    ''' currencies the amount is copied unchanged. Otherwise it is divided by the first rate found
    ''' for the line currency and multiplied by the first rate for the reimbursement currency: net
    ''' 110 at rate 1.1 gives 100, which at rate 0.9 gives 90. If no rate exists for the line
    ''' currency, the net amount is shown formatted but unconverted.
    ''' </summary>
    Private Sub CalcReimbursementAmount(ByVal dcNetAmount As Decimal)
        If ddCurrency.SelectedValue = ddReimbursementCurrency.SelectedValue Then
            txtTotalReimbursement.Text = dcNetAmount.ToString()
        Else
            Dim arlist As New ArrayList
            Dim objCurrencyExchangeRates As New CurrencyExchangeRates
            arlist = objCurrencyExchangeRates.GetCurrencyExchangeRates(True, "", Nothing, ddCurrency.SelectedValue, Nothing, #1/1/1900#, #1/1/1900#, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "")
            If arlist.Count > 0 Then
                Dim objCurrencyExchangeRate As New TTS.CurrencyExchangeRate()
                objCurrencyExchangeRate = arlist(0)
                Dim dcUSDAmount As Decimal = dcNetAmount / objCurrencyExchangeRate.ExchangeRate

                arlist = objCurrencyExchangeRates.GetCurrencyExchangeRates(True, "", Nothing, ddReimbursementCurrency.SelectedValue, Nothing, #1/1/1900#, #1/1/1900#, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "")
                objCurrencyExchangeRate = arlist(0)
                ' "###,###,###.##" inserts group separators and at most two decimals, dropping
                ' trailing zeros: 1234.5 shows as "1,234.5". A value of zero formats as an empty
                ' string.
                txtTotalReimbursement.Text = (dcUSDAmount * objCurrencyExchangeRate.ExchangeRate).ToString("###,###,###.##")

            Else
                txtTotalReimbursement.Text = dcNetAmount.ToString("###,###,###.##")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Sums Amount + TaxAmount over the detail rows the store returns for the sheet. Lines of 100 +
    ''' 10 and 50 + 5 give 165. For a sheet that has no id yet, only the current line's Amount +
    ''' TaxAmount is used.
    ''' </summary>
    Private Function GetTotalAmount() As Decimal
        Dim decTotalAmount As Decimal = 0
        Dim arlist As New ArrayList
        If Not strAccountExpenseId = Nothing Then
            arlist = objAccountExpenseDetails.GetAccountExpenseDetails(True, "", strAccountExpenseId, "", "", "", "", "", #1/1/1900#, Nothing, "", "", Nothing, "", Nothing, Nothing, "", Nothing, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), Nothing, "", "", "", "", "", "", "", "", "", "")
            Dim objAccountExpenseDetail As TTS.AccountExpenseDetail
            For Each objAccountExpenseDetail In arlist
                decTotalAmount = decTotalAmount + objAccountExpenseDetail.Amount + objAccountExpenseDetail.TaxAmount
            Next
        Else
            decTotalAmount = objAccountExpenseDetail.Amount + objAccountExpenseDetail.TaxAmount
        End If

        Return decTotalAmount
    End Function

    ''' <summary>
    ''' Saves only the sheet header fields and shows the "updated" label; the detail lines are left
    ''' untouched.
    ''' </summary>
    Private Sub btnUpdateExpense_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdateExpense.Click
        GetValuseAccountExpesne()
        SaveValuesAccountExpesne(objAccountExpense)
        labupdate.Visible = True
    End Sub

    ''' <summary>
    ''' Deletes the sheet by setting the status id the delete handlers use, first on the sheet and
    ''' then on each of its lines. Audit rows for the sheet and each line are removed before saving.
    ''' Approval rows are cleared at the end, and the user is sent back to the sheet list.
    ''' </summary>
    Private Sub btnDeleteExpense_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDeleteExpense.Click
        Dim arlist As New ArrayList
        If Not strAccountExpenseId = Nothing Then
            Try
                objAccountExpense = objAccountExpenses.GetById(strAccountExpenseId)
                objAccountExpense.StatusId = New Guid("30c0ecbb-ef4c-405f-96c1-e18f5be92439")
                objAccountExpense.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                DeleteAuditRecord(objAccountExpense)
                SaveValuesAccountExpesne(objAccountExpense)

                arlist = objAccountExpenseDetails.GetAccountExpenseDetails(True, "", strAccountExpenseId, "", "", "", "", "", #1/1/1900#, Nothing, "", "", Nothing, "", Nothing, Nothing, "", Nothing, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), Nothing, "", "", "", "", "", "", "", "", "", "")
                Dim objAccountExpenseDetail As TTS.AccountExpenseDetail
                For Each objAccountExpenseDetail In arlist
                    objAccountExpenseDetail.StatusId = New Guid("30c0ecbb-ef4c-405f-96c1-e18f5be92439")
                    objAccountExpenseDetail.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    DeleteAuditRecord(objAccountExpenseDetail)
                    SaveValues(objAccountExpenseDetail)
                Next

                DeleteApprovalRecord(objAccountExpense)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            Response.Redirect("AccountExpense.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Queues a notification for one approver, only when the account has notifications enabled for
    ''' this template id. The parameter string is XML-like: text values go through
    ''' SecurityElement.Escape, which turns &lt;, &gt;, &amp;, " and ' into entities. The amount and
    ''' symbol are inserted as they are.
    ''' </summary>
    Private Sub SendEmailForInstantApproval(ByVal gudApprovedById As Guid, ByVal dcAmount As Decimal, ByVal strDescription As String, ByVal strProjectName As String, ByVal strSymbol As String)
        Dim objEmailNotificationAccount As New EmailNotificationAccounts
        If objEmailNotificationAccount.IsEmailNotificationSend("a6ad8123-3b39-4fa7-a7cd-1a94045e5c0e", Session("ses_objEmployee").AccountId.ToString()) = True Then
            Dim objEmployee As New Employee
            Dim objEmployees As New Employees
            Try
                Dim objMessage As New OutgoingMessage()
                Dim strParameter = "<Parameter>"
                objMessage.EmailTemplateId = New Guid("a6ad8123-3b39-4fa7-a7cd-1a94045e5c0e")
                objMessage.RecipientId = gudApprovedById
                objMessage.RecipientTypeId = New Guid("fdfc3c2d-4923-4502-91c4-e0a70b78ffae")
                ' The send time is the current time converted to the employee's time zone, the
                ' same conversion used for the status stamps.
                objMessage.SendTime = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

                strParameter = strParameter & "<Name>" & System.Security.SecurityElement.Escape(objEmployee.FullName) & "</Name>"
                strParameter = strParameter & "<FullName>" & System.Security.SecurityElement.Escape(CStr(Session("ses_objEmployee").FullName)) & "</FullName>"
                strParameter = strParameter & "<TotalAmount>" & Convert.ToString(dcAmount) & "</TotalAmount>"
                strParameter = strParameter & "<Description>" & System.Security.SecurityElement.Escape(strDescription) & "</Description>"
                strParameter = strParameter & "<ProjectName>" & System.Security.SecurityElement.Escape(strProjectName) & "</ProjectName>"
                strParameter = strParameter & "<Symbol>" & strSymbol & "</Symbol>"
                objMessage.ParameterString = strParameter & "</Parameter>"
                eLib.Process(objMessage, Session("ses_objEmployee").AccountId.ToString(), False, "", False)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Same as SendEmailForInstantApproval, but with a different template id and recipient type id.
    ''' AddApprovalRecord calls it when the approver is the step's client employee.
    ''' </summary>
    Private Sub SendEmailForInstantClientApproval(ByVal gudApprovedById As Guid, ByVal dcAmount As Decimal, ByVal strDescription As String, ByVal strProjectName As String, ByVal strSymbol As String)
        Dim objEmailNotificationAccount As New EmailNotificationAccounts
        If objEmailNotificationAccount.IsEmailNotificationSend("bc17c438-c583-49f1-b384-3254f9d918b4", Session("ses_objEmployee").AccountId.ToString()) = True Then
            Dim objEmployee As New Employee
            Dim objEmployees As New Employees
            Try
                Dim objMessage As New OutgoingMessage()
                Dim strParameter = "<Parameter>"
                objMessage.EmailTemplateId = New Guid("bc17c438-c583-49f1-b384-3254f9d918b4")
                objMessage.RecipientId = gudApprovedById
                objMessage.RecipientTypeId = New Guid("d9a37912-284f-4efb-bd12-51e8fedd7190")
                objMessage.SendTime = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

                strParameter = strParameter & "<Name>" & System.Security.SecurityElement.Escape(objEmployee.FullName) & "</Name>"
                strParameter = strParameter & "<FullName>" & System.Security.SecurityElement.Escape(CStr(Session("ses_objEmployee").FullName)) & "</FullName>"
                strParameter = strParameter & "<TotalAmount>" & Convert.ToString(dcAmount) & "</TotalAmount>"
                strParameter = strParameter & "<Description>" & System.Security.SecurityElement.Escape(strDescription) & "</Description>"
                strParameter = strParameter & "<ProjectName>" & System.Security.SecurityElement.Escape(strProjectName) & "</ProjectName>"
                strParameter = strParameter & "<Symbol>" & strSymbol & "</Symbol>"
                objMessage.ParameterString = strParameter & "</Parameter>"
                eLib.Process(objMessage, Session("ses_objEmployee").AccountId.ToString(), False, "", False)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Toggles the sheet's status by the inline-commented ids. Draft and rejected go to submitted,
    ''' with approval rows rebuilt and a return to the list. Submitted goes back to draft, with
    ''' approval rows removed and this page reloaded by id so it opens in its editable layout. The
    ''' ViewState path covers only draft and submitted.
    ''' </summary>
    Private Sub btnSubmited_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSubmited.Click
        If Not strAccountExpenseId = Nothing Then
            objAccountExpense = objAccountExpenses.GetById(strAccountExpenseId)

            If objAccountExpense.StatusId.ToString() = "35dcbd01-8b93-4cfa-9039-8d38370c869a" Then 'draft
                objAccountExpense.StatusId = New Guid("12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5")
                objAccountExpense.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                SaveValuesAccountExpesne(objAccountExpense)
                ' Existing approval rows are deleted before new ones are added, so submitting
                ' again does not leave duplicate approvals.
                DeleteApprovalRecord(objAccountExpense)
                AddApprovalRecord(objAccountExpense)

                Response.Redirect("AccountExpense.aspx")
            ElseIf objAccountExpense.StatusId.ToString() = "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5" Then 'submitted
                objAccountExpense.StatusId = New Guid("35dcbd01-8b93-4cfa-9039-8d38370c869a")
                objAccountExpense.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                SaveValuesAccountExpesne(objAccountExpense)
                DeleteApprovalRecord(objAccountExpense)
                Response.Redirect("AccountExpenseDetail.aspx?AccountExpenseId=" & objAccountExpense.AccountExpenseId.ToString())
            ElseIf objAccountExpense.StatusId.ToString() = "8acad98c-b189-40fc-9448-625495d14b75" Then 'rejected
                objAccountExpense.StatusId = New Guid("12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5")
                objAccountExpense.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                SaveValuesAccountExpesne(objAccountExpense)
                DeleteApprovalRecord(objAccountExpense)
                AddApprovalRecord(objAccountExpense)
                Response.Redirect("AccountExpense.aspx")
            End If
        Else
            If Not ViewState("AccountExpenseId") = Nothing Then
                strAccountExpenseId = ViewState("AccountExpenseId")
                objAccountExpense = objAccountExpenses.GetById(strAccountExpenseId)
                If objAccountExpense.StatusId.ToString() = "35dcbd01-8b93-4cfa-9039-8d38370c869a" Then 'draft
                    objAccountExpense.StatusId = New Guid("12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5")
                    objAccountExpense.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    SaveValuesAccountExpesne(objAccountExpense)
                    DeleteApprovalRecord(objAccountExpense)
                    AddApprovalRecord(objAccountExpense)
                    Response.Redirect("AccountExpense.aspx")

                ElseIf objAccountExpense.StatusId.ToString() = "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5" Then 'submitted
                    objAccountExpense.StatusId = New Guid("35dcbd01-8b93-4cfa-9039-8d38370c869a")
                    objAccountExpense.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    SaveValuesAccountExpesne(objAccountExpense)
                    DeleteApprovalRecord(objAccountExpense)
                    Response.Redirect("AccountExpenseDetail.aspx?AccountExpenseId=" & objAccountExpense.AccountExpenseId.ToString())

                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' Builds the approval rows for every line of the sheet. For each line it reads the approval
    ''' steps of its project's ExpenseApprovalTypeId. Each step gets a row in the submitted status,
    ''' with the approver picked by the step's approval type. A row is saved, and its approver
    ''' notified, only when an approver was found. Finally the line itself is marked submitted, so
    ''' two lines with three steps each produce at most six rows.
    ''' </summary>
    Private Sub AddApprovalRecord(ByVal objAccountExpense As TTS.AccountExpense)
        Dim objAccountExpenseDetail As New TTS.AccountExpenseDetail
        Dim objAccountExpenseDetailApprovals As AccountExpenseDetailApprovals

        Dim objAccountExpenseDetails As New AccountExpenseDetails()
        Dim arlist As New ArrayList()
        Dim objApprovalDetials As New ApprovalDetials
        objAccountExpenseDetailApprovals = New AccountExpenseDetailApprovals
        Dim objApprovalDetial As TTS.ApprovalDetial
        Dim objAccountExpenseDetailApproval As AccountExpenseDetailApproval
        Dim arlist2 As ArrayList
        Try
            arlist = objAccountExpenseDetails.GetAccountExpenseDetails(True, "", objAccountExpense.AccountExpenseId.ToString, "", "", "", "", "", #1/1/1900#, Nothing, "", "", Nothing, "", Nothing, Nothing, "", Nothing, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", objAccountExpense.AccountId.ToString(), Nothing, "", "", "", "", "", "", "", "", "", "")
            For Each objAccountExpenseDetail In arlist
                objApprovalDetial = New TTS.ApprovalDetial
                arlist2 = New ArrayList
                arlist2 = objApprovalDetials.GetApprovalDetials(True, "", objAccountExpenseDetail.Project.ExpenseApprovalTypeId.ToString(), "", _
                                                                "", "", Nothing, "", #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", objAccountExpenseDetail.AccountId.ToString(), "", "", "", "", "", "")
                For Each objApprovalDetial In arlist2
                    objAccountExpenseDetailApproval = New AccountExpenseDetailApproval
                    objAccountExpenseDetailApproval.AccountExpenseDetailId = objAccountExpenseDetail.AccountExpenseDetailId
                    objAccountExpenseDetailApproval.AccountExpenseId = objAccountExpenseDetail.AccountExpenseId
                    objAccountExpenseDetailApproval.AccountId = objAccountExpenseDetail.AccountId
                    objAccountExpenseDetailApproval.ApprovalDetailId = objApprovalDetial.ApprovalDetialId
                    objAccountExpenseDetailApproval.ProjectId = objAccountExpenseDetail.ProjectId
                    objAccountExpenseDetailApproval.SequenceOrder = objApprovalDetial.SequenceOrder
                    objAccountExpenseDetailApproval.StatusId = New Guid("12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5")
                    ' The approver comes from a different place per approval type (see the inline
                    ' comments): the project, the step itself, or the session employee's manager.
                    ' For a type id not listed, ApprovedById keeps the default of a new
                    ' AccountExpenseDetailApproval.
                    Select Case objApprovalDetial.ApprovalTypeId.ToString()
                        Case "85d172c0-6afc-4f13-bae7-740c6be51f18" ' project manager
                            objAccountExpenseDetailApproval.ApprovedById = objAccountExpenseDetail.Project.ProjectManagerId
                        Case "2fc7a72f-3c2e-4839-94b4-a9852bbbe776" ' client employee
                            objAccountExpenseDetailApproval.ApprovedById = objApprovalDetial.ApprovalbyClientEmployee
                        Case "9d0d9ba4-a49d-4c53-89a9-d3df4137a3d3" ' specific employee
                            objAccountExpenseDetailApproval.ApprovedById = objApprovalDetial.ApprovalBySpecficEmployee
                        Case "dd9fd79c-52dc-4ac3-bfaf-c75eaf9d97e8" ' team lead
                            objAccountExpenseDetailApproval.ApprovedById = objAccountExpenseDetail.Project.TeamLeadId
                        Case "b626ac64-a426-47b6-b119-b73d3a57c36d" ' employee's direct manager
                            objAccountExpenseDetailApproval.ApprovedById = If(Session("ses_objEmployee").EmployeeManagerId Is Nothing, Nothing, Session("ses_objEmployee").EmployeeManagerId)
                    End Select
                    ' The Guid text is compared with Guid.Empty's text, so a step whose approver
                    ' resolved to Guid.Empty is skipped: nothing is saved and no email is sent.
                    If Not objAccountExpenseDetailApproval.ApprovedById.ToString = Guid.Empty.ToString Then
                        objAccountExpenseDetailApprovals.Save(objAccountExpenseDetailApproval, False, True)

                        'TTS20100423
                        If objAccountExpenseDetailApproval.ApprovedById = objApprovalDetial.ApprovalbyClientEmployee Then
                            Me.SendEmailForInstantClientApproval(objAccountExpenseDetailApproval.ApprovedById, objAccountExpenseDetail.Amount, objAccountExpenseDetail.Description, objAccountExpenseDetail.Project.ProjectName, objAccountExpenseDetail.Currency.Symbol)
                        Else
                            'End TTS20100423
                            Me.SendEmailForInstantApproval(objAccountExpenseDetailApproval.ApprovedById, objAccountExpenseDetail.Amount, objAccountExpenseDetail.Description, objAccountExpenseDetail.Project.ProjectName, objAccountExpenseDetail.Currency.Symbol)
                        End If
                    End If

                Next
                ' The line is marked submitted only after all of its steps have been processed,
                ' and it is saved through the local AccountExpenseDetails instance.
                objAccountExpenseDetail.StatusId = New Guid("12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5")
                objAccountExpenseDetail.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objAccountExpenseDetails.Save(objAccountExpenseDetail, False, True)
            Next

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try


    End Sub

    ''' <summary>
    ''' Removes every approval row stored for this sheet and account, one by one by id. Both submit
    ''' paths and the sheet delete call it before approvals are rebuilt or the sheet is dropped.
    ''' </summary>
    Private Sub DeleteApprovalRecord(ByVal objAccountExpense As TTS.AccountExpense)
        Dim objAccountExpenseDetailApproval As New AccountExpenseDetailApproval
        Dim objAccountExpenseDetailApprovals As New AccountExpenseDetailApprovals
        Dim arlist As New ArrayList()
        Try
            arlist = objAccountExpenseDetailApprovals.GetAccountExpenseDetailApprovals(True, "", "", "", #1/1/1900#, "", "", "", objAccountExpense.AccountId.ToString(), objAccountExpense.AccountExpenseId.ToString(), Nothing, "", "", "", "", "", "", "", "")
            For Each objAccountExpenseDetailApproval In arlist
                objAccountExpenseDetailApprovals.DeleteAccountExpenseDetailApproval(objAccountExpenseDetailApproval.AccountExpenseDetailApprovalId.ToString())
            Next
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try


    End Sub

    ''' <summary>
    ''' Removes all audit rows recorded for this sheet and account. It runs before the deleted sheet
    ''' is saved.
    ''' </summary>
    Private Sub DeleteAuditRecord(ByVal objAccountExpense As TTS.AccountExpense)
        Dim objAccountExpenseAudit As New TTS.AccountExpenseAudit
        Dim objAccountExpenseAudits As New AccountExpenseAudits
        Dim arlist As New ArrayList()
        Try
            arlist = objAccountExpenseAudits.GetAccountExpenseAudits("", objAccountExpense.AccountExpenseId.ToString(), #1/1/1900#, "", "", "", "", objAccountExpense.AccountId.ToString(), "", "", "")
            For Each objAccountExpenseAudit In arlist
                objAccountExpenseAudits.DeleteAccountExpenseAudit(objAccountExpenseAudit.AccountExpenseAuditId.ToString())
            Next
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try


    End Sub

    ''' <summary>
    ''' Overload for a single line: removes all audit rows for that line's id and account before
    ''' btnDeleteExpense_Click saves the line's delete status.
    ''' </summary>
    Private Sub DeleteAuditRecord(ByVal objAccountExpenseDetail As TTS.AccountExpenseDetail)
        Dim objAccountExpenseDetailAudit As New AccountExpenseDetailAudit
        Dim objAccountExpenseDetailAudits As New AccountExpenseDetailAudits
        Dim arlist As New ArrayList()
        Try
            arlist = objAccountExpenseDetailAudits.GetAccountExpenseDetailAudits("", objAccountExpenseDetail.AccountExpenseDetailId.ToString(), #1/1/1900#, "", "", Nothing, "", "", "", "", objAccountExpenseDetail.AccountId.ToString(), "", "", "", "", "")
            For Each objAccountExpenseDetailAudit In arlist
                objAccountExpenseDetailAudits.DeleteAccountExpenseDetailAudit(objAccountExpenseDetailAudit.AccountExpenseDetailAuditId.ToString())
            Next
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub

    ''' <summary>
    ''' GetExpeseValue runs first, so ViewState("Formula") belongs to the currently selected expense
    ''' before tax, net and reimbursement are recomputed from the new amount.
    ''' </summary>
    Protected Sub txtAmount_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        GetExpeseValue()
        TaxCalculation()
        setButton()
    End Sub

    ''' <summary>
    ''' Prefers the query-string id and falls back to the id saved in ViewState, so a sheet created
    ''' on this page can also be printed.
    ''' </summary>
    Protected Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim strAccountExpenseId As String = Request.QueryString("AccountExpenseId")
        If strAccountExpenseId Is Nothing Then strAccountExpenseId = CStr(ViewState("AccountExpenseId"))
        Response.Redirect("ExpenseSheetPrint.aspx?AccountExpenseId=" & strAccountExpenseId)
    End Sub

    ''' <summary>
    ''' The reimbursement is recomputed only when a net amount is present. The net-amount text is
    ''' converted implicitly to Decimal for CalcReimbursementAmount.
    ''' </summary>
    Protected Sub ddReimbursementCurrency_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        If txtNetAmount.Text.Length > 0 Then
            CalcReimbursementAmount(txtNetAmount.Text)
        End If
    End Sub

    ''' <summary>
    ''' Changing the line currency reruns the same conversion, because the source rate used by
    ''' CalcReimbursementAmount depends on ddCurrency.
    ''' </summary>
    Protected Sub ddCurrency_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        If txtNetAmount.Text.Length > 0 Then
            CalcReimbursementAmount(txtNetAmount.Text)
        End If
    End Sub
End Class
