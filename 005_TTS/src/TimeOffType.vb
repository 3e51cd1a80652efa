''' -----------------------------------------------------------------------------
''' Project	 : TTS
''' Class	 : TimeOffType
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' This object represents the properties and methods of a TimeOffType Record.
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Partial Public Class TimeOffType
    Inherits BaseRecord

	''' <summary>
	''' Guids start as Guid.Empty and dates as 1/1/1900. Both stand for "not set".
	''' </summary>
	Dim m_gudTimeOffTypeId As System.Guid
	Dim m_strName As String = ""
	Dim m_bIsRequestRequired As Boolean = False
	Dim m_gudStatusId As System.Guid
	Dim m_dtStatusChangeDate As DateTime = #1/1/1900#
	Dim m_dtCreationDate As DateTime = #1/1/1900#
	Dim m_gudCreatedById As System.Guid
	Dim m_dtModificationDate As DateTime = #1/1/1900#
	Dim m_gudModifyById As System.Guid
	Dim m_gudAccountId As System.Guid

	''' <summary>
	''' The related objects are loaded on first use and then cached. Changing StatusId, CreatedById,
	''' ModifyById or AccountId afterwards does not reload them.
	''' </summary>
	Dim m_objStatus As Status
	Dim m_objCreatedBy As Employee
	Dim m_objModifyBy As Employee
	Dim m_objAccount As Account

	Public Sub New()
		MyBase.New()

		' The base class uses this table and key name for this record.
		m_strTableName= "tblTimeOffType"
		m_strPrimaryFieldName = "TimeOffTypeId"

	End Sub

#Region "Properties"
	Public Property TimeOffTypeId() As System.Guid
		Get
			Return m_gudTimeOffTypeId
		End Get
		Set
			m_gudTimeOffTypeId = Value
		End Set
	End Property

	Public Property Name() As String
		Get
			Return m_strName
		End Get
		Set
			m_strName = Value
		End Set
	End Property

	Public Property IsRequestRequired() As Boolean
		Get
			Return m_bIsRequestRequired
		End Get
		Set
			m_bIsRequestRequired = Value
		End Set
	End Property

	Public Property StatusId() As System.Guid
		Get
			Return m_gudStatusId
		End Get
		Set
			m_gudStatusId = Value
		End Set
	End Property

	Public Property StatusChangeDate() As DateTime
		Get
			Return m_dtStatusChangeDate
		End Get
		Set
			m_dtStatusChangeDate = Value
		End Set
	End Property

	Public Property CreationDate() As DateTime
		Get
			Return m_dtCreationDate
		End Get
		Set
			m_dtCreationDate = Value
		End Set
	End Property

	Public Property CreatedById() As System.Guid
		Get
			Return m_gudCreatedById
		End Get
		Set
			m_gudCreatedById = Value
		End Set
	End Property

	Public Property ModificationDate() As DateTime
		Get
			Return m_dtModificationDate
		End Get
		Set
			m_dtModificationDate = Value
		End Set
	End Property

	Public Property ModifyById() As System.Guid
		Get
			Return m_gudModifyById
		End Get
		Set
			m_gudModifyById = Value
		End Set
	End Property

	Public Property AccountId() As System.Guid
		Get
			Return m_gudAccountId
		End Get
		Set
			m_gudAccountId = Value
		End Set
	End Property

#End Region

	''' <summary>
	''' Gets one row as an object based on the PK ID passed in
	''' </summary>
	Public Function Status() As Status
	
		' Only the first returned row is used. If none is found, Nothing is returned and the
		' lookup runs again on the next call.
		If m_objStatus Is Nothing Then
			
			Dim objArrayList As ArrayList = New ArrayList
			objArrayList = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
				
			If objArrayList.Count > 0 Then
				m_objStatus = DirectCast(objArrayList(0), Status)
			End If
		
		End If

		Return m_objStatus		
	End Function

	''' <summary>
	''' Gets one row as an object based on the PK ID passed in
	''' </summary>
	Public Function CreatedBy() As Employee
		' If GetById returns Nothing, the cache stays empty and the lookup repeats on every call.
		If m_objCreatedBy Is Nothing Then
			Dim objCollection As Employees = New Employees
			m_objCreatedBy = DirectCast(objCollection.GetById(m_gudCreatedById.ToString), Employee)
		End If

		Return m_objCreatedBy
	End Function

	''' <summary>
	''' Gets one row as an object based on the PK ID passed in
	''' </summary>
	Public Function ModifyBy() As Employee
		If m_objModifyBy Is Nothing Then
			Dim objCollection As Employees = New Employees
			m_objModifyBy = DirectCast(objCollection.GetById(m_gudModifyById.ToString), Employee)
		End If

		Return m_objModifyBy
	End Function

	''' <summary>
	''' Gets one row as an object based on the PK ID passed in
	''' </summary>
	Public Function Account() As Account
		If m_objAccount Is Nothing Then
			Dim objCollection As Accounts = New Accounts
			m_objAccount = DirectCast(objCollection.GetById(m_gudAccountId.ToString), Account)
		End If

		Return m_objAccount
	End Function


	''' <summary>
	''' Sets the primary key value.
	''' </summary>
	''' <param name="pkId">The guid</param>
	''' <remarks>
	''' </remarks>
	Public Overrides Sub SetId(ByVal PKId As System.Guid)

		' Routed through the property so the base class can assign the key without knowing its
		' field.
		TimeOffTypeId = PKId

	End Sub

	Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
		Dim obj As TimeOffType = New TimeOffType

		' When bClone is False, the result is a new empty TimeOffType. When True, Clone fills that
		' new record from this one. Its related objects are not cached yet and load on demand.
		If bClone = True Then
		   Dim ObjectToCopyTo as BaseRecord = obj 
			Clone(objectToCopyTo)
			obj = CType(ObjectToCopyTo, TimeOffType)

		End If

		Return obj
	End Function

	Public Overrides Function GetTableLevelClassName() As String
		' Names the matching collection class, not a table.
		GetTableLevelClassName = "TimeOffTypes"
	End Function

End Class
