Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports iTextSharp.text
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser
Imports iTextSharp.text.pdf
Imports System.Text
''' <summary>
''' Code-behind for one approval and its ordered detail steps. Page_Load authorizes and prepares the
''' page, the grid lists the details, and the Save, Update and Delete buttons write both the
''' approval header and the selected detail. The header's Name is rebuilt from the saved details
''' after every change. Fields last only for one request, so the ids that must survive a postback
''' are kept in ViewState: "IDAPPROVAL" holds the approval and "IDExpr" holds the selected detail.
''' </summary>
Public Class ApprovalDetial
Inherits System.Web.UI.Page
    ''' <summary>
    ''' Holds the account's preferences, reloaded on every request in Page_Load; only its page size
    ''' is read here.
    ''' </summary>
    Dim GeneralPreferences As New TTS.GeneralPreferences
    Dim GeneralPreferencess As New TTS.GeneralPreferencess

    ''' <summary>
    ''' The detail being edited. SetValue, GetValuse, imgupdate_Click and imgDelete_Click fill it,
    ''' and SaveValues writes it.
    ''' </summary>
    Dim objApprovalDetial As New TTS.ApprovalDetial
    Dim objApprovalDetials As New TTS.ApprovalDetials
    ''' <summary>
    ''' The approval header. Page_Load loads it when an id is known, GetValueAccount fills it, and
    ''' SaveValuesAccount replaces it with the saved copy, so ApprovalId is set after the first
    ''' save.
    ''' </summary>
    Dim objApproval As New TTS.Approval
    Dim objApprovals As New TTS.Approvals
    ''' <summary>
    ''' Empty string means a new approval with nothing saved yet. Several methods branch on its
    ''' length, and the data queries filter by it.
    ''' </summary>
    Private strApprovalId As String = ""


    Dim bSetStatusEnabeDisable As Boolean = True

    Dim dt As New DataTable

    ''' <summary>
    ''' Columns for the on-screen grid. The detail id is included here so the grid has a key for
    ''' each row.
    ''' </summary>
    Dim strField() As String =
        {
            "tblApprovalDetial.ApprovalDetialId",
            "tblApprovalType.Name as ApprovalTypeName",
            "tblApprovalDetial.SequenceOrder"
        }


    ''' <summary>
    ''' Same columns without the id, used by the Word, Excel, PDF and CSV exports so the key never
    ''' reaches the exported file.
    ''' </summary>
    Dim strFieldWithoutId() As String =
       {
            "tblApprovalType.Name as ApprovalTypeName",
            "tblApprovalDetial.SequenceOrder"
        }


    ''' <summary>
    ''' The outer join keeps a detail row even when no approval type matches it; ApprovalTypeName is
    ''' then null.
    ''' </summary>
    Dim strJoin() As String =
                            {
                               " LEFT OUTER JOIN tblApprovalType on tblApprovalDetial.ApprovalTypeId = tblApprovalType.ApprovalTypeId"
                            }


    ''' <summary>
    ''' Runs before any button or grid event on the same request, so everything those handlers rely
    ''' on is set up here: the approval id, the loaded header and the preferences.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A request without a session object is sent to Login.aspx before anything else runs.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        strApprovalId = Request.QueryString("ApprovalId")

        ' In VB a string compared with Nothing is also equal to "", so a missing query value and
        ' an empty one both become "".
        If strApprovalId = Nothing Then
            strApprovalId = ""
        Else
            objApproval = objApprovals.GetById(strApprovalId)
        End If


        ' After the first save of a new approval the URL still has no ApprovalId. The id stored in
        ' ViewState therefore takes precedence, so later postbacks keep working on the record just
        ' created.
        If Not Me.ViewState("IDAPPROVAL") = Nothing Then
            strApprovalId = Me.ViewState("IDAPPROVAL")
            objApproval = objApprovals.GetById(strApprovalId)
        End If
        ' When an approval is loaded, its AccountId must equal the signed-in employee's account.
        ' Otherwise the request ends with a plain message. New Guid throws if the session value is
        ' not a GUID string.
        If strApprovalId.Length > 0 AndAlso objApproval.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        LoadTag()

        ' Registered on every request, postbacks included, so the client-side table setup runs
        ' again after each render.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        ' GetById is keyed by the account id, so the preferences are per account, not per
        ' employee.
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)

        ' Values set inside this block persist through ViewState. Repeating them on postback would
        ' overwrite the user's selections.
        If Not IsPostBack Then
            Grd.PageSize = GeneralPreferences.PageSize.Size
            Dim tagNavigation As NavigationTag = Me.Page.FindControl("tagNavigation")
            tagNavigation.AddLink("Approval List", "Approval.aspx")
            tagNavigation.AddLink("Approval", "ApprovalDetial.aspx?ApprovalId=" + strApprovalId)

            Dim Menu As MenuTag = Me.Page.FindControl("tagMenu")
            Menu.strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
            Menu.strMenuItem = "Timesheet Setup"
            Menu.strMenuSub = "Approval"

            ' For an existing approval, the form starts with its stored time-off flag and name.
            If strApprovalId.Length > 0 Then
                chkIsTimeOff.Checked = objApproval.IsTimeOff
                txtName.Text = objApproval.Name
            End If

            DataGrid()

            ApprovalTypeDropDown()
            ApprovalBySpecficEmployDropDown()
            ApprovalbyClientEmployDropDown()

            ' Both person lists start disabled. ddApprovalType_SelectedIndexChanged enables at
            ' most one of them, depending on the chosen type.
            ddSpecficEmployee.Enabled = False
            ddSpecificClientEMployee.Enabled = False

            ' Puts the form in "new detail" mode: nothing selected, only the Save button showing.
            ClearValue()
        End If

        ' The validation labels are hidden at the start of every request. A handler that runs
        ' after Load shows them again when its check fails.
        LabUpdateApproval.Visible = False
        LabApprovalType.Visible = False

    End Sub
    ''' <summary>
    ''' Runs on every request because the header texts of these page controls are set in code, not
    ''' kept across postbacks.
    ''' </summary>
    Private Sub LoadTag()
        '============================
        'SET Navigation Tag
        '============================
        'Build Start Tags and Menu
        Dim tagStartTags As StartTags = Me.Page.FindControl("tagStartTags")
        tagStartTags.SetFilePrivileges()

        'Get Page for Header
        Dim tagHeader As HeaderTag = Me.Page.FindControl("tagHeader")
        tagHeader.strHeader = "Approval Detials"

        Dim tagFormA As FormTagA = Me.Page.FindControl("tagFormA")
        tagFormA.strHeader = "Approval Detial"


        Dim tagFormC As FormTagC = Me.Page.FindControl("tagFormC")
        tagFormC.strHeader = "Approval Detials"


        Dim FormTagA1 As FormTagA = Me.Page.FindControl("FormTagA1")
        FormTagA1.strHeader = "Approval"

    End Sub
    ''' <summary>
    ''' Fills the type list for all approval types, passing empty filters. Any failure stores the
    ''' exception in session and redirects to the error page.
    ''' </summary>
    Private Sub ApprovalTypeDropDown()

        Dim objApprovalType As New TTS.ApprovalType
        Dim objApprovalTypes As New TTS.ApprovalTypes
        Dim objApprovalTypeList As New ArrayList

        Try
            objApprovalTypeList = objApprovalTypes.GetApprovalTypes("", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Me.ddApprovalType.DataSource = objApprovalTypeList
        Me.ddApprovalType.DataValueField = "ApprovalTypeId"
        Me.ddApprovalType.DataTextField = "Name"
        Me.ddApprovalType.DataBind()
    End Sub
    ''' <summary>
    ''' Selects the type list item whose value matches the loaded detail's ApprovalTypeId string. A
    ''' detail whose id is Guid.Empty (nothing loaded) leaves the selection unchanged.
    ''' </summary>
    Private Sub SetApprovalTypeDropdown()
        '-- Set Dropdown
        If Not objApprovalDetial.ApprovalDetialId = Nothing Then
            For i = 0 To Me.ddApprovalType.Items.Count() - 1
                If objApprovalDetial.ApprovalTypeId.ToString = ddApprovalType.Items(i).Value Then
                    Me.ddApprovalType.SelectedIndex = i
                    Me.ddApprovalType.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Fills the specific-employee list with employees of the signed-in account. Apart from that
    ''' account id, the long argument list passes only empty strings, zeros, False and the
    ''' #1/1/1900# date.
    ''' </summary>
    Private Sub ApprovalBySpecficEmployDropDown()

        Dim objApprovalBySpecficEmploy As New TTS.Employee
        Dim objApprovalBySpecficEmploys As New TTS.Employees
        Dim objApprovalBySpecfficEmployList As New ArrayList

        Try
            objApprovalBySpecfficEmployList = objApprovalBySpecficEmploys.GetEmployees(True, "", "", "", "", "", "", "", "", "", "", #1/1/1900#,
                                                                                       "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString, 0,
                                                                                       "", "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, False,
                                                                                       "", "", "", 0D, "", 0D, #1/1/1900#, #1/1/1900#, "", False,
                                                                                       "", "", "", #1/1/1900#, "", #1/1/1900#,
                                                                                       "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Me.ddSpecficEmployee.DataSource = objApprovalBySpecfficEmployList
        Me.ddSpecficEmployee.DataValueField = "EmployeeId"
        Me.ddSpecficEmployee.DataTextField = "FullName"
        Me.ddSpecficEmployee.DataBind()
    End Sub
    ''' <summary>
    ''' Same matching as SetApprovalTypeDropdown, against ApprovalBySpecficEmployee. If no item
    ''' matches, the previous selection stays.
    ''' </summary>
    Private Sub SetApprovalBySpecficEmployDropdown()
        '-- Set Dropdown
        If Not objApprovalDetial.ApprovalDetialId = Nothing Then
            For i = 0 To Me.ddSpecficEmployee.Items.Count() - 1
                If objApprovalDetial.ApprovalBySpecficEmployee.ToString = ddSpecficEmployee.Items(i).Value Then
                    Me.ddSpecficEmployee.SelectedIndex = i
                    Me.ddSpecficEmployee.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fills the client-employee list for the signed-in account. Values are ClientEmployeeId GUID
    ''' strings, which DropDownValue later parses.
    ''' </summary>
    Private Sub ApprovalbyClientEmployDropDown()

        Dim objApprovalbyClientEmploy As New TTS.ClientEmployee
        Dim objApprovalbyClientEmploys As New TTS.ClientEmployees
        Dim objApprovalbyClientEmployList As New ArrayList

        Try
            objApprovalbyClientEmployList = objApprovalbyClientEmploys.GetClientEmployees(True, "", "", "", "", "", "", "", "", "", "",
                                                                                         #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "",
                                                                                         Session("ses_objEmployee").AccountId.ToString,
                                                                                         "", "", "", "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Me.ddSpecificClientEMployee.DataSource = objApprovalbyClientEmployList
        Me.ddSpecificClientEMployee.DataValueField = "ClientEmployeeId"
        Me.ddSpecificClientEMployee.DataTextField = "FullName"
        Me.ddSpecificClientEMployee.DataBind()
    End Sub
    ''' <summary>
    ''' Same matching as SetApprovalTypeDropdown, against the detail's ApprovalbyClientEmployee
    ''' value.
    ''' </summary>
    Private Sub SetApprovalbyClientEmployDropdown()
        '-- Set Dropdown
        If Not objApprovalDetial.ApprovalDetialId = Nothing Then
            For i = 0 To Me.ddSpecificClientEMployee.Items.Count() - 1
                If objApprovalDetial.ApprovalbyClientEmployee.ToString = ddSpecificClientEMployee.Items(i).Value Then
                    Me.ddSpecificClientEMployee.SelectedIndex = i
                    Me.ddSpecificClientEMployee.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Loads the details of the current approval into the shared dt and binds the grid without any
    ''' sort or filter. The last argument is True only when no approval id is known yet.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = objApprovalDetials.GetApprovalDetialDataTable(True, "", strApprovalId, "", "", "", 0, "", #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "",
                                                     Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "",
                                                     strField,
                                                     strJoin,
                                                     IIf(strApprovalId.Length = 0, True, False)
                                                     )

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Me.Grd.DataSource = dt
        Me.Grd.DataBind()

        ' An empty result shows the "no record" label instead of leaving a blank grid.
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Approval Detial found)"
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The data source is not kept across postbacks, so paging re-queries through BindGrid. This
    ''' keeps any stored sort, but drops a search filter and clears the search box.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()

        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' The selected row's data key is the detail id. SetValue loads it into the form, and ViewState
    ''' keeps it for the Update and Delete handlers on later postbacks.
    ''' </summary>
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging

        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)
        Me.ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString

        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Clicking the same column toggles the direction; a different column starts at ascending. For
    ''' example, SequenceOrder, then SequenceOrder again, gives " ASC" and then " DESC". The leading
    ''' space lets the direction be appended straight to the column name.
    ''' </summary>
    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting
        If Me.ViewState("sortExpr") = e.SortExpression Then
            If Not Me.ViewState("sortExprType") Is Nothing Then
                If Me.ViewState("sortExprType") = " DESC" Then
                    Me.ViewState("sortExprType") = " ASC"
                ElseIf Me.ViewState("sortExprType") = " ASC" Then
                    Me.ViewState("sortExprType") = " DESC"
                End If
            End If
        Else
            Me.ViewState("sortExprType") = " ASC"
        End If
        Me.ViewState("sortExpr") = e.SortExpression

        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()

        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Re-queries the details. When a sort was stored, the result becomes "column direction", for
    ''' example "SequenceOrder DESC"; otherwise the table's default view is returned.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dv As DataView = New DataView

        Try
            dt = objApprovalDetials.GetApprovalDetialDataTable(True, "", strApprovalId, "", "", "", 0, "", #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "",
                                                     Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "",
                                                     strField,
                                                     strJoin,
                                                     IIf(strApprovalId.Length = 0, True, False)
                                                     )
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        If Not Me.ViewState("sortExpr") Is Nothing Then
            dv = New DataView
            dv.Table = dt
            dv.Sort = Me.ViewState("sortExpr") & Me.ViewState("sortExprType")
            BindGrid = dv
        Else
            BindGrid = dt.DefaultView
        End If
    End Function

    ''' <summary>
    ''' Search variant. It re-queries the details and filters the view by type name and, if the text
    ''' holds digits, by sequence order. The stored sort is not applied to these results.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dv As DataView = New DataView
        Dim Id As Integer

        Try
            dt = objApprovalDetials.GetApprovalDetialDataTable(True, "", strApprovalId, "", "", "", 0, "", #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "",
                                                     Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "",
                                                     strField,
                                                     strJoin,
                                                     IIf(strApprovalId.Length = 0, True, False)
                                                     )
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        dv = New DataView
        dv.Table = dt
        dv.Sort = String.Empty

        ' Filter Condition
        Dim strInput As String = strSearch
        ' Keeps only the digits of the search text. For example, "Step 2a" gives "2", so Id = 2.
        ' Text without digits gives "", TryParse fails, and only the name condition is used.
        ' Digits too large for Int32 fail the same way.
        Dim objAlphaPattern As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("[^0-9]")
        strInput = objAlphaPattern.Replace(strInput, "")
        Dim bHasId As Boolean = Int32.TryParse(strInput, Id)

        ' Escapes the text for a DataView LIKE pattern: "[", "]", "*" and "%" are each wrapped in
        ' brackets so they match literally, and single quotes are doubled. For example, 50%
        ' becomes 50[%].
        Dim strFilterSearch As String = System.Text.RegularExpressions.Regex.Replace(strSearch, "[\[\]\*%]", "[$0]").Replace("'", "''")

        ' For "Step 2a" the filter reads: ApprovalTypeName LIKE '%Step 2a%' Or SequenceOrder In
        ' (2).
        dv.RowFilter = "ApprovalTypeName LIKE '%" & strFilterSearch & "%'" &
                       If(bHasId, " Or SequenceOrder In (" & Id & ")", "")
        BindGrid = dv
    End Function

    ''' <summary>
    ''' Returns the form to "new detail" mode. It clears the stored detail id so Update and Delete
    ''' do nothing, and shows only the Save button.
    ''' </summary>
    Private Sub ClearValue()
        Me.ddApprovalType.SelectedIndex = -1
        Me.ddSpecficEmployee.SelectedIndex = -1
        Me.ddSpecificClientEMployee.SelectedIndex = -1
        Me.txtSequenceOrder.Text = ""

        Me.Grd.SelectedIndex = -1
        Me.ViewState("IDExpr") = Nothing
        imgSave.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
    End Sub

    ''' <summary>
    ''' Loads a detail into the form for editing and switches the buttons to edit mode. The
    ''' Set...Dropdown helpers rely on objApprovalDetial being filled first.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        Try
            objApprovalDetial = objApprovalDetials.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Call SetApprovalTypeDropdown()
        Call SetApprovalBySpecficEmployDropdown()
        Call SetApprovalbyClientEmployDropdown()

        ' A sequence order of 0 is shown as an empty box. GetValuse turns an empty box back into
        ' 0, so the round trip is stable.
        txtSequenceOrder.Text = IIf(objApprovalDetial.SequenceOrder = 0, "", objApprovalDetial.SequenceOrder)

        imgSave.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True

        ' The type name is JavaScript-encoded before it goes inside the quoted confirm text. If
        ' the user cancels the dialog, the delete postback does not happen.
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete Approval Detial named " & HttpUtility.JavaScriptStringEncode(objApprovalDetial.ApprovalType.Name) & " ?')"

    End Sub

    ''' <summary>
    ''' Empty search text rebinds the plain, possibly sorted, list; any other text uses the
    ''' filtering overload.
    ''' </summary>
    Private Sub btnSearch_Click(sender As Object, e As System.EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If
        Grd.DataBind()

        ClearValue()
    End Sub

    Private Sub btnback_Click(sender As Object, e As System.EventArgs) Handles btnback.Click

        Response.Redirect("Approval.aspx")

    End Sub

    ''' <summary>
    ''' Only acts while a detail is selected. It reloads that detail from the database so the type
    ''' check compares against the stored type, not the form's.
    ''' </summary>
    Private Sub imgupdate_Click(sender As Object, e As System.EventArgs) Handles imgupdate.Click

        If Not Me.ViewState("IDExpr") Is Nothing Then

            Try
                objApprovalDetial = objApprovalDetials.GetById(Me.ViewState("IDExpr").ToString)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try

            '1. check old ApprovalTypeID with new selectedApprovalTypeID not equal
            '2. check call function CheckApprovalType "old"
            If Not (objApprovalDetial.ApprovalTypeId.ToString = ddApprovalType.SelectedItem.Value) And
                CheckApprovalType() = False Then
                LabApprovalType.Visible = True
            Else
                'SAVE HEADER
                Call GetValueAccount()
                Call SaveValuesAccount()

                'SAVE DETIAL
                Call GetValuse(True)
                Call SaveValues()
                objApproval.Name = GetApprovalName()

                'FOR SAVE APPROVAL NAME
                Call SaveValuesAccount()

                ClearValue()
                Call DataGrid()
                txtName.Text = objApproval.Name

                Grd.Focus()
            End If


        End If
    End Sub

    ''' <summary>
    ''' Discards the current selection and returns the form to "new detail" mode without saving.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As System.EventArgs) Handles btnCancel.Click
        ClearValue()
    End Sub

    ''' <summary>
    ''' Sets the selected detail's status through SetStatusGUID to a fixed status id, then saves the
    ''' returned object. The approval name is rebuilt and saved after that change.
    ''' </summary>
    Private Sub imgDelete_Click(sender As Object, e As System.EventArgs) Handles imgDelete.Click
        If Not Me.ViewState("IDExpr") Is Nothing Then
            Try
                objApprovalDetial = objApprovalDetials.SetStatusGUID(Me.ViewState("IDExpr").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try

            'SAVE DETIAL
            Call SaveValues()

            'FOR SAVE APPROVAL NAME
            objApproval.Name = GetApprovalName()
            Call SaveValuesAccount()

            ClearValue()
            Call DataGrid()
            txtName.Text = objApproval.Name
            Grd.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Rejects a type that already exists on this approval. For a new approval CheckApprovalType
    ''' always passes, because it has no details yet.
    ''' </summary>
    Private Sub imgSave_Click(sender As Object, e As System.EventArgs) Handles imgSave.Click

        If CheckApprovalType() = True Then ' Call boolean CheckApprovalType()

            'Save Header Account and Call "Save" Function "GetValueAccount/ SaveValuesAccount"
            Call GetValueAccount()
            Call SaveValuesAccount()

            'Save Detial Account and Call "Save" Function "GetValue/ SaveValues"
            Call GetValuse()
            Call SaveValues()

            ' Stores the approval id so Page_Load reloads this approval on later postbacks, even
            ' for an approval created by this click.
            Me.ViewState("IDAPPROVAL") = objApproval.ApprovalId.ToString
            strApprovalId = Me.ViewState("IDAPPROVAL")
            ' The name can only be built once the new detail is saved, which is why the header is
            ' saved a second time.
            objApproval.Name = GetApprovalName()
            Call SaveValuesAccount()


            ClearValue()
            Call DataGrid()
            txtName.Text = objApproval.Name
            Grd.Focus()
        Else
            'Out of function call label Validation
            LabApprovalType.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Returns True when there is no approval id yet, or when no detail of this approval already
    ''' uses the selected type. Any existing match returns False.
    ''' </summary>
    Private Function CheckApprovalType() As Boolean
        Dim bIsOK As Boolean = False

        If strApprovalId.Length = 0 Then
            bIsOK = True
        Else
            Dim objApprovalDetialList As New ArrayList
            Dim objApprovalDetial As New TTS.ApprovalDetial
            objApprovalDetialList = objApprovalDetials.GetApprovalDetials(True, "", strApprovalId, ddApprovalType.SelectedItem.Value, "", "", 0, "",
                                                            #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "",
                                                            Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "")
            If objApprovalDetialList.Count = 0 Then
                bIsOK = True
            End If
        End If

        Return bIsOK

    End Function

    ''' <summary>
    ''' Fills the header for saving. An existing approval gets modification stamps and a name
    ''' rebuilt from its details. A new one gets a fixed status id and creation stamps. The Name
    ''' textbox is never read here.
    ''' </summary>
    Private Sub GetValueAccount()

        If strApprovalId.Length > 0 Then
            ' Times are converted to the employee's time zone. FindSystemTimeZoneById throws if
            ' the session's zone id is not known to the system.
            objApproval.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objApproval.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objApproval.Name = GetApprovalName()
        Else
            objApproval.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            objApproval.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objApproval.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objApproval.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End If

        objApproval.IsTimeOff = chkIsTimeOff.Checked
        objApproval.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
    End Sub

    ''' <summary>
    ''' Builds the approval name by joining the type names of its details, each followed by "
    ''' &gt;&gt; ". For example, types "Manager" and "Client" give "Manager &gt;&gt; Client &gt;&gt;
    ''' ". An approval with no details gives "".
    ''' </summary>
    Private Function GetApprovalName() As String

        Dim objApprovalDetialList As New ArrayList
        Dim objApprovalDetial As New TTS.ApprovalDetial
        Dim strName As String = ""

        objApprovalDetialList = objApprovalDetials.GetApprovalDetials(True, "", objApproval.ApprovalId.ToString, "", "", "", 0, "",
                                                            #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "",
                                                            Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "")

        Dim i As Integer = 0
        For Each objApprovalDetial In objApprovalDetialList
            strName = strName & objApprovalDetial.ApprovalType.Name & " >> "
        Next

        Return strName
    End Function

    ''' <summary>
    ''' Keeps the returned object so ApprovalId from a first save is available to the next steps.
    ''' Only TTS.TSException is caught and redirected; other exceptions propagate.
    ''' </summary>
    Private Sub SaveValuesAccount()
        Try
            objApproval = objApprovals.Save(objApproval, True, True)
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
    ''' <summary>
    ''' Fills objApprovalDetial from the form. When a grid row is selected, the stored id marks the
    ''' detail as an existing record; otherwise the creation fields are set for a new one.
    ''' </summary>
    Private Sub GetValuse(Optional bEdit As Boolean = False)

        If Not Me.ViewState("IDExpr") Is Nothing Then
            objApprovalDetial.ApprovalDetialId = New Guid(Me.ViewState("IDExpr").ToString)


            ' When the loaded status differs from the fixed id, SetStatusGUID is called and its
            ' returned object replaces objApprovalDetial. The remaining assignments then apply to
            ' that returned object.
            If objApprovalDetial.StatusId <> New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968") Then
                objApprovalDetial = objApprovalDetials.SetStatusGUID(Me.ViewState("IDExpr").ToString, "ac0122d5-3eb2-4d37-adc4-ec6210805968")
            End If

            objApprovalDetial.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objApprovalDetial.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)


        Else
            objApprovalDetial.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            objApprovalDetial.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objApprovalDetial.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objApprovalDetial.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

        End If
        objApprovalDetial.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        ' Links the detail to the header. This relies on SaveValuesAccount having run first so the
        ' approval id is set.
        objApprovalDetial.ApprovalId = objApproval.ApprovalId
        objApprovalDetial.ApprovalTypeId = DropDownValue(ddApprovalType)
        objApprovalDetial.ApprovalBySpecficEmployee = DropDownValue(ddSpecficEmployee)
        objApprovalDetial.ApprovalbyClientEmployee = DropDownValue(ddSpecificClientEMployee)


        ' A blank box is stored as 0, the value SetValue shows as blank.
        objApprovalDetial.SequenceOrder = IIf(txtSequenceOrder.Text = "", 0, txtSequenceOrder.Text)
    End Sub

    Private Sub SaveValues()
        Try
            objApprovalDetials.Save(objApprovalDetial, False, True)
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Parses the selected item's value as a GUID. An empty list returns Guid.Empty, the default
    ''' value of the function's result. A non-GUID value throws FormatException.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        If dd.Items.Count > 0 Then
            DropDownValue = New Guid(dd.SelectedItem.Value)
        End If
    End Function
    ''' <summary>
    ''' Sends the current approval's details, without the id column, as a DataGrid rendered to HTML
    ''' and served with a Word content type and a .doc name. Response.End stops the rest of the page
    ''' from rendering into the file.
    ''' </summary>
    Private Sub btnWord_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        Dim response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        response.Clear()
        response.Charset = ""
        response.ContentType = "application/vnd.ms-word "
        response.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                Dim grid As New DataGrid
                Try
                    grid.DataSource = objApprovalDetials.GetApprovalDetialDataTable(True, "", strApprovalId, "", "", "", 0, "", #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "",
                                                             Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "",
                                                             strFieldWithoutId,
                                                             strJoin,
                                                             IIf(strApprovalId.Length = 0, True, False)
                                                             )
                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")
                End Try

                grid.DataBind()
                grid.RenderControl(hw)
                response.Write(sw.ToString())
                response.End()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Same HTML table as the Word export, served with an Excel content type and an .xls file name.
    ''' </summary>
    Private Sub btnExcel_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click

        Dim response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        response.Clear()
        response.Charset = ""
        response.ContentType = "application/vnd.ms-excel"
        response.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                Dim grid As New DataGrid
                Try
                    grid.DataSource = objApprovalDetials.GetApprovalDetialDataTable(True, "", strApprovalId, "", "", "", 0, "", #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "",
                                                             Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "",
                                                             strFieldWithoutId,
                                                             strJoin,
                                                             IIf(strApprovalId.Length = 0, True, False)
                                                             )
                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")
                End Try

                grid.DataBind()
                grid.RenderControl(hw)
                response.Write(sw.ToString())
                response.End()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Renders the same HTML table and parses it with iTextSharp's HTMLWorker into an A4 document.
    ''' The margins are 10 points on three sides and 0 at the bottom. The PDF is written straight to
    ''' the response stream.
    ''' </summary>
    Private Sub btnPDF_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click

        Dim response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        response.Clear()
        response.Charset = ""
        response.ContentType = "application/pdf"
        response.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                Dim grid As New DataGrid
                Try
                    grid.DataSource = objApprovalDetials.GetApprovalDetialDataTable(True, "", strApprovalId, "", "", "", 0, "", #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "",
                                                             Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "",
                                                             strFieldWithoutId,
                                                             strJoin,
                                                             IIf(strApprovalId.Length = 0, True, False)
                                                             )
                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")
                End Try

                grid.DataBind()
                grid.RenderControl(hw)
                Dim sr As StringReader = New StringReader(sw.ToString())
                Dim pdfDoc As Document = New Document(PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As HTMLWorker = New HTMLWorker(pdfDoc)
                ' The writer must be attached before Open, so the parsed content streams into the
                ' response as it is added.
                PdfWriter.GetInstance(pdfDoc, response.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()
                response.Flush()
                response.End()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Writes one header row of column names, then one line per detail row. Every field is quoted
    ''' and followed by a comma, and each line ends in CRLF.
    ''' </summary>
    Private Sub btnCSV_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        Dim dt2 As New DataTable
        Dim sb As New StringBuilder

        Try
            dt2 = objApprovalDetials.GetApprovalDetialDataTable(True, "", strApprovalId, "", "", "", 0, "", #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "",
                                                             Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "",
                                                             strFieldWithoutId,
                                                             strJoin,
                                                             IIf(strApprovalId.Length = 0, True, False)
                                                             )
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        For k As Integer = 0 To dt2.Columns.Count - 1
            'add separator
            sb.Append(CsvField(dt2.Columns(k).ColumnName) + ","c)
        Next
        'append new line 
        sb.Append(vbCr & vbLf)
        For i As Integer = 0 To dt2.Rows.Count - 1
            For k As Integer = 0 To dt2.Columns.Count - 1
                'add separator
                sb.Append(CsvField(dt2.Rows(i)(k).ToString()) + ","c)
            Next
            'append new line 
            sb.Append(vbCr + vbLf)
        Next
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.End()
    End Sub

    ''' <summary>
    ''' Wraps a value in double quotes and doubles any quote inside it. For example, He said "hi"
    ''' becomes "He said ""hi""", so commas and quotes stay inside one field.
    ''' </summary>
    Private Function CsvField(ByVal strValue As String) As String
        Return """" & strValue.Replace("""", """""") & """"
    End Function


    ''' <summary>
    ''' Enables the specific-employee list for one fixed type id and the client-employee list for
    ''' another. Any other type disables both, so at most one person list is active.
    ''' </summary>
    Private Sub ddApprovalType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddApprovalType.SelectedIndexChanged

        If Me.ddApprovalType.SelectedValue = "9d0d9ba4-a49d-4c53-89a9-d3df4137a3d3" Then
            ddSpecficEmployee.Enabled = True
            ddSpecificClientEMployee.Enabled = False
        ElseIf Me.ddApprovalType.SelectedValue = "2fc7a72f-3c2e-4839-94b4-a9852bbbe776" Then
            ddSpecficEmployee.Enabled = False
            ddSpecificClientEMployee.Enabled = True

        Else
            ddSpecficEmployee.Enabled = False
            ddSpecificClientEMployee.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' Saves only the header, for example after the time-off flag changes. For a new approval this
    ''' creates the record with no details and stores its id in ViewState for later postbacks.
    ''' </summary>
    Private Sub btnUpdateApproval_Click(sender As Object, e As EventArgs) Handles btnUpdateApproval.Click

        'SAVE HEADER to update approval Name
        Call GetValueAccount()
        Call SaveValuesAccount()
        Me.ViewState("IDAPPROVAL") = objApproval.ApprovalId.ToString
        strApprovalId = Me.ViewState("IDAPPROVAL")
        LabUpdateApproval.Visible = True

    End Sub
End Class
