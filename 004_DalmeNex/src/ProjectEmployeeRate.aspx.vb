Imports TTS

''' <summary>
''' Code-behind for the page that edits one project's employee rates. It uses ViewState("IDExpr") to
''' hold the id of the existing rate for the selected work type. When IDExpr is set, the grid shows
''' that rate's saved details. When it is empty, the grid shows a blank row for each employee of the
''' account, and saving creates a new rate.
''' </summary>
Public Class ProjectEmployeeRate
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' The rate being edited. LoadProjectEmployeeRate replaces it with the stored rate for the
    ''' selected work type, and SaveValues replaces it with the object that Save returns. The
    ''' details saved afterwards take its ProjectEmployeeRateId.
    ''' </summary>
    Dim objProjectEmployeeRate As New TTS.ProjectEmployeeRate
    Dim objProjectEmployeeRates As New TTS.ProjectEmployeeRates
    Dim objProject As New TTS.Project
    Dim objProjects As New TTS.Projects
    Dim bSetStatusEnabeDisable As Boolean = True

    Dim dt As New DataTable

    Private strProjectId As String = ""

    Dim objEmployee As New TTS.Employee
    Dim objEmployees As New TTS.Employees

    ''' <summary>
    ''' Employees of the signed-in account. DataGridProjectEmployee fills it only when no rate
    ''' exists for the selected work type, so that it can build one blank detail row per employee.
    ''' </summary>
    Dim colProjectEmployees As New ArrayList

    Dim objProjectEmployeeRateDetails As New TTS.ProjectEmployeeRateDetails
    ''' <summary>
    ''' The details of the current rate, bound to grdProjectEmployee when IDExpr is set.
    ''' </summary>
    Dim colProjectEmployeeRateDetails As New ArrayList

    ''' <summary>
    ''' The column list and the three LEFT OUTER JOIN fragments below describe a rate query that
    ''' pulls in working type, status and employee name. The joins are outer, so rates that have no
    ''' status, work type or employee still produce a row.
    ''' </summary>
    Private strField() As String = New String() {"tblProjectEmployeeRate.ProjectEmployeeRateId", "tblWorkingType.Name", "tblStatus.Name as StatusName", "tblEmployee.FirstName + ' ' + tblEmployee.LastName as EmployeeName"}
    Private strFieldWithoutId() As String = New String() {"tblProjectEmployeeRate.Name", "tblStatus.Name as StatusName"}
    Private strJoin() As String = New String() {" LEFT OUTER JOIN tblStatus on tblProjectEmployeeRate.StatusId = tblStatus.StatusId", "LEFT OUTER JOIN tblWorkingType on tblProjectEmployeeRate.WorkingTypeId = tblWorkingType.WorkingTypeId", "LEFT OUTER JOIN tblEmployee on tblProjectEmployeeRate.EmployeeId = tblEmployee.EmployeeId"}


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        '---to ensure that security has not been breached ---
        If Session("ses_object_type") Is Nothing Then
            ' A missing session object means nobody is signed in, so the request is sent to the
            ' login page before any project data is read.
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        ' The ProjectId comes from the query string. Later code uses it for the project lookup,
        ' the breadcrumb link, every saved rate and detail, and the history links.
        Me.strProjectId = Request.QueryString("ProjectId")
        '---to ensure that ProjectId Not Empty cause if Empty then return new ProjectId
        If Me.strProjectId = Nothing Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        '---- load object by data---------
        Try
            ' Any failure to load the project is stored in the session for ErrorPage.aspx, and the
            ' browser is redirected there.
            Me.objProject = Me.objProjects.GetById(Me.strProjectId)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' The project must belong to the signed-in employee's account. Otherwise the response
        ' stops here, so a ProjectId from another account cannot be viewed or edited.
        If Me.objProject.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        '--------------------------

        LoadTag()
        ' This sits outside the IsPostBack check, so the table script is registered on every
        ' request, postbacks included.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        ' The breadcrumb, menu, work-type list and grid are built only on the first request. On
        ' postbacks the controls keep their state, so the grid the user edited is still there when
        ' imgupdate_Click reads it.
        If Not IsPostBack Then
            Dim tagMenu As NavigationTag = CType(Page.FindControl("tagNavigation"), NavigationTag)
            With tagMenu
                .AddLink("Project", "Project.aspx")
                .AddLink("Project Employee Rates", "ProjectEmployeeRate.aspx?projectId=" + strProjectId)
            End With
            Dim tagMenu1 As MenuTag = CType(Page.FindControl("tagMenu"), MenuTag)
            With tagMenu1
                .strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
                .strMenuItem = "Project"
            End With

            '--------------load DropDown controls
            WorkTypeDropDown()
            ' This must run after WorkTypeDropDown, because the rate lookup filters on
            ' ddWorkType.SelectedItem.
            DataGridProjectEmployee()
            '---------------
        End If
        ' Every request first hides all date-error labels. imgupdate_Click runs after Load and
        ' re-shows only the labels whose rows are out of range.
        DateLabel()
        ' The update message starts hidden on every request, and only a successful save turns it
        ' on.
        lblUpdateMessage.Visible = False
    End Sub

    ''' <summary>
    ''' Sets the page privileges and uses the project name in the header and form titles. It needs
    ''' objProject, so Page_Load calls it only after the project has been loaded.
    ''' </summary>
    Private Sub LoadTag()
        Dim tagStartTags As StartTags = CType(Page.FindControl("tagStartTags"), StartTags)
        tagStartTags.SetFilePrivileges()
        Dim tagHeader As HeaderTag = CType(Page.FindControl("tagHeader"), HeaderTag)
        tagHeader.strHeader = objProject.ProjectName & "  Employee Rates "
        Dim tagFomA As FormTagA = CType(Page.FindControl("tagFormA"), FormTagA)
        tagFomA.strHeader = objProject.ProjectName & "  Employee Rate "
    End Sub

    ''' <summary>
    ''' Fills ddWorkType with the working types that belong to the signed-in account. The option
    ''' value is WorkingTypeId, which later becomes the WorkTypeId on the rate, on its history and
    ''' in the history links.
    ''' </summary>
    Private Sub WorkTypeDropDown()

        ' to display sorted list of Employee Type in ddWorkType drop down control in proper order

        'Use method GetWorkingTypes of class WorkType that 
        'Returns list of Working Types sorted by Working Type name.
        Dim objWorkingType As New TTS.WorkingType
        Dim objWorkingTypes As New TTS.WorkingTypes
        Dim colWorkingTypes As New ArrayList  'store all the working types

        ' Use GetWorkingTypes Method to Get all Working Types that belongs to Specific AccountId not Employee AccountId.
        colWorkingTypes = objWorkingTypes.GetWorkingTypes(True, "", 0, _
                                                              "", "", 0, _
                                                              "", #1/1/1900#, #1/1/1900#, _
                                                              "", #1/1/1900#, "", _
                                                              Session("ses_objEmployee").AccountId.ToString(), "", "")
        ' The list is bound straight to the returned ArrayList, so each item must expose
        ' WorkingTypeId and Name properties for the value and text fields below.
        ddWorkType.DataSource = colWorkingTypes
        ddWorkType.DataValueField = "WorkingTypeId"
        ddWorkType.DataTextField = "Name"
        ddWorkType.DataBind()

    End Sub
    ''' <summary>
    ''' Loads one rate by id and selects its work type in ddWorkType. A load failure goes to
    ''' ErrorPage.aspx.
    ''' </summary>
    Private Sub SetValue(ByVal nID As String)
        '---to set the values of data using the SELECT stored procedure ---
        Try
            Me.objProjectEmployeeRate = Me.objProjectEmployeeRates.GetById(nID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        '-------------------------------------------------------- 

        '--- pass the variables to the controls ---
        ddWorkType.SelectedValue = objProjectEmployeeRate.WorkTypeId.ToString()
        imgupdate.Visible = True
    End Sub

    ''' <summary>
    ''' Forgets the current rate id, so the next grid load decides again whether a rate exists for
    ''' the newly selected work type.
    ''' </summary>
    Private Sub ClearValue()
        ViewState("IDExpr") = Nothing
        imgupdate.Visible = True
    End Sub

    ''' <summary>
    ''' Saves the page in a fixed order. The dates are validated first, then the rate is saved, and
    ''' only then the details, because every detail takes
    ''' objProjectEmployeeRate.ProjectEmployeeRateId from the rate that SaveValues returned. If any
    ''' row fails the date check, nothing is saved and the error labels stay visible.
    ''' </summary>
    Private Sub imgupdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgupdate.Click

        If CheckDate() = False Then
            If ViewState("IDExpr") IsNot Nothing Then
                Try
                    ' The stored rate is reloaded first, so that GetValuse changes only the fields
                    ' it sets and keeps the rest of the saved record.
                    Me.objProjectEmployeeRate = Me.objProjectEmployeeRates.GetById(ViewState("IDExpr").ToString())
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
            End If

            GetValuse()

            SaveValues()
            SaveProjectEmployeeRateDetails()
            lblUpdateMessage.Visible = True
            DataGridProjectEmployee()
            ' On success the user leaves for the project list, so the message and rebind just
            ' above are not seen on this page.
            Response.Redirect("Project.aspx")
        End If

    End Sub

    ''' <summary>
    ''' Returns True when any grid row has a start date before the project's StartDate, or an end
    ''' date after its DueDate. It also shows the label for each failing date. A blank text box is
    ''' skipped, so a row with no dates always passes.
    ''' </summary>
    Public Function CheckDate() As Boolean
        Dim flag = False

        For i As Integer = 0 To grdProjectEmployee.Items.Count - 1 Step 1

            Dim txtStartDate As TextBox = CType(grdProjectEmployee.Items.Item(i).FindControl("txtStartDate"), TextBox)
            Dim txtEndDate As TextBox = CType(grdProjectEmployee.Items.Item(i).FindControl("txtEndDate"), TextBox)

            ' We use label so in label we put normal text without Html
            Dim lblStartDate As Label = CType(grdProjectEmployee.Items.Item(i).FindControl("lblStartDate"), Label)
            Dim lblEndDate As Label = CType(grdProjectEmployee.Items.Item(i).FindControl("lblEndDate"), Label)

            ' AndAlso stops CDate from being called on an empty text box.
            If (txtStartDate.Text.Length > 0) AndAlso CDate(txtStartDate.Text) < objProject.StartDate Then
                flag = True
                lblStartDate.Visible = True
            End If

            If (txtEndDate.Text.Length > 0) AndAlso CDate(txtEndDate.Text) > objProject.DueDate Then
                flag = True
                lblEndDate.Visible = True
            End If
        Next i
        Return flag
    End Function
    ''' <summary>
    ''' Hides the start-date and end-date error labels in every grid row. Page_Load calls it each
    ''' time, so errors from an earlier attempt do not carry over.
    ''' </summary>
    Public Sub DateLabel()
        Dim flag = False

        For i As Integer = 0 To grdProjectEmployee.Items.Count - 1 Step 1

            ' We use label so in label we put normal text without Html
            Dim lblStartDate As Label = CType(grdProjectEmployee.Items.Item(i).FindControl("lblStartDate"), Label)
            Dim lblEndDate As Label = CType(grdProjectEmployee.Items.Item(i).FindControl("lblEndDate"), Label)

            lblStartDate.Visible = False
            lblEndDate.Visible = False
        Next i
    End Sub
    ''' <summary>
    ''' Copies page state into objProjectEmployeeRate. With an IDExpr it stamps the record as
    ''' modified: it sets the id, the modification time in the employee's time zone, and the
    ''' modifier. Without one it gives the new rate its initial status and status-change time. Work
    ''' type, project, creator and account are set in both cases.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)
        'Values for EmployeeRate
        If ViewState("IDExpr") IsNot Nothing Then
            objProjectEmployeeRate.ProjectEmployeeRateId = New Guid(ViewState("IDExpr").ToString())
            ' Now() is converted into the employee's own time zone, whose id is read from the
            ' session's Timezone.TimeZoneValue.
            objProjectEmployeeRate.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objProjectEmployeeRate.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString())
        Else
            objProjectEmployeeRate.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            objProjectEmployeeRate.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End If

        ' The work type comes from the current drop-down selection, so the rate is saved under
        ' whichever work type is shown when the user clicks update.
        objProjectEmployeeRate.WorkTypeId = New Guid(ddWorkType.SelectedValue)
        objProjectEmployeeRate.ProjectId = New Guid(Me.strProjectId)

        objProjectEmployeeRate.CreatedById = Session("ses_objEmployee").EmployeeId
        objProjectEmployeeRate.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString())
    End Sub
    Private Sub SaveValues()
        Try
            ' The object that Save returns replaces the page copy. Only TTS.TSException is sent to
            ' ErrorPage.aspx; any other exception propagates.
            Me.objProjectEmployeeRate = Me.objProjectEmployeeRates.Save(Me.objProjectEmployeeRate, True, True)
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    Private Sub btnback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        Response.Redirect("Project.aspx")
    End Sub

    ''' <summary>
    ''' Looks up the rates for the selected work type, this project and this account, and keeps the
    ''' first match. If there is no match, IDExpr is left as it was. After ClearValue, or on the
    ''' first request, it is Nothing, and the page treats the rate as new.
    ''' </summary>
    Private Sub LoadProjectEmployeeRate()
        Dim colProjectEmployeeRates As New ArrayList

        colProjectEmployeeRates = objProjectEmployeeRates.GetProjectEmployeeRates(True, "", ddWorkType.SelectedItem.Value, strProjectId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "")

        If colProjectEmployeeRates.Count > 0 Then
            '---load the first rate for the selected work type
            Me.objProjectEmployeeRate = colProjectEmployeeRates.Item(0)
            ' The id is stored as a string in ViewState, so it survives to the postback where
            ' imgupdate_Click and SaveProjectEmployeeRateDetails read it.
            ViewState("IDExpr") = objProjectEmployeeRate.ProjectEmployeeRateId.ToString()
        End If
    End Sub

    ''' <summary>
    ''' Rebinds grdProjectEmployee. When a rate exists, the grid shows that rate's saved details.
    ''' Otherwise it shows one unsaved detail per account employee, each carrying only AccountId,
    ''' EmployeeId and the default status. After binding, each row's two currency lists are filled
    ''' and preselected.
    ''' </summary>
    Private Sub DataGridProjectEmployee()
        LoadProjectEmployeeRate()

        If ViewState("IDExpr") IsNot Nothing Then

            ' The rate id from ViewState is passed as the filter, so only details of the current
            ' rate come back.
            colProjectEmployeeRateDetails = objProjectEmployeeRateDetails.GetProjectEmployeeRateDetails(True, "", ViewState("IDExpr").ToString(), "", 0D, 0D, "", "", #1/1/1900#, #1/1/1900#, _
                                                                                                        "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), False, _
                                                                                                        "", "", "", "", "", "", "", "")
            grdProjectEmployee.DataSource = colProjectEmployeeRateDetails
        Else
            Dim colProjectEmployeeRateDetail As New ArrayList
            Dim objProjectEmployeeRateDetail As TTS.ProjectEmployeeRateDetail

            colProjectEmployees = objEmployees.GetEmployees(True, "", "", "", "", "", "", "", "", "", "", #1/1/1900#, _
                                                          "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString(), 0, _
                                                          "", "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, _
                                                          "", "", "", 0D, "", 0D, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, _
                                                          "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
            ' The page-level objEmployee serves as the loop variable. After the loop it holds the
            ' last employee in the list.
            For Each objEmployee In colProjectEmployees
                objProjectEmployeeRateDetail = New TTS.ProjectEmployeeRateDetail()
                objProjectEmployeeRateDetail.AccountId = objEmployee.AccountId
                objProjectEmployeeRateDetail.EmployeeId = objEmployee.EmployeeId
                ' Each blank row starts with the same status GUID that new rates and checked
                ' details receive.
                objProjectEmployeeRateDetail.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
                colProjectEmployeeRateDetail.Add(objProjectEmployeeRateDetail)
            Next
            grdProjectEmployee.DataSource = colProjectEmployeeRateDetail
        End If

        grdProjectEmployee.DataBind()

        ' DataBind creates the rows first, and only then can each row's currency drop-downs be
        ' found and filled.
        If grdProjectEmployee.Items.Count > 0 Then
            For I As Integer = 0 To grdProjectEmployee.Items.Count - 1

                Dim ddBillingRateCurrency As DropDownList = CType(grdProjectEmployee.Items(I).FindControl("ddBillingRateCurrency"), DropDownList)
                ' The hidden label holds the row's stored currency id. For blank new rows it has
                ' no value, so the list keeps its default selection.
                FillBillingRateCurrencyDropDown(ddBillingRateCurrency, CType(grdProjectEmployee.Items(I).FindControl("labBillingRateCurrencyId"), Label).Text)

                Dim ddEmployeeRateCurrency As DropDownList = CType(grdProjectEmployee.Items(I).FindControl("ddEmployeeRateCurrency"), DropDownList)
                FillEmployeeRateCurrencyDropDown(ddEmployeeRateCurrency, CType(grdProjectEmployee.Items(I).FindControl("labEmployeeRateCurrencyId"), Label).Text)

            Next
        End If
    End Sub

    ''' <summary>
    ''' Fills one row's billing-currency list from the account's currency exchange rates. The query
    ''' is filtered by the account's own CurrencyId and AccountId, and each rate is joined to
    ''' tblCurrency so the symbol can be shown. The value is CurrencyId and the text is Symbol.
    ''' </summary>
    Private Sub FillBillingRateCurrencyDropDown(ByVal dd As DropDownList, ByVal Id As String)
        Dim fields() As String = New String() {"tblCurrencyExchangeRate.CurrencyId", "tblCurrency.Symbol"}
        Dim joins() As String = New String() {" inner join tblCurrency on tblCurrencyExchangeRate.CurrencyId = tblCurrency.CurrencyId "}
        Dim dt As New DataTable
        Dim objCurrencyExchangeRates As New TTS.CurrencyExchangeRates
        Try
            dt = objCurrencyExchangeRates.GetCurrencyExchangeRateDataTable(True, "", 0, "", 0D, #1/1/1900#, #1/1/1900#, Session("ses_objEmployee").Account.CurrencyId.ToString(), "", #1/1/1900#, _
                                                     #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", fields, joins)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        dd.DataSource = dt
        dd.DataValueField = "CurrencyId"
        dd.DataTextField = "Symbol"

        ' An empty Id equals Nothing in VB, so the search is skipped and the first item stays
        ' selected.
        If (Id) <> Nothing Then
            Dim I As Integer = 0
            For J As Integer = 0 To dt.Rows.Count - 1 Step 1
                If dt.Rows(J)("CurrencyId").ToString() = Id Then
                    dd.SelectedIndex = I
                End If
                I = I + 1
            Next J

        End If

        ' The selected index set above takes effect once DataBind creates the items from dt.
        dd.DataBind()

    End Sub

    ''' <summary>
    ''' Does the same for the row's employee-rate currency list, using the same query, value and
    ''' text fields as the billing list.
    ''' </summary>
    Private Sub FillEmployeeRateCurrencyDropDown(ByVal dd As DropDownList, ByVal Id As String)
        Dim fields() As String = New String() {"tblCurrencyExchangeRate.CurrencyId", "tblCurrency.Symbol"}
        Dim joins() As String = New String() {" inner join tblCurrency on tblCurrencyExchangeRate.CurrencyId = tblCurrency.CurrencyId "}
        Dim dt As New DataTable
        Dim objCurrencyExchangeRates As New TTS.CurrencyExchangeRates
        Try
            dt = objCurrencyExchangeRates.GetCurrencyExchangeRateDataTable(True, "", 0, "", 0D, #1/1/1900#, #1/1/1900#, Session("ses_objEmployee").Account.CurrencyId.ToString(), "", #1/1/1900#, _
                                                     #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", fields, joins)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        dd.DataSource = dt
        dd.DataValueField = "CurrencyId"
        dd.DataTextField = "Symbol"

        If Id <> Nothing Then
            Dim I As Integer = 0
            For J As Integer = 0 To dt.Rows.Count - 1 Step 1
                If dt.Rows(J)("CurrencyId").ToString() = Id Then
                    dd.SelectedIndex = I
                End If
                I = I + 1
            Next J
        End If
        dd.DataBind()
    End Sub

    ''' <summary>
    ''' Writes one history entry for a detail that was just saved. Rates, dates, employee and
    ''' creator come from the detail. ProjectId comes from the page's current rate and WorkTypeId
    ''' from ddWorkType. The status is always the default GUID, whatever the detail's own status is.
    ''' </summary>
    Private Sub SaveProjectEmployeeRateHistory(ByVal objProjectEmployeeRateDetailsss As TTS.ProjectEmployeeRateDetail)
        Try

            'Use object objProjectEmployeeBillingRateHistory of class ProjectEmployeeBillingRateHistory to save the values
            Dim objProjectEmployeeBillingRateHistory As New TTS.ProjectEmployeeBillingRateHistory
            'Use object objProjectEmployeeBillingRateHistoryies of class ProjectEmployeeBillingRateHistorys to save the record
            Dim objProjectEmployeeBillingRateHistoryies As New TTS.ProjectEmployeeBillingRateHistorys

            objProjectEmployeeBillingRateHistory.AccountId = objProjectEmployeeRateDetailsss.AccountId

            objProjectEmployeeBillingRateHistory.BillingRate = objProjectEmployeeRateDetailsss.BillingRate 'pass billing rate from Table of Class ProjectEmployeeRateDetail 
            objProjectEmployeeBillingRateHistory.CreatedById = objProjectEmployeeRateDetailsss.CreatedById
            objProjectEmployeeBillingRateHistory.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)) 'pass creation data and time get from function Now()
            objProjectEmployeeBillingRateHistory.EmployeeRate = objProjectEmployeeRateDetailsss.EmployeeRate 'pass EmployeeRate from Table of Class ProjectEmployeeRateDetail 
            ' EnadDate is the history property that receives the detail's EndDate.
            objProjectEmployeeBillingRateHistory.EnadDate = objProjectEmployeeRateDetailsss.EndDate 'pass DueDate or EndDate  
            objProjectEmployeeBillingRateHistory.ProjectId = objProjectEmployeeRate.ProjectId 'pass ProjectId from Table of Class objProjectEmployeeRate
            objProjectEmployeeBillingRateHistory.EmployeeId = objProjectEmployeeRateDetailsss.EmployeeId 'pass EmployeeId  
            objProjectEmployeeBillingRateHistory.StartDate = objProjectEmployeeRateDetailsss.StartDate 'pass StartDate  
            objProjectEmployeeBillingRateHistory.WorkTypeId = Guid.Parse(ddWorkType.SelectedValue.ToString) 'pass WorkTypeId from drop down control which is select by user of controls for type of work to perform
            objProjectEmployeeBillingRateHistory.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)) 'pass date and time for change status using function Now()
            objProjectEmployeeBillingRateHistory.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968") 'pass status enable or diable

            objProjectEmployeeBillingRateHistoryies.Save(objProjectEmployeeBillingRateHistory, True, True)
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Saves only the rows whose chckUpdate box is ticked, and for each saved detail also writes a
    ''' history entry. An empty rate box saves as 0, and an empty date box saves as the 1900-01-01
    ''' placeholder, which GetDateDisplay later shows as blank.
    ''' </summary>
    Private Sub SaveProjectEmployeeRateDetails()
        Dim objProjectEmployeeRateDetail As TTS.ProjectEmployeeRateDetail


        If (grdProjectEmployee.Items.Count > 0) Then
            For I As Integer = 0 To grdProjectEmployee.Items.Count - 1

                objProjectEmployeeRateDetail = New TTS.ProjectEmployeeRateDetail()

                Dim txtBillingRate As TextBox
                txtBillingRate = CType(grdProjectEmployee.Items(I).FindControl("txtBillingRate"), TextBox)

                Dim ddBillingRateCurrency As DropDownList
                ddBillingRateCurrency = CType(grdProjectEmployee.Items(I).FindControl("ddBillingRateCurrency"), DropDownList)


                Dim txtEndDate As TextBox
                ' The local txtEndDate holds the row's txtStartDate box, and txtStartDate holds
                ' txtEndDate. The assignments below therefore fill StartDate from the txtStartDate
                ' box and EndDate from the txtEndDate box.
                txtEndDate = CType(grdProjectEmployee.Items(I).FindControl("txtStartDate"), TextBox)

                Dim txtStartDate As TextBox
                txtStartDate = CType(grdProjectEmployee.Items(I).FindControl("txtEndDate"), TextBox)

                Dim labProjectEmployeeRateDetialId As Label
                labProjectEmployeeRateDetialId = CType(grdProjectEmployee.Items(I).FindControl("labProjectEmployeeRateDetialId"), Label)

                Dim txtNumberOfResources As TextBox
                txtNumberOfResources = CType(grdProjectEmployee.Items(I).FindControl("txtNumberOfResources"), TextBox)


                Dim ddEmployeeRateCurrency As DropDownList
                ddEmployeeRateCurrency = CType(grdProjectEmployee.Items(I).FindControl("ddEmployeeRateCurrency"), DropDownList)

                Dim txtEmployeeRate As TextBox
                txtEmployeeRate = CType(grdProjectEmployee.Items(I).FindControl("txtEmployeeRate"), TextBox)

                Dim labEmployeeId As Label
                labEmployeeId = CType(grdProjectEmployee.Items(I).FindControl("labEmployeeId"), Label)
                Dim labEmployeeName As Label
                labEmployeeName = CType(grdProjectEmployee.Items(I).FindControl("labEmployeeName"), Label)

                Dim chkStatus As CheckBox
                chkStatus = CType(grdProjectEmployee.Items(I).FindControl("chkStatus"), CheckBox)

                Dim chckUpdate As CheckBox
                chckUpdate = CType(grdProjectEmployee.Items(I).FindControl("chckUpdate"), CheckBox)
                ' Unticked rows are not validated or saved. CheckDate, however, checks the dates
                ' of every row.
                If (chckUpdate.Checked = True) Then

                    objProjectEmployeeRateDetail.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString())
                    objProjectEmployeeRateDetail.BillingRate = CDec(IIf(txtBillingRate.Text.Length > 0, _
                                                                   txtBillingRate.Text, _
                                                                   0))

                    ' Both currency ids are parsed from the selected item, so each row's currency
                    ' list must have a selection that holds a GUID.
                    objProjectEmployeeRateDetail.BillingRateCurrencyId = New Guid(ddBillingRateCurrency.SelectedItem.Value)

                    objProjectEmployeeRateDetail.StartDate = CDate(IIf(txtEndDate.Text.Length > 0, _
                                                                   txtEndDate.Text, _
                                                                   #1/1/1900#))

                    objProjectEmployeeRateDetail.EndDate = CDate(IIf(txtStartDate.Text.Length > 0, _
                                                                 txtStartDate.Text, _
                                                                 #1/1/1900#))
                    objProjectEmployeeRateDetail.ProjectEmployeeRateId = objProjectEmployeeRate.ProjectEmployeeRateId
                    objProjectEmployeeRateDetail.Selected = chkStatus.Checked

                    ' When a rate already exists, the row's detail id is read from its hidden
                    ' label and the detail is saved as an update. For a new rate the row has no
                    ' detail id yet, so creation fields are set instead.
                    If ViewState("IDExpr") IsNot Nothing Then
                        objProjectEmployeeRateDetail.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        objProjectEmployeeRateDetail.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString())
                        objProjectEmployeeRateDetail.ProjectEmployeeRateDetailId = New Guid(labProjectEmployeeRateDetialId.Text)
                    Else
                        objProjectEmployeeRateDetail.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString())
                        objProjectEmployeeRateDetail.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    End If

                    objProjectEmployeeRateDetail.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    objProjectEmployeeRateDetail.EmployeeRateCurrencyId = New Guid(ddEmployeeRateCurrency.SelectedItem.Value)

                    objProjectEmployeeRateDetail.EmployeeRate = CDec(IIf(txtEmployeeRate.Text.Length > 0, _
                                                              txtEmployeeRate.Text, _
                                                              0))

                    objProjectEmployeeRateDetail.EmployeeId = New Guid(labEmployeeId.Text)

                    objProjectEmployeeRateDetail.ProjectId = New Guid(Me.strProjectId)

                    ' A ticked status box gives the same GUID used as the default status elsewhere
                    ' on the page, and an unticked box gives the other GUID.
                    objProjectEmployeeRateDetail.StatusId = IIf(chkStatus.Checked, _
                                                               New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968"), _
                                                               New Guid("c641060a-18cc-4b9d-8ff5-c4a602d22477"))
                    ' The detail is saved before its history entry, so a failed save redirects to
                    ' the error page before any history is written.
                    SaveProjectEmployeeRateDetail(objProjectEmployeeRateDetail)
                    SaveProjectEmployeeRateHistory(objProjectEmployeeRateDetail)
                End If

            Next I
        End If

    End Sub

    Private Sub SaveProjectEmployeeRateDetail(ByVal objProjectEmployeeRateDetail As TTS.ProjectEmployeeRateDetail)
        Try
            ' Any TTS.TSException is stored in the session for ErrorPage.aspx before the redirect.
            objProjectEmployeeRateDetails.Save(objProjectEmployeeRateDetail, False, True)
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' A new work type may have its own stored rate. IDExpr is therefore cleared before the grid is
    ''' rebuilt, so the lookup starts without the previous work type's rate.
    ''' </summary>
    Private Sub ddWorkType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddWorkType.SelectedIndexChanged
        ClearValue()
        DataGridProjectEmployee()

    End Sub

    ''' <summary>
    ''' Opens the billing-rate history for this project and the selected work type. The EmployeeId
    ''' is always taken from the first grid row, index 0, not from the row that was clicked.
    ''' </summary>
    Protected Sub linkbutton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Me.strProjectId <> "" Then
                Response.Redirect("ProjectEmployeeBillingRateHistory.aspx?ProjectId=" + Me.strProjectId.ToString() + "&EmployeeId=" + CType(grdProjectEmployee.Items(0).FindControl("labEmployeeId"), Label).Text + "&WorkTypeId=" + ddWorkType.SelectedValue)
            Else
                Response.Redirect("ErrorPage.aspx")
            End If
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
    ''' <summary>
    ''' Builds the History link for one grid row. Each query value is URL-encoded, and then the
    ''' whole address is attribute-encoded so that it is safe inside the single-quoted href.
    ''' </summary>
    Public Function GetHistoryURl(EmployeeId As Guid) As String
        Dim url As String = " <a href='" + System.Web.HttpUtility.HtmlAttributeEncode("ProjectEmployeeBillingRateHistory.aspx?ProjectId=" + System.Web.HttpUtility.UrlEncode(strProjectId) + "&EmployeeId=" + System.Web.HttpUtility.UrlEncode(EmployeeId.ToString()) + "&WorkTypeId=" + System.Web.HttpUtility.UrlEncode(ddWorkType.SelectedValue.ToString())) + "'>History</a> "
        Return url
    End Function
    Public Function GetDateDisplay(ByVal dtDate As Date) As String
        ' Dates in year 1900 or earlier, which includes the 1900-01-01 placeholder used for empty
        ' dates, show as an empty string. Any later date shows in the server's short date format.
        Return IIf(dtDate.Year > 1900, dtDate.ToShortDateString(), "")
    End Function
End Class
