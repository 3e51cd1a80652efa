''' <summary>
''' Holds one row of project settings from tblProjectSetup: boolean switches for project codes,
''' lists, reports and templates, a code prefix, and status, audit and account references. The
''' constructor gives BaseRecord the table name and the primary field name, so the inherited
''' persistence code knows where the row lives. The Guid properties are plain storage. Status,
''' CreatedBy, ModifyBy and Account each turn one of those Guids into an object on first call and
''' cache it. SetId, Copy and GetTableLevelClassName are overrides that BaseRecord calls, so a new
''' or cloned record gets its key, its copy and its collection class name from here.
''' </summary>
Public Class ProjectSetup
  Inherits BaseRecord

  Private m_gudProjectSetupId As Guid
  ''' <summary>
  ''' Every switch starts False and the prefix starts empty, so a new instance that is not filled
  ''' from storage has all options off.
  ''' </summary>
  Private m_bAutoGenerateProjectCode As Boolean = False
  Private m_bShowCompletedProjectInProjectList As Boolean = False
  Private m_bShowClientDepartmentInProject As Boolean = False
  Private m_bIncludeCurrentYearInProjectCode As Boolean = False
  Private m_bAutomaticallyIncludeAdministratorInProjectTeam As Boolean = False
  Private m_bShowDisableProjectInReport As Boolean = False
  Private m_bProjectTemplateMandatory As Boolean = False
  Private m_strProjectCodePrefix As String = ""
  Private m_gudStatusId As Guid
  ''' <summary>
  ''' All three dates start at the same fixed tick value rather than the default Date, so an unset
  ''' date is one known value.
  ''' </summary>
  Private m_dtStatusChangeDate As Date = New Date(599266080000000000L)
  Private m_dtCreationDate As Date = New Date(599266080000000000L)
  Private m_gudCreatedById As Guid
  Private m_dtModificationDate As Date = New Date(599266080000000000L)
  Private m_gudModifyById As Guid
  Private m_gudAccountId As Guid
  
  ''' <summary>
  ''' Caches for the lazy lookups below; each stays Nothing until its function runs and finds a
  ''' match.
  ''' </summary>
  Private m_objStatus As Status
  Private m_objCreatedBy As TTS.Employee
  Private m_objModifyBy As TTS.Employee
  Private m_objAccount As TTS.Account
  
  Sub New()
    MyBase.New
    ' The inherited persistence code reads these two fields. The primary field is AccountId, not
    ' ProjectSetupId, so rows are keyed by account.
    m_strTableName = "tblProjectSetup"
    m_strPrimaryFieldName = "AccountId"
  End Sub
  
  Public Property ProjectSetupId() As Guid
    Get
      ProjectSetupId = m_gudProjectSetupId
    End Get
    Set
      m_gudProjectSetupId = Value
    End Set
  End Property
  
  Public Property AutoGenerateProjectCode() As Boolean
    Get
      AutoGenerateProjectCode = m_bAutoGenerateProjectCode
    End Get
    Set
     m_bAutoGenerateProjectCode = Value
    End Set
  End Property
  
  Public Property ShowCompletedProjectInProjectList() As Boolean
    Get
      ShowCompletedProjectInProjectList = m_bShowCompletedProjectInProjectList
    End Get
    Set
     m_bShowCompletedProjectInProjectList = Value
    End Set
  End Property
  
  Public Property ShowClientDepartmentInProject() As Boolean
    Get
      ShowClientDepartmentInProject = m_bShowClientDepartmentInProject
    End Get
    Set
     m_bShowClientDepartmentInProject = Value
    End Set
  End Property
  
  Public Property IncludeCurrentYearInProjectCode() As Boolean
    Get
      IncludeCurrentYearInProjectCode = m_bIncludeCurrentYearInProjectCode
    End Get
    Set
     m_bIncludeCurrentYearInProjectCode = Value
    End Set
  End Property
  
  Public Property AutomaticallyIncludeAdministratorInProjectTeam() As Boolean
    Get
      AutomaticallyIncludeAdministratorInProjectTeam = m_bAutomaticallyIncludeAdministratorInProjectTeam
    End Get
    Set
     m_bAutomaticallyIncludeAdministratorInProjectTeam = Value
    End Set
  End Property
  
  Public Property ShowDisableProjectInReport() As Boolean
    Get
      ShowDisableProjectInReport = m_bShowDisableProjectInReport
    End Get
    Set
     m_bShowDisableProjectInReport = Value
    End Set
  End Property
  
  Public Property ProjectTemplateMandatory() As Boolean
    Get
      ProjectTemplateMandatory = m_bProjectTemplateMandatory
    End Get
    Set
     m_bProjectTemplateMandatory = Value
    End Set
  End Property
  
  Public Property ProjectCodePrefix() As String
    Get
      ProjectCodePrefix = m_strProjectCodePrefix
    End Get
    Set
     m_strProjectCodePrefix = Value
    End Set
  End Property
  
  Public Property StatusId() As Guid
    Get
      StatusId = m_gudStatusId
    End Get
    Set
     m_gudStatusId = Value
    End Set
  End Property
  
  Public Property StatusChangeDate() As Date
    Get
      StatusChangeDate = m_dtStatusChangeDate
    End Get
    Set
     m_dtStatusChangeDate = Value
    End Set
  End Property
  
  Public Property CreationDate() As Date
    Get
      CreationDate = m_dtCreationDate
    End Get
    Set
     m_dtCreationDate = Value
    End Set
  End Property
  
  Public Property CreatedById() As Guid
    Get
      CreatedById = m_gudCreatedById
    End Get
    Set
     m_gudCreatedById = Value
    End Set
  End Property
  
  Public Property ModificationDate() As Date
    Get
      ModificationDate = m_dtModificationDate
    End Get
    Set
     m_dtModificationDate = Value
    End Set
  End Property
  
  Public Property ModifyById() As Guid
    Get
      ModifyById = m_gudModifyById
    End Get
    Set
     m_gudModifyById = Value
    End Set
  End Property
  
  Public Property AccountId() As Guid
    Get
      AccountId = m_gudAccountId
    End Get
    Set
     m_gudAccountId = Value
    End Set
  End Property
  
  ''' <summary>
  ''' Calls Utilities.GetStatus with the status Guid as text and keeps only the first result. If the
  ''' list is empty, the cache stays Nothing, so the call returns Nothing and the lookup runs again
  ''' next time. Once cached, a later change to StatusId does not refresh it.
  ''' </summary>
  Public Function Status() As Status
    If m_objStatus Is Nothing Then
      Dim ayStatus As New ArrayList
      ayStatus = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
      If ayStatus.Count > 0 Then
        m_objStatus = CType(ayStatus(0), Status)
      End If
    End If
    Status = m_objStatus
  End Function
  
  Public Function CreatedBy() As TTS.Employee
    If m_objCreatedBy Is Nothing Then
      Dim objEmployees As TTS.Employees
      objEmployees = New TTS.Employees
      ' The GetById result is cast to Employee and cached. Setting CreatedById after this call
      ' leaves the old employee in place, and a Nothing result causes another lookup on the next
      ' call.
      m_objCreatedBy = CType(objEmployees.GetById(m_gudCreatedById.ToString), TTS.Employee)
    End If
    CreatedBy = m_objCreatedBy
  End Function
  
  Public Function ModifyBy() As TTS.Employee
    If m_objModifyBy Is Nothing Then
      Dim objEmployees As TTS.Employees
      objEmployees = New TTS.Employees
      ' Works like CreatedBy, but reads ModifyById into its own cache.
      m_objModifyBy = CType(objEmployees.GetById(m_gudModifyById.ToString), TTS.Employee)
    End If
    ModifyBy = m_objModifyBy
  End Function
  
  Public Function Account() As TTS.Account
    If m_objAccount Is Nothing Then
      Dim objAccounts As TTS.Accounts
      objAccounts = New TTS.Accounts
      ' Looks up the account by the same AccountId that the constructor names as primary field.
      ' Like the other lookups, it is cached only when the result is not Nothing.
      m_objAccount = CType(objAccounts.GetById(m_gudAccountId.ToString), TTS.Account)
    End If
    Account = m_objAccount
  End Function
  
  ''' <summary>
  ''' BaseRecord calls this to assign a key. It writes ProjectSetupId, not the AccountId field named
  ''' as primary.
  ''' </summary>
  Public Overrides Sub SetId(ByVal PKId As System.Guid)
    ProjectSetupId = PKId
  End Sub
  
  ''' <summary>
  ''' Without bClone the caller gets a fresh instance with the defaults above. With bClone the
  ''' inherited Clone is handed the new instance to fill it.
  ''' </summary>
  Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
    Dim objReturn As New ProjectSetup
    If bClone Then
      Clone(objReturn)
    End If
    Copy = objReturn
  End Function

  ''' <summary>
  ''' Names the collection class for this record type, which the base code uses at table level.
  ''' </summary>
  Public Overrides Function GetTableLevelClassName() As String
    Return "ProjectSetups"
  End Function
  
End Class
