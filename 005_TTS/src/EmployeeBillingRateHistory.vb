''' <summary>
''' Holds one row of an employee's billing history: a billing rate and an employee rate, a start
''' date and an EnadDate, a status, audit fields and an account id. The plain properties only read
''' and write private fields. Status, Employee, CreatedBy, ModifyBy and Account turn the matching
''' Guid ids into full objects on first call and cache them. The constructor gives BaseRecord the
''' table name and primary key field name, and SetId, Copy and GetTableLevelClassName are overrides
''' that BaseRecord calls.
''' </summary>
Public Class EmployeeBillingRateHistory
	Inherits BaseRecord

#Region "Properties"

	Private m_gudEmployeeId As System.Guid
	Private m_gudEmployeeBillingRateHistoryId As System.Guid
	Private m_dcBillingRate As Decimal = 0
	Private m_dcEmployeeRate As Decimal = 0
	''' <summary>
	''' Date is a value type and cannot be Nothing, so every date field starts at the same fixed
	''' value until it is set.
	''' </summary>
	Private m_dtStartDate As Date = #01/01/1900#
	Private m_dtEnadDate As Date = #01/01/1900#
	Private m_gudStatusId As System.Guid
	Private m_dtStatusChangeDate As Date = #01/01/1900#
	Private m_dtCreationDate As Date = #01/01/1900#
	Private m_gudCreatedById As System.Guid
	Private m_dtModificationDate As Date = #01/01/1900#
	Private m_gudModifyById As System.Guid
	Private m_gudAccountId As System.Guid


	Public Property EmployeeBillingRateHistoryId() As System.Guid
		Get
			Return m_gudEmployeeBillingRateHistoryId
		End Get
		Set(ByVal value As System.Guid)
			m_gudEmployeeBillingRateHistoryId = value
		End Set
	End Property


	Public Property BillingRate() As Decimal
		Get
			Return m_dcBillingRate
		End Get
		Set(ByVal value As Decimal)
			m_dcBillingRate = value
		End Set
	End Property

	Public Property EmployeeRate() As Decimal
		Get
			Return m_dcEmployeeRate
		End Get
		Set(ByVal value As Decimal)
			m_dcEmployeeRate = value
		End Set
	End Property


	Public Property EmployeeId() As System.Guid
		Get
			Return m_gudEmployeeId
		End Get
		Set(ByVal value As System.Guid)
			m_gudEmployeeId = value
		End Set
	End Property


	Public Property StartDate() As Date
		Get
			Return m_dtStartDate
		End Get
		Set(ByVal value As Date)
			m_dtStartDate = value
		End Set
	End Property


	Public Property EnadDate() As Date
		Get
			Return m_dtEnadDate
		End Get
		Set(ByVal value As Date)
			m_dtEnadDate = value
		End Set
	End Property


	Public Property StatusId() As System.Guid
		Get
			Return m_gudStatusId
		End Get
		Set(ByVal value As System.Guid)
			m_gudStatusId = value
		End Set
	End Property


	Public Property StatusChangeDate() As Date
		Get
			Return m_dtStatusChangeDate
		End Get
		Set(ByVal value As Date)
			m_dtStatusChangeDate = value
		End Set
	End Property


	Public Property CreationDate() As Date
		Get
			Return m_dtCreationDate
		End Get
		Set(ByVal value As Date)
			m_dtCreationDate = value
		End Set
	End Property


	Public Property CreatedById() As System.Guid
		Get
			Return m_gudCreatedById
		End Get
		Set(ByVal value As System.Guid)
			m_gudCreatedById = value
		End Set
	End Property

	Public Property ModificationDate() As Date
		Get
			Return m_dtModificationDate
		End Get
		Set(ByVal value As Date)
			m_dtModificationDate = value
		End Set
	End Property

	Public Property ModifyById() As System.Guid
		Get
			Return m_gudModifyById
		End Get
		Set(ByVal value As System.Guid)
			m_gudModifyById = value
		End Set
	End Property

	Public Property AccountId() As System.Guid
		Get
			Return m_gudAccountId
		End Get
		Set(ByVal value As System.Guid)
			m_gudAccountId = value
		End Set
	End Property

#End Region

#Region "Other Properties"

	Private m_objStatus As Status
	Private m_objCreatedBy As Employee
	Private m_objEmployee As Employee
	Private m_objModifyBy As Employee
	Private m_objAccount As Account

	''' <summary>
	''' Takes the first item that Utilities.GetStatus returns for StatusId and caches it. If the
	''' list is empty, the result stays Nothing, so the next call queries again.
	''' </summary>
	Public Function Status() As Status
		If m_objStatus Is Nothing Then
			Dim objStatuss As New System.Collections.ArrayList
			' The ArrayList created just above is replaced by this result.
			objStatuss = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
			If objStatuss.Count > 0 Then
				m_objStatus = objStatuss.Item(0)
			End If
		End If
		Return m_objStatus
	End Function

	''' <summary>
	''' The object is cached on first call and never cleared, so changing CreatedById later still
	''' returns the employee loaded first. ModifyBy, Account and Employee behave the same way.
	''' </summary>
	Public Function CreatedBy() As Employee
		If m_objCreatedBy Is Nothing Then
			Dim objEmployees As New Employees()
			' The Guid is passed to GetById as its string form.
			m_objCreatedBy = objEmployees.GetById(m_gudCreatedById.ToString)
		End If
		Return m_objCreatedBy
	End Function

	Public Function ModifyBy() As Employee
		If m_objModifyBy Is Nothing Then
			Dim objEmployees As New Employees()
			m_objModifyBy = objEmployees.GetById(m_gudModifyById.ToString)
		End If
		Return m_objModifyBy
	End Function

	Public Function Account() As Account
		If m_objAccount Is Nothing Then
			Dim objAccounts As New Accounts()
			m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
		End If
		Return m_objAccount
	End Function


	Public Function Employee() As Employee
		If m_objEmployee Is Nothing Then
			Dim objEmployees As New Employees
			m_objEmployee = objEmployees.GetById(m_gudEmployeeId.ToString)
		End If
		Return m_objEmployee
	End Function
#End Region

#Region "Functions"


	''' <summary>
	''' The base constructor runs first, then the table and key field names are set for BaseRecord
	''' to use.
	''' </summary>
	Public Sub New()
		MyBase.New()
		m_strTableName = "tblEmployeeBillingRateHistory"
		m_strPrimaryFieldName = "EmployeeBillingRateHistoryId"
	End Sub


	''' <summary>
	''' Writes the given key into EmployeeBillingRateHistoryId, the property named by
	''' m_strPrimaryFieldName.
	''' </summary>
	Public Overrides Sub SetId(ByVal PKId As System.Guid)
		Me.EmployeeBillingRateHistoryId = PKId
	End Sub


	''' <summary>
	''' Always returns a new EmployeeBillingRateHistory. Only when bClone is True is that instance
	''' passed to Clone. Otherwise it keeps its constructor defaults.
	''' </summary>
	Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
		Dim objEmployeeBillingRateHistory As New EmployeeBillingRateHistory
		If bClone = True Then
			Me.Clone(objEmployeeBillingRateHistory)
		End If
		Return objEmployeeBillingRateHistory
	End Function
	''' <summary>
	''' Returns the collection class name exactly as spelled, with the "s" added directly to the
	''' record class name.
	''' </summary>
	Public Overrides Function GetTableLevelClassName() As String
		Return "EmployeeBillingRateHistorys"
	End Function
#End Region
End Class
