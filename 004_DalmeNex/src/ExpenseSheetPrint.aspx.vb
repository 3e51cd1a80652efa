Imports TTS

Public Class ExpenseSheetPrint
    Inherits System.Web.UI.Page


    Private objAccountExpense As New TTS.AccountExpense()
    Private objAccountExpenses As New AccountExpenses()
    Private objAccountExpenseDetail As DataTable
    Private objAccountExpensesDetails As New AccountExpenseDetails()
    Private strAccountExpenseId As String = ""

    Public objGeneralPreference As New GeneralPreferences()
    Public objGeneralPreferences As New GeneralPreferencess()

    Public objOrganization As New Organization()
    Public objOrganizations As New Organizations()

    Public objExpenseSetup As New ExpenseSetup()
    Public objExpenseSetups As New ExpenseSetups()

    Private objEmployeePic As New TTS.EmployeePic()
    Private objEmployeesPics As New EmployeePics()

    Private strField As String() = {"tblAccountExpenseDetail.AccountExpenseDetailId", "tblAccountExpenseDetail.ID", "LEFT(CONVERT(VARCHAR,tblAccountExpenseDetail.ExpenseEntryDate, 107), 12) as ExpenseEntryDate", "tblProject.ProjectName as ProjectName", "tblExpense.Name as ExpenseName", "tblAccountExpenseDetail.Description", "(tblCurrency.Symbol + ' ' + dbo.F_AddThousandSeparators(tblAccountExpenseDetail.Amount)) as  Amount", "tblStatus.Name as StatusName"}
    Private strFieldWithoutId As String() = {"tblAccountExpenseDetail.ID", "LEFT(CONVERT(VARCHAR,tblAccountExpenseDetail.ExpenseEntryDate, 107), 12) as ExpenseEntryDate", "tblProject.ProjectName as ProjectName", "tblExpense.Name as ExpenseName", "tblAccountExpenseDetail.Description", "(tblCurrency.Symbol + ' ' + dbo.F_AddThousandSeparators(tblAccountExpenseDetail.Amount)) as  Amount", "tblStatus.Name as StatusName"}
    Private strJoin As String() = {" LEFT OUTER JOIN tblProject on tblAccountExpenseDetail.ProjectId = tblProject.ProjectId", " LEFT OUTER JOIN tblExpense on tblAccountExpenseDetail.ExpenseId = tblExpense.ExpenseId", " LEFT OUTER JOIN tblCurrency on tblAccountExpenseDetail.CurrencyId = tblCurrency.CurrencyId", " LEFT OUTER JOIN tblStatus on tblAccountExpenseDetail.StatusId = tblStatus.StatusId"}


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load


        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        If Not (Request.QueryString("AccountExpenseId") Is Nothing) Then
            strAccountExpenseId = Request.QueryString("AccountExpenseId")

            Dim ntg As NavigationTag = CType(Me.Page.FindControl("tagNavigation"), DalmeNex.NavigationTag)
            With ntg
                .AddLink("My Expense Sheet", "AccountExpense.aspx")
                .AddLink(objAccountExpense.Description & IIf(objAccountExpense.Description.Length = 0, "", " - ") & "My Expense Entry", "AccountExpenseDetail.aspx?AccountExpenseId=" & strAccountExpenseId)
                .AddLink("Expense Sheet Print", "ExpenseSheetPrint.aspx?AccountExpenseId=" & strAccountExpenseId)
            End With

            Dim tagMn As MenuTag = CType(Me.Page.FindControl("tagMenu"), DalmeNex.MenuTag)
            With tagMn
                .strMenuId = "318b650a-47c3-4b39-9c6d-0bc758f25a3b"
                .strMenuItem = "My Expense Sheet"
            End With

            objGeneralPreference = objGeneralPreferences.GetById(Session("ses_objEmployee").AccountId.ToString)
            objOrganization = objOrganizations.GetById(Session("ses_objEmployee").AccountId.ToString)


            objExpenseSetup = objExpenseSetups.GetById(Session("ses_objEmployee").AccountId.ToString)

            If Not (objGeneralPreference.Logo Is Nothing) Then
                img.ImageUrl = "ShowCompanyLogo.ashx?ID=" + objGeneralPreference.AccountId.ToString()
            Else
                img.Visible = False
            End If

            objAccountExpense = objAccountExpenses.GetById(strAccountExpenseId)
            If objAccountExpense.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
                Response.Write("You are not authorized to view this page.")
                Response.End()
            End If
            objEmployeePic = objEmployeesPics.GetById(objAccountExpense.CreatedById.ToString())


            If Not (objEmployeePic.Signature Is Nothing) Then
                imgSig.ImageUrl = "GetElectronicSignature.ashx?ID=" + objAccountExpense.CreatedById.ToString()
            Else
                imgSig.Visible = False
            End If

            If Not (objAccountExpense Is Nothing) Then

                labDescription.Text = objAccountExpense.Description
                labEmployeeName.Text = objAccountExpense.Employee.FullName
                labExpenseDate.Text = objAccountExpense.ExpenseDate

                labExpenseSheetStatus.Text = objAccountExpense.Status.Name

                labReimbursementCurrency.Text = objAccountExpense.ReimbursementCurrency.Name

                labTotalReimbursement.Text = objAccountExpense.TotalReimbursement

                objAccountExpenseDetail = objAccountExpensesDetails.GetAccountExpenseDetailDataTable(True, "", strAccountExpenseId, "", "", "", "", "", #1/1/1900#, False, "", "", Nothing, "", Nothing, Nothing, "", False, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, 0, "", "", "", "", "", "", "", "", "", "", strField, strJoin)
                Grd.DataSource = objAccountExpenseDetail
                Grd.DataBind()

            End If

        End If

        btnPrint.Attributes.Item("onclick") = "window.print(); "


        LoadTag()

    End Sub

    Private Sub LoadTag()

        Dim tagStartTag As StartTags = CType(Me.Page.FindControl("tagStartTags"), DalmeNex.StartTags)
        tagStartTag.SetFilePrivileges()

        Dim tagHd As HeaderTag = CType(Me.Page.FindControl("tagHeader"), DalmeNex.HeaderTag)
        tagHd.strHeader = objAccountExpense.Description & IIf(objAccountExpense.Description.Length = 0, "", " - ") & "Expense Sheet"


    End Sub

    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click

        Response.Redirect("AccountExpenseDetail.aspx?AccountExpenseId=" + strAccountExpenseId)

    End Sub
End Class
