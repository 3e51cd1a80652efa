' Builds the Preference page's organization section and saves it. Every request first sends users
' with no object-type session entry to the login page and applies the session culture. Cultures
' other than en-US also load resource strings. Every request then sets the shared page tags. On
' the first load the page also fills the navigation, menu, labels and dropdowns, then copies
' stored values into the controls. rm and ci are assigned only when the culture is not en-US, and
' each shown use of them sits behind that same test. Each data-fetch failure stores the exception
' in the session and redirects to ErrorPage.aspx.
Imports System.Data.SqlClient
Imports TTS
Imports System.Globalization
Imports System.Threading
Imports System.Resources
Imports System.Web.UI

Partial Public Class Preference
    Inherits System.Web.UI.Page

#Region " Page Load "

    ''' <summary>
    ''' Page_Load is an event handler which fires automatically when the ASP.net 
    ''' page is loaded.
    ''' Renders the page in the browser and keeps the selected values 
    ''' in the controls in the page
    '''  Called by    : None
    '''  ---------------------------------------------------------------------------
    ''' </summary>

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A missing object-type entry is taken as a request with no logged-in session, and nothing
        ' further on the page runs for it.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        ' Expects the culture entry to be present in the session, since ToString is called on it
        ' directly; its value also drives every language branch below.
        Page.Culture = Session("ses_Language_Culture").ToString

        ' Culture and resources are loaded only for non-English sessions, so for en-US the rm and
        ' ci fields are not assigned by this handler and every branch using them must stay behind
        ' the same test.
        If Not Session("ses_Language_Culture") = "en-US" Then
            System.Threading.Thread.CurrentThread.CurrentCulture = New  _
                System.Globalization.CultureInfo(Session("ses_Language_Culture").ToString)
            rm = New System.Resources.ResourceManager("BraveTra.Lang", System.Reflection.Assembly.Load("BraveTra"))
            ci = System.Threading.Thread.CurrentThread.CurrentCulture
            ' Runs before the ru-RU label block below, so on a first ru-RU load any label set in
            ' both places ends up with the later hard-coded text.
            Call LoadLanguageSrting()
        End If
        ' Runs on postbacks as well as the first load, and after rm is set, because LoadTag reads
        ' resource strings for non-English cultures.
        LoadTag() 'Load StartTags, HeaderTag and FormTagA
        ' Controls keep their values through view state on postback, so filling and selecting
        ' happen only on the first request; rebinding on a postback would discard what the user
        ' entered.
        If Not IsPostBack Then


            ' The navigation user control is found by its id and cast to NavigationTag; a control
            ' with that id of another type would make the cast fail.
            Dim WUCcontrolNavigation As System.Web.UI.UserControl = _
                CType(Page.FindControl("tagNavigation"), System.Web.UI.UserControl)
            Dim NavTagsNavigation As NavigationTag = CType(WUCcontrolNavigation, NavigationTag)
            With NavTagsNavigation
                If Not Session("ses_Language_Culture") = "en-US" Then
                    .AddLink(rm.GetString("Preference", ci), "Preference.aspx")
                Else
                    .AddLink("Preference", "Preference.aspx")
                End If
            End With

            Dim WUCcontrolMenu As System.Web.UI.UserControl = _
                CType(Page.FindControl("tagMenu"), System.Web.UI.UserControl)
            Dim MenuTags As MenuTag = CType(WUCcontrolMenu, MenuTag)
            ' The menu control receives a fixed identifier together with item and sub-item
            ' captions chosen by culture in the branch below.
            MenuTags.strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"

            ' Only ru-RU gets the hard-coded label texts; other non-English cultures keep whatever
            ' the labels already hold, while en-US gets English menu captions only.
            If Session("ses_Language_Culture") = "ru-RU" Then

                ' rm is set here because ru-RU differs from en-US, so the test at the top has
                ' already created it.
                MenuTags.strMenuItem = rm.GetString("ApplicationSetup", ci)
                MenuTags.strMenuSub = rm.GetString("Preference", ci)
                LabAddress1.Text = "адрес 1"
                LabAddress2.Text = "адрес 2"
                LabAutomaticallyIncludeAdministratorInProjectTeam.Text = "Автоматически добавлять администратор команды проекта"
                LabCalculateTaskPercentageAutomatically.Text = "Рассчитать Процент задач Автоматически"
                LabCity.Text = "город"
                LabCompanyLogo.Text = "Логотип компании"
                LabCountry.Text = "страна"
                LabCurrencySymb.Text = "Символ Валюты"
                LabEmail.Text = "по электронной почте"
                LabEnableOfflineTimesheet.Text = "Включить в оффлайне расписаний"
                LabEnablePasswordComplexity.Text = "Включить Пароль сложность"
                LabExpenseSetup.Text = "Расходы Установка"
                LabExpenseSetup1.Text = "Расходы Установка"
                LabExpenseSheetPrintFooter.Text = "Расходы лист печати Подвал"
                LabFax.Text = "факс"
                LabFromEmailAddress.Text = "От адрес электронной почты."
                LabGeneralPreferences.Text = "Общие предпочтения"
                LabGeneralPreferences1.Text = "Общие предпочтения"
                LabIncludeCurrentYearInProjectCode.Text = "Включить текущего года в Кодекс проекта"
                LabInvoiceBillingType.Text = "Счет счетов Тип"
                LabInvoiceFooter.Text = "Счет Подвал"
                LabInvoiceNoPrefix.Text = "Счет без префикса"
                LabInvoiceSetup.Text = "Счет установки"
                LabInvoiceSetup1.Text = "Счет установки"
                LabLockInApprovalApprovedRecords.Text = "Блокировка В Approval Утверждено запись"
                LabLockSubmittedRecords.Text = "Блокировка Опубликовано запись"
                LabName.Text = "Имя"
                LabNumberOfBlankRowsinTimesheet.Text = "Число пустых строк в расписании"
                LabOrganization.Text = "организация"
                LabPageSize.Text = "Размер Страницы"
                LabPasswordExpiryPeriod.Text = "Пароль Срок годности"
                LabProjectCodePrefix.Text = "Код проекта Приставка"
                LabProjectSetup.Text = "Настройка проекта"
                LabProjectSetup1.Text = "Настройка проекта"
                LabProjectTemplateMandatory.Text = "Шаблон проекта Обязательное"
                LabRoundOffTaxValueInInvoice.Text = "Округления налоге В счете-фактуре"
                LabSessionTimeOut.Text = "Тайм-аут сеанса"
                LabShowAdditionalDepartmentInformationInEmployee.Text = "Показать Дополнительная Департамент информации в сотрудника запись"
                LabShowAdditionalProjectInformationTypeinTimesheet.Text = "Показать Дополнительная информация Тип проекта в расписания записи"
                LabShowAdditionalTaskInformationTypeinTimesheet.Text = "Показать Дополнительная информация Тип задач в расписания записи"
                LabShowAllinApprovalPopup.Text = "Показать все в Popup одобрении"
                LabShowBillingRateForInvoiceReport.Text = "Показать биллинга ставка для отчета счета-фактуры"
                LabShowClientDepartmentInProject.Text = "Отдел клиентов шоу в проекте"
                LabShowClientForExpenseSheet.Text = "Показать клиента за счет листа"
                LabShowClientinTimesheet.Text = "Показать клиента в расписании"
                LabShowClientNameForTask.Text = "Показать имя клиента для выполнения задачи"
                LabShowClockStartEnd.Text = "Показать часы начало конец"
                LabShowCompanyOwnLogoInformation.Text = "Показать компании собственный логотип Информация"
                LabShowCompletedProjectInProjectList.Text = "Показать Завершен проект в список проектов"
                LabShowCompletedProjectinTimesheet.Text = "Показать Завершен проект в расписании"
                LabShowCopyActivitiesButtonInTimesheet.Text = "Показать Копирование Деятельность Кнопка В расписании"
                LabShowCopyTimesheetButton.Text = "Показать Копировать расписания Кнопка"
                LabShowCostCenterinTimeSheet.Text = "Показать Стоимость Centerin расписания"
                LabShowCostCenterInTimesheetBy.Text = "Показать МВЗ в расписании По"
                LabShowDescriptioninWeekView.Text = "Показать описание в неделю Подробно"
                LabShowDisableEmployeesInReport.Text = "Показать Отключить Сотрудники в отчете"
                LabShowDisableProjectInReport.Text = "Показать Отключить проект в отчете"
                LabShowEmployeeNameInInvoiceReport.Text = "Показать Имя сотрудника в счета-фактуры Отчет"
                LabShowEmployeeNameWithCode.Text = "Показать Имя сотрудника с кодом"
                LabShowEntryDateInInvoiceReport.Text = "Показать Стажер дата в счета-фактуры Отчет"
                LabShowProjectForTimeOff.Text = "Показать проект для нерабочее время"
                LabShowProjectNameForInvoiceReport.Text = "Показать Название проекта Для счетов отчета"
                LabShowProjectNameForTask.Text = "Показать Название проекта для рабочих"
                LabShowTaskForExpenseSheet.Text = "Показать задачей для Expense листа"
                LabShowTaskPercentageInTimesheet.Text = "Показать процентах задача в расписании"
                LabShowTimeOffinTimesheet.Text = "Показать отпуск в расписании"
                LabShowTimeOffType.Text = "Показать отпуск Тип"
                LabShowWorkTypeInInvoiceDescription.Text = "Показать Work Тип В Invoice Описание"
                LabShowWorkTypeinTimeSheet.Text = "Показывать работу в расписании"
                LabSortTaskBy.Text = "Сортировать задачу"
                LabSortTimesheetBy.Text = "Сортировать расписании"
                LabStandardandFormat.Text = "Стандартный и формат"
                LabTaskSetup.Text = "Настройка задач"
                LabTaskSetup1.Text = "Настройка задач"
                LabTelephone.Text = "телефон"
                LabTimeEntryClockFormat.Text = "Время входа Часы Формат"
                LabTimeEntryHoursFormat.Text = "Время входа Время Формат"
                LabTimeEntryMode.Text = "Режим ввода Время"
                LabTimeOffSetup.Text = "Время выключения установки"
                LabTimeOffSetup1.Text = "Время выключения установки"
                LabTimesheetPeriodsOverdue.Text = "расписании Периоды Просроченные"
                LabTimesheetPrintFooter.Text = "расписании печати Подвал"
                LabTimesheetSetup.Text = "расписании установки"
                LabTimesheetSetup1.Text = "расписании установки"
                LabTimeZone.Text = "часовой пояс"
                LabUseElectronicSignature.Text = "Используйте электронная подпись"
                LabUseGeoMap.Text = "Используйте Geo Карта"
                LabZipCode.Text = "Почтовый Индекс"
               
                
            Else
                MenuTags.strMenuItem = "Application Setup"
                MenuTags.strMenuSub = "Preference"
            End If

            ' Country and time zone lists must be bound before SetValueOrganization, because its
            ' helpers search the bound items to select the stored values.
            CountryDropDown()
            TimeZoneDropDown()
            SetValueOrganization() '--> objOrganizations.GetById()

            PageSizeDropDown()
            CurrencySymbDropDown()
            StandardandFormatDropDown()
            SetValuePreferences()
            InvoiceBillingTypeDropDown()
            SetValueInvoiceSetup()
            SortTaskByDropDown()
            SetValueTaskSetup()
            SetValueProjectSetup()
            ShowTimeOffTypeDropDown()
            SetValueTimeOffSetup()
            SetValueExpenseSetup()
            SetValueTimesheetSetup()
            TimeEntryHoursFormatDropDown()
            TimeEntryClockFormatDropDown()
            ShowAdditionalTaskInformationTypeinTimesheetDropDown()
            ShowAdditionalProjectInformationTypeinTimesheetDropDown()
            TimeEntryModeDropDown()
            SortTimesheetByDropDown()
            ShowCostCenterInTimesheetByDropDown()

            ' The comparison is exact, so only the lowercase value true switches to the timesheet
            ' tab; an absent parameter compares as empty and is skipped.
            If Request.QueryString("timesheet") = "true" Then
                FromTimesheet()
            End If

        End If

        ' Both update-message labels are hidden on every request; the click handler runs after
        ' Page_Load in the page life cycle, so its Visible = True still takes effect for that
        ' postback.
        lblupdateOrganization.Visible = False
        LabGeneralPreferences.Visible = False


    End Sub
    ''' <summary>
    ''' Registers a startup script under a fixed key, so repeat registrations with the same type and
    ''' key add it once; the last argument makes the framework wrap the call in script tags.
    ''' </summary>
    Private Sub FromTimesheet()
        ScriptManager.RegisterStartupScript(Me, GetType(Page), "showTab_Timesheetsetup", _
                                        "showTab_Timesheetsetup();", True)
    End Sub
    ''' <summary>
    ''' This function helps in converting all the controls and text in
    ''' the page to the language selected by the user.
    ''' In this function all the controls on the page are initialised with the 
    ''' string from the language files according to the language selected by the user.
    ''' </summary>
    ''' <remarks>
    ''' Called by    : Page_Load
    ''' Calls        : None
    ''' </remarks>
    ''' 
    Private Sub LoadLanguageSrting()
        ' Each section's button gets the shared Update caption and tooltip, and its message label
        ' gets the shared update message shown after a save.
        imgupdateOrganization.Text = rm.GetString("Update", ci)
        imgupdateOrganization.ToolTip = rm.GetString("UpdateRecord", ci)
        lblupdateOrganization.Text = rm.GetString("UpdateMessage", ci)
        btnGeneralPreferences.Text = rm.GetString("Update", ci)
        btnGeneralPreferences.ToolTip = rm.GetString("UpdateRecord", ci)
        ' On a first ru-RU load this text is replaced by the later hard-coded label assignment in
        ' Page_Load.
        LabGeneralPreferences.Text = rm.GetString("UpdateMessage", ci)

        btnInvoiceSetup.Text = rm.GetString("Update", ci)
        btnInvoiceSetup.ToolTip = rm.GetString("UpdateRecord", ci)
        LabInvoiceSetup.Text = rm.GetString("UpdateMessage", ci)
        BtnTaskSetup.Text = rm.GetString("Update", ci)
        BtnTaskSetup.ToolTip = rm.GetString("UpdateRecord", ci)
        LabTaskSetup.Text = rm.GetString("UpdateMessage", ci)
        BtnProjectSetup.Text = rm.GetString("Update", ci)
        BtnProjectSetup.ToolTip = rm.GetString("UpdateRecord", ci)
        LabProjectSetup.Text = rm.GetString("UpdateMessage", ci)
        ButTimeOffSetup.Text = rm.GetString("Update", ci)
        ButTimeOffSetup.ToolTip = rm.GetString("UpdateRecord", ci)
        LabTimeOffSetup.Text = rm.GetString("UpdateMessage", ci)


        ButExpenseSetup.Text = rm.GetString("Update", ci)
        ButExpenseSetup.ToolTip = rm.GetString("UpdateRecord", ci)
        LabExpenseSetup.Text = rm.GetString("UpdateMessage", ci)

        ButTimesheetSetup.Text = rm.GetString("Update", ci)
        ButTimesheetSetup.ToolTip = rm.GetString("UpdateRecord", ci)
        LabTimesheetSetup.Text = rm.GetString("UpdateMessage", ci)

       

        ' Required-field validators share one resource message, and the numeric validators share
        ' another.
        rfvName.Text = rm.GetString("RequiredFiled", ci)
        CvPasswordExpiryPeriod.Text = rm.GetString("NumericValidator", ci)
        CvSessionTimeOut.Text = rm.GetString("NumericValidator", ci)
        lblLimitExceed.Text = rm.GetString("ImageSize", ci)
        rfvEmail.Text = rm.GetString("RequiredFiled", ci)
        rfvCountry.Text = rm.GetString("RequiredFiled", ci)
        CvNumberOfBlankRowsinTimesheet.Text = rm.GetString("NumericValidator", ci)
        CvTimesheetPeriodsOverdue.Text = rm.GetString("NumericValidator", ci)
      

    End Sub
    ''' <summary>
    ''' Load StartTags, HeaderTag and FormTagA of page
    '''  ---------------------------------------------------------------------------
    ''' </summary>
    Private Sub LoadTag()
        ' Each shared tag control is found by id and cast to its own type, so the ids in the page
        ' markup must match these strings.
        Dim WUCcontrolStartTags As System.Web.UI.UserControl =
            CType(Page.FindControl("tagStartTags"), System.Web.UI.UserControl)
        Dim StartTagsStartTags As StartTags = CType(WUCcontrolStartTags, StartTags)
        ' File privileges are set through the start-tags control on every request, postbacks
        ' included, since LoadTag is called outside the first-load test.
        StartTagsStartTags.SetFilePrivileges()


        Dim WUCcontrolHeader As System.Web.UI.UserControl = _
            CType(Page.FindControl("tagHeader"), System.Web.UI.UserControl)

        Dim HDRTagsHeader As HeaderTag = CType(WUCcontrolHeader, HeaderTag)
        HDRTagsHeader.strHeader = "Preferences"


        Dim WUCcontrolMiddleimg As System.Web.UI.UserControl = _
            CType(Page.FindControl("tagFormA"), System.Web.UI.UserControl)

        Dim HDRTagsMiddleimg As FormTagA = CType(WUCcontrolMiddleimg, FormTagA)

        ' The English header is set first and then set again by culture below, so the final value
        ' always comes from the branch.
        HDRTagsMiddleimg.strHeader = "Preferences"
        If Not Session("ses_Language_Culture") = "en-US" Then
            HDRTagsHeader.strHeader = rm.GetString("Preference", ci)
            HDRTagsMiddleimg.strHeader = rm.GetString("Preference", ci)

        Else
            HDRTagsHeader.strHeader = "Preferences"
            HDRTagsMiddleimg.strHeader = "Preferences"

        End If

    End Sub

#End Region

#Region "Country DropDown"

    ''' <summary>
    ''' CountryDropDown populates all the countries available for the application
    ''' in the "Country" dropdownlist box.
    '''  Called by    : Page_Load
    '''  Calls        : GetCountrys business object
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub CountryDropDown()
        Dim objCountrys As New TTS.Countrys
        Dim arlCountrys As New ArrayList

        Try
            ' Empty filters are passed to the country lookup. If it fails, the redirect ends the
            ' request, so the binding below runs only after a successful fetch.
            arlCountrys = objCountrys.GetCountrys("", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ddCountry.DataSource = arlCountrys
        ddCountry.DataValueField = "CountryId"
        ' Only en-US and ru-RU choose a text column here: Name for English and ruName for Russian.
        If Session("ses_Language_Culture") = "en-US" Then

            ddCountry.DataTextField = "Name"
        ElseIf Session("ses_Language_Culture") = "ru-RU" Then
            ddCountry.DataTextField = "ruName"
        End If

        ddCountry.DataBind()
    End Sub

    ''' <summary>
    ''' SetCountryDropdown function is used to set the selected Country from the 
    ''' "organisation" table in the Country dropdownlist.
    '''  Called by    : SetValueOrganization
    '''  Calls        : None
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub SetCountryDropdown()
        Dim intLoopIndex As Integer
        ' An empty AccountId skips selection, so the list keeps its default first item.
        If objOrganization.AccountId <> System.Guid.Empty Then
            For intLoopIndex = 0 To ddCountry.Items.Count - 1
                ' Matching compares the string form of the stored CountryId with each item value.
                ' For example, if that string equals the value of the item at index 3,
                ' SelectedIndex becomes 3 and the loop stops at the first match. With no match the
                ' selection is left unchanged.
                If objOrganization.CountryId.ToString = ddCountry.Items(intLoopIndex).Value Then
                    ddCountry.SelectedIndex = intLoopIndex
                    ddCountry.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
#End Region
#Region "TimeZone DropDown"

    ''' <summary>
    ''' TimeZoneDropDown populates all the time- zones existing for 
    ''' different countries in the "Time Zone" dropdownlist.
    '''  Called by    : Page_Load
    '''  Calls        : GetTimeZones business object
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub TimeZoneDropDown()
        Dim objTimeZones As New TTS.TimeZones
        Dim arlTimeZones As New ArrayList

        Try
            ' Empty strings and zeros are passed to the time zone lookup, and failures redirect
            ' before binding as in CountryDropDown.
            arlTimeZones = objTimeZones.GetTimeZones("", "", 0, 0)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ddTimeZone.DataSource = arlTimeZones
        ddTimeZone.DataValueField = "TimeZoneId"
        ' Only en-US and ru-RU choose a text column here: Name for English and ruName for Russian.
        If Session("ses_Language_Culture") = "en-US" Then
            ddTimeZone.DataTextField = "Name"
        ElseIf Session("ses_Language_Culture") = "ru-RU" Then
            ddTimeZone.DataTextField = "ruName"
        End If

        ddTimeZone.DataBind()
    End Sub

    ''' <summary>
    ''' SetTimeZoneDropdown function is used to set the selected Time Zone from the 
    ''' "organisation" table in the Time Zone dropdownlist.
    '''  Called by    : SetValueOrganization
    '''  Calls        : None
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub SetTimeZoneDropdown()
        Dim intLoopIndex As Integer
        ' Same rule as SetCountryDropdown: no selection for an empty AccountId, first matching
        ' item value wins, and no match leaves the default item selected.
        If objOrganization.AccountId <> System.Guid.Empty Then
            For intLoopIndex = 0 To ddTimeZone.Items.Count - 1
                If objOrganization.TimeZoneId.ToString = _
                            ddTimeZone.Items(intLoopIndex).Value Then
                    ddTimeZone.SelectedIndex = intLoopIndex
                    ddTimeZone.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
#End Region
  
#Region "SetValue"
    Private Sub SetValueOrganization()
        Try
            ' The lookup key is the AccountId of the employee object held in the session,
            ' converted to a string; a missing employee entry fails here and is sent to the error
            ' page.
            objOrganization = objOrganizations.GetById(Session("ses_objEmployee").AccountId.ToString)


        Catch Ex As Exception
            Session("ses_objException") = Ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' Each field is copied through ToString, so the organization properties must be non-null
        ' for these assignments to succeed.
        txtName.Text = objOrganization.Name.ToString
        txtEmail.Text = objOrganization.Email.ToString
        txtAddress1.Text = objOrganization.Address1.ToString
        txtAddress2.Text = objOrganization.Address2.ToString
        txtZipCode.Text = objOrganization.ZipCode.ToString
        txtCity.Text = objOrganization.City.ToString
        ' Called after the Address, ZipCode and City fields are filled, and it reads the
        ' objOrganization just loaded, so the record must be fetched before either selection
        ' helper runs.
        SetCountryDropdown()
        txtTelephone.Text = objOrganization.Telephones.ToString
        txtFax.Text = objOrganization.Fax.ToString
        SetTimeZoneDropdown()
    End Sub

#End Region
#Region "Update"


    Private Sub imgupdateOrganization_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgupdateOrganization.Click

        Try
            ' The record is fetched again at click time rather than reused from the first load, so
            ' objOrganization holds the current stored record before form values are applied.
            objOrganization = objOrganizations.GetById(Session("ses_objEmployee").AccountId.ToString)
        Catch Ex As Exception
            Session("ses_objException") = Ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' The freshly loaded record goes through GetValuseOrganization(True) and then
        ' SaveValuesOrganization, in that order.
        GetValuseOrganization(True)
        SaveValuesOrganization()
        ' Shows the update message for this response only, because Page_Load hides it again on the
        ' next request.
        lblupdateOrganization.Visible = True
        ' After this handler the organization flag holds active and the other seven flags are
        ' empty, so only one of the eight is non-empty.
        strActiveOrganization = "active"
        strActiveGeneralPreferences = ""
        strActiveInvoiceSetup = ""
        strActiveTaskSetup = ""
        strActiveProjectSetup = ""
        strActiveTimeOffSetup = ""
        strActiveExpenseSetup = ""
        strActiveTimesheetSetup = ""
    End Sub

#End Region
End Class
