''' <summary>
''' Timesheet settings for one account. The properties hold ids and flags. For each lookup id, a
''' function with the same name minus the Id suffix loads the related record on first call and keeps
''' it.
''' </summary>
Public Class TimesheetSetup
	Inherits BaseRecord

	''' <summary>
	''' Key of the settings row itself, kept apart from AccountId. The only writer besides the
	''' property is SetId, which stores the key that the base record hands over.
	''' </summary>
	Private m_gudTimesheetSetupId As System.Guid
	''' <summary>
	''' A new instance reads every flag below as off until a caller sets it, so a record filled only
	''' partly shows those options turned off.
	''' </summary>
	Private m_bShowClockStartEnd As Boolean = False
	Private m_bUseGeoMap As Boolean = False
	Private m_bShowClientinTimesheet As Boolean = False
	Private m_bShowDescriptioninWeekView As Boolean = False
	Private m_bShowCompletedProjectinTimesheet As Boolean = False
	Private m_bShowCompletedTaskinTimeSheet As Boolean = False
	Private m_bShowWorkTypeinTimeSheet As Boolean = False
	Private m_bShowCostCenterinTimeSheet As Boolean = False
	Private m_bShowTimeOffinTimesheet As Boolean = False
	Private m_bShowCopyTimesheetButton As Boolean = False
	Private m_bShowCopyActivitiesButtonInTimesheet As Boolean = False
	Private m_bEnableOfflineTimesheet As Boolean = False
	Private m_bShowAllinApprovalPopup As Boolean = False
	Private m_bShowTaskPercentageInTimesheet As Boolean = False
	Private m_bCalculateTaskPercentageAutomatically As Boolean = False
	''' <summary>
	''' Neither count is range-checked by its setter. Zero, negative and large values are all stored
	''' as given.
	''' </summary>
	Private m_intNumberOfBlankRowsinTimesheet As Int32 = 0
	Private m_intTimesheetPeriodsOverdue As Int32 = 0
	''' <summary>
	''' None of the Guid fields has an initializer, so each starts at the default Guid value. The
	''' matching lookup function converts whatever is stored here with ToString and queries with it,
	''' whether or not the Id was ever set.
	''' </summary>
	Private m_gudTimeEntryHoursFormatId As System.Guid
	Private m_gudTimeEntryClockFormatId As System.Guid
	Private m_gudShowAdditionalTaskInformationTypeinTimesheetId As System.Guid
	Private m_gudShowAdditionalProjectInformationTypeinTimesheetId As System.Guid
	Private m_gudTimeEntryModeId As System.Guid
	Private m_gudSortTimesheetById As System.Guid
	Private m_gudShowCostCenterInTimesheetById As System.Guid
	''' <summary>
	''' Starts as an empty string rather than Nothing, so reading an unset footer gives "". The
	''' setter does not guard against Nothing, though.
	''' </summary>
	Private m_strTimesheetPrintFooter As String = ""
	''' <summary>
	''' Resolved by Status() through Utilities.GetStatus, which returns a list, not through a
	''' collection's GetById like the other ids.
	''' </summary>
	Private m_gudStatusId As System.Guid
	''' <summary>
	''' The three audit dates share this tick-count default. Keep them equal if one is changed, so
	''' an unset date reads the same in each field.
	''' </summary>
	Private m_dtStatusChangeDate As Date = New Date(599266080000000000L)
	Private m_dtCreationDate As Date = New Date(599266080000000000L)
	''' <summary>
	''' CreatedById and ModifyById both resolve through Employees, each into its own cache field.
	''' </summary>
	Private m_gudCreatedById As System.Guid
	Private m_dtModificationDate As Date = New Date(599266080000000000L)
	Private m_gudModifyById As System.Guid
	''' <summary>
	''' The constructor names this field as the record's primary field. Account() loads the related
	''' Account with it, but SetId never writes it.
	''' </summary>
	Private m_gudAccountId As System.Guid

	''' <summary>
	''' These caches are never reset in this class. If an Id property is set after its lookup has
	''' run, the old object stays in place until a new instance is made.
	''' </summary>
	Private m_objTimeEntryHoursFormat As TimeEntryHoursFormat
	Private m_objTimeEntryClockFormat As TimeEntryClockFormat
	Private m_objShowAdditionalTaskInformationTypeinTimesheet As ShowAdditionalTaskInformationTypeinTimesheet
	Private m_objShowAdditionalProjectInformationTypeinTimesheet As ShowAdditionalProjectInformationTypeinTimesheet
	Private m_objTimeEntryMode As TimeEntryMode
	Private m_objSortTimesheetBy As SortTimesheetBy
	Private m_objShowCostCenterInTimesheetBy As ShowCostCenterInTimesheetBy
	''' <summary>
	''' Filled from the first element of the list that Utilities.GetStatus returns, not from a
	''' single-record lookup.
	''' </summary>
	Private m_objStatus As Status
	Private m_objCreatedBy As Employee
	Private m_objModifyBy As Employee
	Private m_objAccount As Account

	''' <summary>
	''' Sets the table name and the primary field name used by BaseRecord. Both fields belong to the
	''' base class, and both are set again whenever Copy makes a new instance.
	''' </summary>
	Public Sub New()
		m_strTableName = "tblTimesheetSetup"
		' The base record's key field is AccountId, not TimesheetSetupId.
		m_strPrimaryFieldName = "AccountId"
	End Sub
	''' <summary>
	''' Each property below follows one pattern: the getter returns the backing field and the setter
	''' stores the value as given. There is no validation, no change tracking and no effect on any
	''' cached lookup object.
	''' </summary>
	Public Overloads Property TimesheetSetupId() As System.Guid
		Get
			TimesheetSetupId = m_gudTimesheetSetupId
		End Get
		Set(ByVal Value As System.Guid)
			m_gudTimesheetSetupId = Value
		End Set
	End Property
	Public Overloads Property UseGeoMap() As Boolean
		Get
			UseGeoMap = m_bUseGeoMap
		End Get
		Set(ByVal Value As Boolean)
			m_bUseGeoMap = Value
		End Set
	End Property
	Public Overloads Property ShowClockStartEnd() As Boolean
		Get
			ShowClockStartEnd = m_bShowClockStartEnd
		End Get
		Set(ByVal Value As Boolean)
			m_bShowClockStartEnd = Value
		End Set
	End Property
	Public Overloads Property ShowClientinTimesheet() As Boolean
		Get
			ShowClientinTimesheet = m_bShowClientinTimesheet
		End Get
		Set(ByVal Value As Boolean)
			m_bShowClientinTimesheet = Value
		End Set
	End Property
	Public Overloads Property ShowDescriptioninWeekView() As Boolean
		Get
			ShowDescriptioninWeekView = m_bShowDescriptioninWeekView
		End Get
		Set(ByVal Value As Boolean)
			m_bShowDescriptioninWeekView = Value
		End Set
	End Property
	Public Overloads Property ShowCompletedProjectinTimesheet() As Boolean
		Get
			ShowCompletedProjectinTimesheet = m_bShowCompletedProjectinTimesheet
		End Get
		Set(ByVal Value As Boolean)
			m_bShowCompletedProjectinTimesheet = Value
		End Set
	End Property
	Public Overloads Property ShowCompletedTaskinTimeSheet() As Boolean
		Get
			ShowCompletedTaskinTimeSheet = m_bShowCompletedTaskinTimeSheet
		End Get
		Set(ByVal Value As Boolean)
			m_bShowCompletedTaskinTimeSheet = Value
		End Set
	End Property
	Public Overloads Property ShowWorkTypeinTimeSheet() As Boolean
		Get
			ShowWorkTypeinTimeSheet = m_bShowWorkTypeinTimeSheet
		End Get
		Set(ByVal Value As Boolean)
			m_bShowWorkTypeinTimeSheet = Value
		End Set
	End Property
	Public Overloads Property ShowCostCenterinTimeSheet() As Boolean
		Get
			ShowCostCenterinTimeSheet = m_bShowCostCenterinTimeSheet
		End Get
		Set(ByVal Value As Boolean)
			m_bShowCostCenterinTimeSheet = Value
		End Set
	End Property
	Public Overloads Property ShowTimeOffinTimesheet() As Boolean
		Get
			ShowTimeOffinTimesheet = m_bShowTimeOffinTimesheet
		End Get
		Set(ByVal Value As Boolean)
			m_bShowTimeOffinTimesheet = Value
		End Set
	End Property
	Public Overloads Property ShowCopyTimesheetButton() As Boolean
		Get
			ShowCopyTimesheetButton = m_bShowCopyTimesheetButton
		End Get
		Set(ByVal Value As Boolean)
			m_bShowCopyTimesheetButton = Value
		End Set
	End Property
	Public Overloads Property ShowCopyActivitiesButtonInTimesheet() As Boolean
		Get
			ShowCopyActivitiesButtonInTimesheet = m_bShowCopyActivitiesButtonInTimesheet
		End Get
		Set(ByVal Value As Boolean)
			m_bShowCopyActivitiesButtonInTimesheet = Value
		End Set
	End Property
	Public Overloads Property EnableOfflineTimesheet() As Boolean
		Get
			EnableOfflineTimesheet = m_bEnableOfflineTimesheet
		End Get
		Set(ByVal Value As Boolean)
			m_bEnableOfflineTimesheet = Value
		End Set
	End Property
	Public Overloads Property ShowAllinApprovalPopup() As Boolean
		Get
			ShowAllinApprovalPopup = m_bShowAllinApprovalPopup
		End Get
		Set(ByVal Value As Boolean)
			m_bShowAllinApprovalPopup = Value
		End Set
	End Property
	Public Overloads Property ShowTaskPercentageInTimesheet() As Boolean
		Get
			ShowTaskPercentageInTimesheet = m_bShowTaskPercentageInTimesheet
		End Get
		Set(ByVal Value As Boolean)
			m_bShowTaskPercentageInTimesheet = Value
		End Set
	End Property
	Public Overloads Property CalculateTaskPercentageAutomatically() As Boolean
		Get
			CalculateTaskPercentageAutomatically = m_bCalculateTaskPercentageAutomatically
		End Get
		Set(ByVal Value As Boolean)
			m_bCalculateTaskPercentageAutomatically = Value
		End Set
	End Property
	Public Overloads Property NumberOfBlankRowsinTimesheet() As Int32
		Get
			NumberOfBlankRowsinTimesheet = m_intNumberOfBlankRowsinTimesheet
		End Get
		Set(ByVal Value As Int32)
			m_intNumberOfBlankRowsinTimesheet = Value
		End Set
	End Property
	Public Overloads Property TimesheetPeriodsOverdue() As Int32
		Get
			TimesheetPeriodsOverdue = m_intTimesheetPeriodsOverdue
		End Get
		Set(ByVal Value As Int32)
			m_intTimesheetPeriodsOverdue = Value
		End Set
	End Property
	''' <summary>
	''' Read only by TimeEntryHoursFormat(), and only on a call where that function's cache is still
	''' empty.
	''' </summary>
	Public Overloads Property TimeEntryHoursFormatId() As System.Guid
		Get
			TimeEntryHoursFormatId = m_gudTimeEntryHoursFormatId
		End Get
		Set(ByVal Value As System.Guid)
			m_gudTimeEntryHoursFormatId = Value
		End Set
	End Property
	Public Overloads Property TimeEntryClockFormatId() As System.Guid
		Get
			TimeEntryClockFormatId = m_gudTimeEntryClockFormatId
		End Get
		Set(ByVal Value As System.Guid)
			m_gudTimeEntryClockFormatId = Value
		End Set
	End Property
	Public Overloads Property ShowAdditionalTaskInformationTypeinTimesheetId() As System.Guid
		Get
			ShowAdditionalTaskInformationTypeinTimesheetId = m_gudShowAdditionalTaskInformationTypeinTimesheetId
		End Get
		Set(ByVal Value As System.Guid)
			m_gudShowAdditionalTaskInformationTypeinTimesheetId = Value
		End Set
	End Property
	Public Overloads Property ShowAdditionalProjectInformationTypeinTimesheetId() As System.Guid
		Get
			ShowAdditionalProjectInformationTypeinTimesheetId = m_gudShowAdditionalProjectInformationTypeinTimesheetId
		End Get
		Set(ByVal Value As System.Guid)
			m_gudShowAdditionalProjectInformationTypeinTimesheetId = Value
		End Set
	End Property
	Public Overloads Property TimeEntryModeId() As System.Guid
		Get
			TimeEntryModeId = m_gudTimeEntryModeId
		End Get
		Set(ByVal Value As System.Guid)
			m_gudTimeEntryModeId = Value
		End Set
	End Property
	Public Overloads Property SortTimesheetById() As System.Guid
		Get
			SortTimesheetById = m_gudSortTimesheetById
		End Get
		Set(ByVal Value As System.Guid)
			m_gudSortTimesheetById = Value
		End Set
	End Property
	Public Overloads Property ShowCostCenterInTimesheetById() As System.Guid
		Get
			ShowCostCenterInTimesheetById = m_gudShowCostCenterInTimesheetById
		End Get
		Set(ByVal Value As System.Guid)
			m_gudShowCostCenterInTimesheetById = Value
		End Set
	End Property
	''' <summary>
	''' A Nothing assigned here is stored as is, so the getter can return Nothing even though the
	''' field starts as "".
	''' </summary>
	Public Overloads Property TimesheetPrintFooter() As String
		Get
			TimesheetPrintFooter = m_strTimesheetPrintFooter
		End Get
		Set(ByVal Value As String)
			m_strTimesheetPrintFooter = Value
		End Set
	End Property
	Public Overloads Property StatusId() As System.Guid
		Get
			StatusId = m_gudStatusId
		End Get
		Set(ByVal Value As System.Guid)
			m_gudStatusId = Value
		End Set
	End Property
	''' <summary>
	''' Any Date is accepted, including values earlier than CreationDate. No ordering between the
	''' three audit dates is enforced here.
	''' </summary>
	Public Overloads Property StatusChangeDate() As Date
		Get
			StatusChangeDate = m_dtStatusChangeDate
		End Get
		Set(ByVal Value As Date)
			m_dtStatusChangeDate = Value
		End Set
	End Property
	Public Overloads Property CreationDate() As Date
		Get
			CreationDate = m_dtCreationDate
		End Get
		Set(ByVal Value As Date)
			m_dtCreationDate = Value
		End Set
	End Property
	Public Overloads Property CreatedById() As System.Guid
		Get
			CreatedById = m_gudCreatedById
		End Get
		Set(ByVal Value As System.Guid)
			m_gudCreatedById = Value
		End Set
	End Property
	Public Overloads Property ModificationDate() As Date
		Get
			ModificationDate = m_dtModificationDate
		End Get
		Set(ByVal Value As Date)
			m_dtModificationDate = Value
		End Set
	End Property
	Public Overloads Property ModifyById() As System.Guid
		Get
			ModifyById = m_gudModifyById
		End Get
		Set(ByVal Value As System.Guid)
			m_gudModifyById = Value
		End Set
	End Property
	''' <summary>
	''' Read by Account() to load the account record. Since the primary field name is AccountId,
	''' this is the value the base record is keyed on.
	''' </summary>
	Public Overloads Property AccountId() As System.Guid
		Get
			AccountId = m_gudAccountId
		End Get
		Set(ByVal Value As System.Guid)
			m_gudAccountId = Value
		End Set
	End Property

	''' <summary>
	''' Loads on first call only: the format is looked up by its Id as a string and kept. If the
	''' lookup gives Nothing, nothing is cached and the next call queries again. The lookup
	''' functions below follow the same pattern.
	''' </summary>
	Public Function TimeEntryHoursFormat() As TimeEntryHoursFormat
		' The collection object is declared here but only created inside the If. A call that finds
		' the cache already filled makes no collection object and runs no query.
		Dim thrsFormat As TimeEntryHoursFormats
		If m_objTimeEntryHoursFormat Is Nothing Then
			thrsFormat = New TimeEntryHoursFormats
			' The key goes to GetById as the Guid's standard string form, lowercase hex in groups
			' with hyphens, not as a Guid value.
			m_objTimeEntryHoursFormat = thrsFormat.GetById(m_gudTimeEntryHoursFormatId.ToString)
		End If
		TimeEntryHoursFormat = m_objTimeEntryHoursFormat
	End Function
	''' <summary>
	''' Same load-once pattern as TimeEntryHoursFormat, keyed on TimeEntryClockFormatId.
	''' </summary>
	Public Function TimeEntryClockFormat() As TimeEntryClockFormat
		Dim tclkFormat As TimeEntryClockFormats
		If m_objTimeEntryClockFormat Is Nothing Then
			tclkFormat = New TimeEntryClockFormats
			m_objTimeEntryClockFormat = tclkFormat.GetById(m_gudTimeEntryClockFormatId.ToString)
		End If
		TimeEntryClockFormat = m_objTimeEntryClockFormat
	End Function
	Public Function ShowAdditionalTaskInformationTypeinTimesheet() As ShowAdditionalTaskInformationTypeinTimesheet
		Dim stinfotypeints As ShowAdditionalTaskInformationTypeinTimesheets
		If m_objShowAdditionalTaskInformationTypeinTimesheet Is Nothing Then
			stinfotypeints = New ShowAdditionalTaskInformationTypeinTimesheets
			m_objShowAdditionalTaskInformationTypeinTimesheet = stinfotypeints.GetById(m_gudShowAdditionalTaskInformationTypeinTimesheetId.ToString)
		End If
		ShowAdditionalTaskInformationTypeinTimesheet = m_objShowAdditionalTaskInformationTypeinTimesheet
	End Function
	Public Function ShowAdditionalProjectInformationTypeinTimesheet() As ShowAdditionalProjectInformationTypeinTimesheet
		Dim spinfotypeints As ShowAdditionalProjectInformationTypeinTimesheets
		If m_objShowAdditionalProjectInformationTypeinTimesheet Is Nothing Then
			spinfotypeints = New ShowAdditionalProjectInformationTypeinTimesheets
			m_objShowAdditionalProjectInformationTypeinTimesheet = spinfotypeints.GetById(m_gudShowAdditionalProjectInformationTypeinTimesheetId.ToString)
		End If
		ShowAdditionalProjectInformationTypeinTimesheet = m_objShowAdditionalProjectInformationTypeinTimesheet
	End Function
	''' <summary>
	''' Same pattern, keyed on TimeEntryModeId. A Nothing result is not cached, so every later call
	''' queries again until one lookup succeeds.
	''' </summary>
	Public Function TimeEntryMode() As TimeEntryMode
		Dim teMode As TimeEntryModes
		If m_objTimeEntryMode Is Nothing Then
			teMode = New TimeEntryModes
			m_objTimeEntryMode = teMode.GetById(m_gudTimeEntryModeId.ToString)
		End If
		TimeEntryMode = m_objTimeEntryMode
	End Function
	Public Function SortTimesheetBy() As SortTimesheetBy
		Dim stimesheetbysort As SortTimesheetBys
		If m_objSortTimesheetBy Is Nothing Then
			stimesheetbysort = New SortTimesheetBys
			m_objSortTimesheetBy = stimesheetbysort.GetById(m_gudSortTimesheetById.ToString)
		End If
		SortTimesheetBy = m_objSortTimesheetBy
	End Function
	''' <summary>
	''' Same pattern, keyed on ShowCostCenterInTimesheetById. This is separate from the Boolean
	''' ShowCostCenterinTimeSheet flag, which no code here reads.
	''' </summary>
	Public Function ShowCostCenterInTimesheetBy() As ShowCostCenterInTimesheetBy
		Dim sshowcostcenterbycollection As ShowCostCenterInTimesheetBys
		If m_objShowCostCenterInTimesheetBy Is Nothing Then
			sshowcostcenterbycollection = New ShowCostCenterInTimesheetBys
			m_objShowCostCenterInTimesheetBy = sshowcostcenterbycollection.GetById(m_gudShowCostCenterInTimesheetById.ToString)
		End If
		ShowCostCenterInTimesheetBy = m_objShowCostCenterInTimesheetBy
	End Function
	''' <summary>
	''' Differs from the other lookups because Utilities.GetStatus returns an ArrayList. The True,
	''' False and "" arguments are passed as fixed values on every call.
	''' </summary>
	Public Function Status() As Status
		Dim pstatuses As ArrayList
		If m_objStatus Is Nothing Then
			pstatuses = New ArrayList
			' The list made on the line above is replaced here by the returned list. Only the
			' returned list is examined after this.
			pstatuses = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
			' Only the first entry of the list is kept. An empty list leaves the cache empty, so
			' this returns Nothing and the search runs again on the next call.
			If pstatuses.Count > 0 Then
				' ArrayList items are typed Object, so this assignment converts at run time. If
				' the first item is not a Status, the conversion raises an error instead of
				' caching the item. For example, when three entries come back, entries one and two
				' are ignored.
				m_objStatus = pstatuses(0)
			End If
		End If
		Status = m_objStatus
	End Function
	''' <summary>
	''' CreatedBy and ModifyBy keep separate caches, so both are loaded even when the two ids are
	''' equal.
	''' </summary>
	Public Function CreatedBy() As Employee
		Dim pemps As Employees
		If m_objCreatedBy Is Nothing Then
			pemps = New Employees
			m_objCreatedBy = pemps.GetById(m_gudCreatedById.ToString)
		End If
		CreatedBy = m_objCreatedBy
	End Function
	''' <summary>
	''' Mirrors CreatedBy, keyed on ModifyById. It is cached separately even when it names the same
	''' employee.
	''' </summary>
	Public Function ModifyBy() As Employee
		Dim pemps As Employees
		If m_objModifyBy Is Nothing Then
			pemps = New Employees
			m_objModifyBy = pemps.GetById(m_gudModifyById.ToString)
		End If
		ModifyBy = m_objModifyBy
	End Function
	''' <summary>
	''' Uses the same load-once rule. Because AccountId is the primary field, this is the account
	''' whose settings this record holds.
	''' </summary>
	Public Function Account() As Account
		Dim paccts As Accounts
		If m_objAccount Is Nothing Then
			paccts = New Accounts
			m_objAccount = paccts.GetById(m_gudAccountId.ToString)
		End If
		Account = m_objAccount
	End Function
	''' <summary>
	''' The key handed over by the base record goes to TimesheetSetupId. AccountId, which the
	''' constructor names as the primary field, is not touched here.
	''' </summary>
	Public Overloads Overrides Sub SetId(ByVal PKId As System.Guid)
		' Goes through the property setter, which only stores the value, so no lookup cache is
		' cleared by a new key.
		TimesheetSetupId = PKId
	End Sub
	''' <summary>
	''' Without bClone the result is a new record holding only the field defaults declared above.
	''' Values reach it only when Clone is called.
	''' </summary>
	Public Overloads Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
		' Creating the copy runs the constructor, so the table name and the primary field name are
		' set on it even when no values are copied.
		Dim object2 As New TimesheetSetup
		If bClone = True Then
			' The new instance is passed to Clone, which runs only when bClone is True. Whatever
			' values the copy ends up with come from that call, not from this method.
			Clone(object2)
		End If
		Copy = object2
	End Function
	''' <summary>
	''' Returned as a literal, so renaming the TimesheetSetups class means changing this string as
	''' well.
	''' </summary>
	Public Overrides Function GetTableLevelClassName() As String
		' The plural name of the collection class, which is distinct from the table name
		' "tblTimesheetSetup" set in the constructor.
		GetTableLevelClassName = "TimesheetSetups"
	End Function
End Class
