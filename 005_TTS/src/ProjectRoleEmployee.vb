''' <summary>
''' Holds one row of tblProjectRoleEmployee, which links an employee to a project role within a
''' project, along with its status, account and audit fields. The id and date properties are plain
''' getters and setters over private fields. ProjectRole, Employee, Status, CreatedBy, ModifyBy and
''' Account each look up the related object from its id on the first call and keep it in a field for
''' later calls. The constructor gives BaseRecord the table and key field names, and SetId, Copy and
''' GetTableLevelClassName override BaseRecord members.
''' </summary>
Public Class ProjectRoleEmployee

    Inherits BaseRecord


    Private m_gudProjectRoleEmployeeId As Guid

    Private m_gudProjectId As Guid

    Private m_gudProjectRoleId As Guid

    Private m_gudEmployeeId As Guid

    Private m_gudStatusId As Guid

    ''' <summary>
    ''' The 1/1/1900 default is the same value the ProjectRoleEmployees query methods treat as an
    ''' unset date filter.
    ''' </summary>
    Private m_dtStatusChangeDate As Date = #1/1/1900#

    Private m_dtCreationDate As Date = #1/1/1900#

    Private m_gudCreatedById As Guid

    Private m_dtModificationDate As Date = #1/1/1900#

    Private m_gudModifyById As Guid

    Private m_gudAccountId As Guid

    ''' <summary>
    ''' Selected is only held in memory here; GetProjectRoleEmployees can filter on a Selected
    ''' column of the table.
    ''' </summary>
    Private m_bolSelected As Boolean

    Private m_objProjectRole As ProjectRole

    Private m_objEmployee As Employee

    Private m_objStatus As Status

    Private m_objCreatedBy As Employee

    Private m_objModifyBy As Employee

    Private m_objAccount As Account

    ' TTS 3.3.01
    ' TTS-171 - Add Class to run report and screen on Project Roles employees in projects

    Public Sub New()
        ' These names tell the base class which table and primary key column this record maps to.
        m_strTableName = "tblProjectRoleEmployee"
        m_strPrimaryFieldName = "ProjectRoleEmployeeId"

    End Sub

    Public Property Selected() As Boolean
        Get
            Selected = m_bolSelected
        End Get
        Set(ByVal Value As Boolean)
            m_bolSelected = Value
        End Set
    End Property

	Public Property ProjectRoleEmployeeId() As Guid
		Get
			ProjectRoleEmployeeId = m_gudProjectRoleEmployeeId
		End Get
		Set(ByVal Value As Guid)
			m_gudProjectRoleEmployeeId = Value
		End Set
	End Property

	Public Property ProjectId() As Guid
		Get
			ProjectId = m_gudProjectId
		End Get
		Set(ByVal Value As Guid)
			m_gudProjectId = Value
		End Set
	End Property

	Public Property ProjectRoleId() As Guid
		Get
			ProjectRoleId = m_gudProjectRoleId
		End Get
		Set(ByVal Value As Guid)
			m_gudProjectRoleId = Value
		End Set
	End Property

	Public Property EmployeeId() As Guid
		Get
			EmployeeId = m_gudEmployeeId
		End Get
		Set(ByVal Value As Guid)
			m_gudEmployeeId = Value
		End Set
	End Property

	Public Property StatusId() As Guid
		Get
			StatusId = m_gudStatusId
		End Get
		Set(ByVal Value As Guid)
			m_gudStatusId = Value
		End Set
	End Property

	Public Property StatusChangeDate() As Date
		Get
			StatusChangeDate = m_dtStatusChangeDate
		End Get
		Set(ByVal Value As Date)
			m_dtStatusChangeDate = Value
		End Set
	End Property

	Public Property CreationDate() As Date
		Get
			CreationDate = m_dtCreationDate
		End Get
		Set(ByVal Value As Date)
			m_dtCreationDate = Value
		End Set
	End Property

	Public Property CreatedById() As Guid
		Get
			CreatedById = m_gudCreatedById
		End Get
		Set(ByVal Value As Guid)
			m_gudCreatedById = Value
		End Set
	End Property

	Public Property ModificationDate() As Date
		Get
			ModificationDate = m_dtModificationDate
		End Get
		Set(ByVal Value As Date)
			m_dtModificationDate = Value
		End Set
	End Property

	Public Property ModifyById() As Guid
		Get
			ModifyById = m_gudModifyById
		End Get
		Set(ByVal Value As Guid)
			m_gudModifyById = Value
		End Set
	End Property

	Public Property AccountId() As Guid
		Get
			AccountId = m_gudAccountId
		End Get
		Set(ByVal Value As Guid)
			m_gudAccountId = Value
		End Set
	End Property

	''' <summary>
	''' Loads the role through ProjectRoles.GetById, passing the id as a string, and caches it. A
	''' Nothing result is not cached, so the lookup runs again on the next call. A later change to
	''' ProjectRoleId does not replace an object already cached.
	''' </summary>
	Public Function ProjectRole() As ProjectRole

		If m_objProjectRole Is Nothing Then
			Dim objProjectRoles As New ProjectRoles
			m_objProjectRole = objProjectRoles.GetById(m_gudProjectRoleId.ToString)
		End If
		ProjectRole = m_objProjectRole

	End Function

	''' <summary>
	''' Uses the same lazy pattern. CreatedBy and ModifyBy use the same Employees lookup but keep
	''' separate caches, so the three may hold different objects even when their ids match.
	''' </summary>
	Public Function Employee() As Employee

		If m_objEmployee Is Nothing Then
			Dim objEmployees As New Employees
			m_objEmployee = objEmployees.GetById(m_gudEmployeeId.ToString)
		End If
		Employee = m_objEmployee

	End Function

	Public Function Status() As Status
		Dim arrStatusList As ArrayList

		If m_objStatus Is Nothing Then
			arrStatusList = New ArrayList
			' Only the first entry of the returned list is used. An empty list leaves the cache
			' empty, so the next call queries again.
			arrStatusList = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")

			If arrStatusList.Count > 0 Then
				m_objStatus = arrStatusList(0)
			End If
		End If
		Status = m_objStatus

	End Function

	Public Function CreatedBy() As Employee

		If m_objCreatedBy Is Nothing Then
			Dim objEmployees As New Employees
			m_objCreatedBy = objEmployees.GetById(m_gudCreatedById.ToString)
		End If
		CreatedBy = m_objCreatedBy

	End Function

	Public Function ModifyBy() As Employee

		If m_objModifyBy Is Nothing Then
			Dim objEmployees As New Employees
			m_objModifyBy = objEmployees.GetById(m_gudModifyById.ToString)
		End If
		ModifyBy = m_objModifyBy

	End Function

	Public Function Account() As Account

		If m_objAccount Is Nothing Then
			Dim objAccounts As New Accounts
			m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
		End If
		Account = m_objAccount

	End Function

	''' <summary>
	''' Assigns the given key to ProjectRoleEmployeeId, which is the primary field named in the
	''' constructor.
	''' </summary>
	Public Overrides Sub SetId(ByVal PKId As System.Guid)

		Me.ProjectRoleEmployeeId = PKId

	End Sub

	''' <summary>
	''' Always returns a new ProjectRoleEmployee. Me.Clone is called with it only when bClone is
	''' True; otherwise the caller gets a record with default values, meaning empty Guids and
	''' 1/1/1900 dates.
	''' </summary>
	Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object

		Dim objNew As New ProjectRoleEmployee
		If bClone Then
			Me.Clone(objNew)
		End If
		Return objNew

	End Function

	''' <summary>
	''' Names ProjectRoleEmployees as the collection class that goes with this record.
	''' </summary>
	Public Overrides Function GetTableLevelClassName() As String
		GetTableLevelClassName = "ProjectRoleEmployees"
	End Function

End Class
