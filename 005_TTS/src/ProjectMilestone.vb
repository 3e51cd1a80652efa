' Holds one project milestone record mapped to tblProjectMilestone, with primary field
' ProjectMilestoneId, and exposes each column as a property backed by a private field. The related
' Project, Status, creator, modifier and Account objects are looked up from their id fields on
' first request. Each is then cached in its m_obj field and reused. SetId, Copy and
' GetTableLevelClassName override BaseRecord members.
Imports TTSL
Public Class ProjectMilestone
	Inherits BaseRecord

	''' <summary>
	''' Guid fields start as Guid.Empty and date fields as #1/1/1900#, the same value the
	''' ProjectEmployeeRates query filters treat as no date.
	''' </summary>
	Private m_gudProjectMilestoneId As Guid
	Private m_intID As Integer = 0
	Private m_dtMilestoneDate As DateTime = #1/1/1900#
	Private m_strMilestoneDescription As String = ""
	Private m_strComments As String = ""
	Private m_bCompleted As Boolean = False
	Private m_gudProjectId As Guid
	Private m_gudStatusId As Guid
	Private m_dtStatusChangeDate As DateTime = #1/1/1900#
	Private m_dtCreationDate As DateTime = #1/1/1900#
	Private m_gudCreatedById As Guid
	Private m_dtModificationDate As DateTime = #1/1/1900#
	Private m_gudModifyById As Guid
	Private m_gudAccountId As Guid
	''' <summary>
	''' Caches for the related objects; each stays Nothing until its accessor first finds a match.
	''' </summary>
	Private m_objProject As Project
	Private m_objStatus As Status
	Private m_objCreatedBy As Employee
	Private m_objModifyBy As Employee
	Private m_objAccount As Account

	''' <summary>
	''' Sets the base fields m_strTableName and m_strPrimaryFieldName; every other field keeps its
	''' declared default.
	''' </summary>
	Public Sub New()
		MyBase.New()
		m_strTableName = "tblProjectMilestone"
		m_strPrimaryFieldName = "ProjectMilestoneId"
	End Sub

	Public Property ProjectMilestoneId() As Guid
		Get
			Return m_gudProjectMilestoneId
		End Get
		Set(ByVal vNewValue As Guid)
			m_gudProjectMilestoneId = vNewValue
		End Set
	End Property

	Public Property ID() As Integer
		Get
			Return m_intID
		End Get
		Set(ByVal vNewValue As Integer)
			m_intID = vNewValue
		End Set
	End Property

	Public Property MilestoneDate() As DateTime
		Get
			Return m_dtMilestoneDate
		End Get
		Set(ByVal vNewValue As DateTime)
			m_dtMilestoneDate = vNewValue
		End Set
	End Property

	Public Property MilestoneDescription() As String
		Get
			Return m_strMilestoneDescription
		End Get
		Set(ByVal vNewValue As String)
			m_strMilestoneDescription = vNewValue
		End Set
	End Property

	Public Property Comments() As String
		Get
			Return m_strComments
		End Get
		Set(ByVal vNewValue As String)
			m_strComments = vNewValue
		End Set
	End Property

	Public Property Completed() As Boolean
		Get
			Return m_bCompleted
		End Get
		Set(ByVal vNewValue As Boolean)
			m_bCompleted = vNewValue
		End Set
	End Property

	Public Property ProjectId() As Guid
		Get
			Return m_gudProjectId
		End Get
		Set(ByVal vNewValue As Guid)
			m_gudProjectId = vNewValue
		End Set
	End Property

	Public Property StatusId() As Guid
		Get
			Return m_gudStatusId
		End Get
		Set(ByVal vNewValue As Guid)
			m_gudStatusId = vNewValue
		End Set
	End Property

	Public Property StatusChangeDate() As DateTime
		Get
			Return m_dtStatusChangeDate
		End Get
		Set(ByVal vNewValue As DateTime)
			m_dtStatusChangeDate = vNewValue
		End Set
	End Property

	Public Property CreationDate() As DateTime
		Get
			Return m_dtCreationDate
		End Get
		Set(ByVal vNewValue As DateTime)
			m_dtCreationDate = vNewValue
		End Set
	End Property

	Public Property CreatedById() As Guid
		Get
			Return m_gudCreatedById
		End Get
		Set(ByVal vNewValue As Guid)
			m_gudCreatedById = vNewValue
		End Set
	End Property

	Public Property ModificationDate() As DateTime
		Get
			Return m_dtModificationDate
		End Get
		Set(ByVal vNewValue As DateTime)
			m_dtModificationDate = vNewValue
		End Set
	End Property

	Public Property ModifyById() As Guid
		Get
			Return m_gudModifyById
		End Get
		Set(ByVal vNewValue As Guid)
			m_gudModifyById = vNewValue
		End Set
	End Property

	Public Property AccountId() As Guid
		Get
			Return m_gudAccountId
		End Get
		Set(ByVal vNewValue As Guid)
			m_gudAccountId = vNewValue
		End Set
	End Property

	''' <summary>
	''' Loads the Project by m_gudProjectId on the first call and returns the cached instance
	''' afterwards, even if ProjectId has changed since; with an unset id the lookup receives
	''' Guid.Empty's string.
	''' </summary>
	Public Function Project() As Project
		If m_objProject Is Nothing Then
			Dim cnnHR As New Projects
			m_objProject = cnnHR.GetById(m_gudProjectId.ToString)
		End If
		Return m_objProject
	End Function

	Public Function Status() As Status
		If m_objStatus Is Nothing Then
			Dim cnnHR As New ArrayList
			' GetStatus returns a list, and only its first entry is kept. If the list is empty,
			' m_objStatus stays Nothing, so Nothing is returned and the lookup runs again on the
			' next call.
			cnnHR = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
			If cnnHR.Count > 0 Then
				m_objStatus = cnnHR.Item(0)
			End If
		End If
		Return m_objStatus
	End Function

	''' <summary>
	''' CreatedBy and ModifyBy each create their own Employees collection and cache, so the same
	''' employee can be loaded twice.
	''' </summary>
	Public Function CreatedBy() As Employee
		If m_objCreatedBy Is Nothing Then
			Dim cnnHR As Employees = New Employees
			m_objCreatedBy = cnnHR.GetById(m_gudCreatedById.ToString)
		End If
		Return m_objCreatedBy
	End Function

	Public Function ModifyBy() As Employee
		If m_objModifyBy Is Nothing Then
			Dim cnnHR As Employees = New Employees
			m_objModifyBy = cnnHR.GetById(m_gudModifyById.ToString)
		End If
		Return m_objModifyBy
	End Function

	Public Function Account() As Account
		If m_objAccount Is Nothing Then
			Dim cnnHR As Accounts = New Accounts
			m_objAccount = cnnHR.GetById(m_gudAccountId.ToString)
		End If
		Return m_objAccount
	End Function

	''' <summary>
	''' Writes the given key into ProjectMilestoneId, the primary field named in the constructor.
	''' </summary>
	Public Overrides Sub SetId(PKId As System.Guid)
		Me.ProjectMilestoneId = PKId
	End Sub

	''' <summary>
	''' Always returns a new ProjectMilestone. The inherited Clone fills it from this record only
	''' when bClone is True; otherwise it holds the constructor defaults.
	''' </summary>
	Public Overrides Function Copy(Optional bClone As Boolean = False) As Object
		Dim objNewObject As New ProjectMilestone
		If bClone = True Then
			Clone(objNewObject)
		End If
		Copy = objNewObject
	End Function

	''' <summary>
	''' Returns the plural collection name as a plain string.
	''' </summary>
	Public Overrides Function GetTableLevelClassName() As String
		Return "ProjectMilestones"
	End Function
End Class
