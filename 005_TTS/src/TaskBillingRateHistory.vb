''' <summary>
''' Holds one row of task billing-rate history: billing and employee rates, start and end dates, a
''' status, audit ids and an account id, with the table and key-column names set for the inherited
''' record base. Related Status, Employee and Account objects are fetched on first request from
''' their Guid fields and then cached in private fields. The ids must therefore be set before those
''' getters are first called. SetId, Copy and GetTableLevelClassName override base members to supply
''' the key, a fresh instance and a collection class name.
''' </summary>
Public Class TaskBillingRateHistory
	Inherits BaseRecord

	Private m_gudTaskId As Guid
	Private m_gudTaskBillingRateHistoryId As Guid
	Private m_dcBillingRate As Decimal = 0
	Private m_dcEmployeeRate As Decimal = 0
	''' <summary>
	''' Every date field starts at this same fixed literal rather than Date's default value.
	''' </summary>
	Private m_dtStartDate As Date = #1/1/1900#
	Private m_dtEnadDate As Date = #1/1/1900#
	Private m_gudStatusId As Guid
	Private m_dtStatusChangeDate As Date = #1/1/1900#
	Private m_dtCreationDate As Date = #1/1/1900#
	Private m_gudCreatedById As Guid
	Private m_dtModificationDate As Date = #1/1/1900#
	Private m_gudModifyById As Guid
	Private m_gudAccountId As Guid


	''' <summary>
	''' Lazy caches filled by the lookup functions below; changing an id later does not clear them.
	''' </summary>
	Private m_objStatus As Status
	Private m_objTask As Employee
	Private m_objCreatedBy As Employee
	Private m_objModifyBy As Employee
	Private m_objAccount As Account


	''' <summary>
	''' Sets the inherited table and key-column names, so every instance carries them, including
	''' ones built by Copy.
	''' </summary>
	Public Sub New()
		m_strTableName = "tblTaskBillingRateHistory"
		m_strPrimaryFieldName = "TaskBillingRateHistoryId"
	End Sub

	Public Property TaskBillingRateHistoryId() As Guid
		Get
			Return m_gudTaskBillingRateHistoryId
		End Get
		Set(ByVal Value As Guid)
			m_gudTaskBillingRateHistoryId = Value
		End Set
	End Property


	Public Property BillingRate() As Decimal
		Get
			Return m_dcBillingRate
		End Get
		Set(ByVal Value As Decimal)
			m_dcBillingRate = Value
		End Set
	End Property

	Public Property TaskId() As Guid
		Get
			Return m_gudTaskId
		End Get
		Set(ByVal Value As Guid)
			m_gudTaskId = Value
		End Set
	End Property
	Public Property EmployeeRate() As Decimal
		Get
			Return m_dcEmployeeRate
		End Get
		Set(ByVal Value As Decimal)
			m_dcEmployeeRate = Value
		End Set
	End Property

	Public Property StartDate() As Date
		Get
			Return m_dtStartDate
		End Get
		Set(ByVal Value As Date)
			m_dtStartDate = Value
		End Set
	End Property


	Public Property EnadDate() As Date
		Get
			Return m_dtEnadDate
		End Get
		Set(ByVal Value As Date)
			m_dtEnadDate = Value
		End Set
	End Property

	Public Property StatusId() As Guid
		Get
			Return m_gudStatusId
		End Get
		Set(ByVal Value As Guid)
			m_gudStatusId = Value
		End Set
	End Property

	Public Property StatusChangeDate() As Date
		Get
			Return m_dtStatusChangeDate
		End Get
		Set(ByVal Value As Date)
			m_dtStatusChangeDate = Value
		End Set
	End Property

	Public Property CreationDate() As Date
		Get
			Return m_dtCreationDate
		End Get
		Set(ByVal Value As Date)
			m_dtCreationDate = Value
		End Set
	End Property

	Public Property CreatedById() As Guid
		Get
			Return m_gudCreatedById
		End Get
		Set(ByVal Value As Guid)
			m_gudCreatedById = Value
		End Set
	End Property
	Public Property ModificationDate() As Date
		Get
			Return m_dtModificationDate
		End Get
		Set(ByVal Value As Date)
			m_dtModificationDate = Value
		End Set
	End Property

	Public Property ModifyById() As Guid
		Get
			Return m_gudModifyById
		End Get
		Set(ByVal Value As Guid)
			m_gudModifyById = Value
		End Set
	End Property
	Public Property AccountId() As Guid
		Get
			Return m_gudAccountId
		End Get
		Set(ByVal Value As Guid)
			m_gudAccountId = Value
		End Set
	End Property

	''' <summary>
	''' Looks up the status by StatusId and keeps the first match; if none is found the cache stays
	''' Nothing, so the next call queries again.
	''' </summary>
	Public Function Status() As Status
		If m_objStatus Is Nothing Then
			Dim Statuses As New ArrayList
			Statuses = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
			If Statuses.Count > 0 Then
				m_objStatus = Statuses.Item(0)
			End If
		End If
		Return m_objStatus
	End Function

	Public Function CreatedBy() As Employee
		If m_objCreatedBy Is Nothing Then
			Dim Employees As New Employees
			' A Nothing result is not cached, so a missing employee is looked up again on every
			' call.
			m_objCreatedBy = Employees.GetById(m_gudCreatedById.ToString)
		End If
		Return m_objCreatedBy
	End Function
	''' <summary>
	''' Resolves TaskId through the Employees lookup and caches the result like the other getters.
	''' </summary>
	Public Function Task() As Employee
		If m_objTask Is Nothing Then
			Dim Employees As New Employees
			m_objTask = Employees.GetById(m_gudTaskId.ToString)
		End If
		Return m_objTask
	End Function
	Public Function ModifyBy() As Employee
		If m_objModifyBy Is Nothing Then
			Dim Employees As New Employees
			m_objModifyBy = Employees.GetById(m_gudModifyById.ToString)
		End If
		Return m_objModifyBy
	End Function

	Public Function Account() As Account
		If m_objAccount Is Nothing Then
			Dim Accounts As New Accounts
			m_objAccount = Accounts.GetById(m_gudAccountId.ToString)
		End If
		Return m_objAccount
	End Function

	''' <summary>
	''' Lets the base class assign a new primary key through the typed property.
	''' </summary>
	Public Overrides Sub SetId(ByVal PKId As System.Guid)
		TaskBillingRateHistoryId = PKId
	End Sub
	''' <summary>
	''' Without bClone this returns a blank instance with only constructor defaults. With bClone it
	''' hands the new instance to the inherited Clone before returning it.
	''' </summary>
	Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
		Dim newTaskBillingRateHistory As New TaskBillingRateHistory
		If bClone Then
			Clone(newTaskBillingRateHistory)
		End If
		Return newTaskBillingRateHistory
	End Function

	Public Overrides Function GetTableLevelClassName() As String

		' Returns the collection class name, which differs from the table name set in the
		' constructor.
		Return "TaskBillingRateHistorys"
	End Function


End Class
