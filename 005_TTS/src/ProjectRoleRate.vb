' Holds one project role rate record in memory, mapped onto the tblProjectRoleRate table, with its
' key, audit dates and the ids of its project, working type, status, account and creating and
' modifying employees. The constructor gives the table and key column names to state inherited
' from BaseRecord, and SetId, Copy and GetTableLevelClassName are the overrides through which that
' base class works with the record. Related objects are not loaded with the record: each accessor
' function fetches its object by id on first call and keeps it in a private field for later calls.
Imports System.Data.SqlClient

Public Class ProjectRoleRate
    Inherits BaseRecord

    Private m_gudProjectRoleRateId As Guid
    Private m_gudProjectId As Guid
    Private m_gudWorkingTypeId As Guid
    Private m_gudStatusId As Guid
    ''' <summary>
    ''' Dates start at 1 January 1900 rather than the Date type's default, so an unassigned date
    ''' reads as that value.
    ''' </summary>
    Private m_dtStatusChangeDate As Date = #1-1-1900#
    Private m_dtCreationDate As Date = #1-1-1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As Date = #1-1-1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid

    ''' <summary>
    ''' Cache fields for the lookup functions below; each stays Nothing until its function first
    ''' finds a matching object.
    ''' </summary>
    Private m_objWorkingType As WorkingType
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account

    Public Sub New()
        ' These fields are inherited from BaseRecord; setting them here ties every new instance,
        ' including the ones Copy creates, to this table and key column.
        m_strTableName = "tblProjectRoleRate"
        m_strPrimaryFieldName = "ProjectRoleRateId"
    End Sub

#Region "Properties"
    Public Property ProjectId() As Guid
        Get
            Return m_gudProjectId
        End Get
        Set(ByVal value As Guid)
            m_gudProjectId = value
        End Set
    End Property

    Public Property ProjectRoleRateId() As Guid
        Get
            Return m_gudProjectRoleRateId
        End Get
        Set(ByVal value As Guid)
            m_gudProjectRoleRateId = value
        End Set
    End Property

    Public Property WorkingTypeId() As Guid
        Get
            Return m_gudWorkingTypeId
        End Get
        Set(ByVal value As Guid)
            m_gudWorkingTypeId = value
        End Set
    End Property

    Public Property StatusId() As Guid
        Get
            Return m_gudStatusId
        End Get
        Set(ByVal value As Guid)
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

    Public Property CreatedById() As Guid
        Get
            Return m_gudCreatedById
        End Get
        Set(ByVal value As Guid)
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

    Public Property ModifyById() As Guid
        Get
            Return m_gudModifyById
        End Get
        Set(ByVal value As Guid)
            m_gudModifyById = value
        End Set
    End Property

    Public Property AccountId() As Guid
        Get
            Return m_gudAccountId
        End Get
        Set(ByVal value As Guid)
            m_gudAccountId = value
        End Set
    End Property
#End Region

    Public Function WorkingType() As WorkingType
        Dim objWorkingTypes As WorkingTypes

        ' The object is loaded once and then reused, so changing WorkingTypeId after the first
        ' call does not reload it. A lookup that returns Nothing is tried again on the next call.
        If m_objWorkingType Is Nothing Then
            objWorkingTypes = New WorkingTypes
            m_objWorkingType = objWorkingTypes.GetById(m_gudWorkingTypeId.ToString)
        End If
        Return m_objWorkingType
    End Function

    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim arrStatus As ArrayList = New ArrayList
            ' Only the first entry of the returned list is kept. With an empty list m_objStatus
            ' stays Nothing, so the function returns Nothing and queries again next time.
            arrStatus = Utilities.GetStatus(m_gudStatusId.ToString(), True, False, "")
            If arrStatus.Count > 0 Then
                m_objStatus = arrStatus(0)
            End If
        End If
        Return m_objStatus
    End Function

    Public Function CreatedBy() As Employee
        Dim objEmployees As Employees

        ' Uses the same load-once pattern as WorkingType, keyed on CreatedById; ModifyBy and
        ' Account repeat it with their own ids.
        If m_objCreatedBy Is Nothing Then
            objEmployees = New Employees
            m_objCreatedBy = objEmployees.GetById(m_gudCreatedById.ToString)
        End If
        Return m_objCreatedBy
    End Function

    Public Function ModifyBy() As Employee
        Dim objEmployees As Employees

        If m_objModifyBy Is Nothing Then
            objEmployees = New Employees
            m_objModifyBy = objEmployees.GetById(m_gudModifyById.ToString)
        End If
        Return m_objModifyBy
    End Function

    Public Function Account() As Account
        Dim objAccounts As Accounts

        If m_objAccount Is Nothing Then
            objAccounts = New Accounts
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
        End If
        Return m_objAccount
    End Function

    Public Overrides Sub SetId(ByVal PKId As Guid)
        ' Stores the primary key passed through the BaseRecord override into ProjectRoleRateId.
        ProjectRoleRateId = PKId
    End Sub

    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objNewProjectRoleRate As New ProjectRoleRate


        If bClone Then
            ' Field values are copied only when bClone is True, by the inherited Clone. Otherwise
            ' the caller gets a blank record that carries only the names the constructor set.
            Me.Clone(objNewProjectRoleRate)
        End If
        Return objNewProjectRoleRate
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        ' This plural name matches the ProjectRoleRates collection class that
        ' ProjectRoleRateDetail uses to load this record.
        Return "ProjectRoleRates"
    End Function

End Class
