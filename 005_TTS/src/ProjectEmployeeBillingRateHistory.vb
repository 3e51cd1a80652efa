Imports System.Data.SqlClient

''' <summary>
''' One billing-rate history row for an employee on a project and work type, kept in
''' tblProjectEmployeeBillingRateHistory. Plain properties wrap the fields, and the functions near
''' the end load the linked status, employees and account on demand.
''' </summary>
Public Class ProjectEmployeeBillingRateHistory
    Inherits BaseRecord

    ''' <summary>
    ''' Guid fields start as Guid.Empty until a value is assigned.
    ''' </summary>
    Private m_gudProjectEmployeeBillingRateHistoryId As System.Guid
    Private m_gudWorkTypeId As System.Guid
    Private m_gudEmployeeId As System.Guid
    Private m_gudProjectId As System.Guid
    Private m_dcBillingRate As Decimal = 0
    Private m_dcEmployeeRate As Decimal = 0
    ''' <summary>
    ''' Every date field starts at the same fixed default rather than Date.MinValue.
    ''' </summary>
    Private m_dtStartDate As Date = #1/1/1900#
    Private m_dtEnadDate As Date = #1/1/1900#
    Private m_gudStatusId As System.Guid
    Private m_dtStatusChangeDate As Date = #1/1/1900#
    Private m_dtCreationDate As Date = #1/1/1900#
    Private m_gudCreatedById As System.Guid
    Private m_dtModificationDate As Date = #1/1/1900#
    Private m_gudModifyById As System.Guid

    ' queried from db
    Private m_gudAccountId As System.Guid
    ''' <summary>
    ''' These cached objects stay Nothing until their accessor function first runs.
    ''' </summary>
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account

    Public Property ProjectEmployeeBillingRateHistoryId() As System.Guid
        Get
            ProjectEmployeeBillingRateHistoryId = m_gudProjectEmployeeBillingRateHistoryId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudProjectEmployeeBillingRateHistoryId = Value
        End Set
    End Property
    Public Property EmployeeId() As System.Guid
        Get
            EmployeeId = m_gudEmployeeId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudEmployeeId = Value
        End Set
    End Property
    Public Property WorkTypeId() As System.Guid
        Get
            WorkTypeId = m_gudWorkTypeId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudWorkTypeId = Value
        End Set
    End Property
    Public Property BillingRate() As Decimal
        Get
            BillingRate = m_dcBillingRate
        End Get
        Set(ByVal Value As Decimal)
            m_dcBillingRate = Value
        End Set
    End Property
    Public Property ProjectId() As System.Guid
        Get
            ProjectId = m_gudProjectId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudProjectId = Value
        End Set
    End Property
    Public Property EmployeeRate() As Decimal
        Get
            EmployeeRate = m_dcEmployeeRate
        End Get
        Set(ByVal Value As Decimal)
            m_dcEmployeeRate = Value
        End Set
    End Property
    Public Property StartDate() As Date
        Get
            StartDate = m_dtStartDate
        End Get
        Set(ByVal Value As Date)
            m_dtStartDate = Value
        End Set
    End Property
    ''' <summary>
    ''' The property keeps the EnadDate spelling of its field, so callers must use that name.
    ''' </summary>
    Public Property EnadDate() As Date
        Get
            EnadDate = m_dtEnadDate
        End Get
        Set(ByVal Value As Date)
            m_dtEnadDate = Value
        End Set
    End Property
    Public Property StatusId() As System.Guid
        Get
            StatusId = m_gudStatusId
        End Get
        Set(ByVal Value As System.Guid)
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
    Public Property CreatedById() As System.Guid
        Get
            CreatedById = m_gudCreatedById
        End Get
        Set(ByVal Value As System.Guid)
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
    Public Property ModifyById() As System.Guid
        Get
            ModifyById = m_gudModifyById
        End Get
        Set(ByVal Value As System.Guid)
            m_gudModifyById = Value
        End Set
    End Property

    Public Property AccountId() As System.Guid
        Get
            AccountId = m_gudAccountId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudAccountId = Value
        End Set
    End Property

    ' return the related object
    Public Function Status() As Status
        ' Status is loaded only while the cache is Nothing, so changing StatusId after the first
        ' call does not refresh it. If GetStatus returns an empty list the cache stays Nothing and
        ' the lookup runs again on the next call.
        If m_objStatus Is Nothing Then
            Dim colStatus As New System.Collections.ArrayList
            colStatus = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If colStatus.Count > 0 Then
                ' Only the first match is kept when the lookup returns several.
                m_objStatus = colStatus(0)
            End If
        End If

        Status = m_objStatus
    End Function
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees
            ' Looks up the creator by the string form of CreatedById; a Nothing result is not
            ' cached, so the lookup repeats on the next call.
            m_objCreatedBy = objEmployees.GetById(m_gudCreatedById.ToString)
        End If

        CreatedBy = m_objCreatedBy
    End Function
    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As New Employees
            ' Works the same way as CreatedBy but keys on ModifyById.
            m_objModifyBy = objEmployees.GetById(m_gudModifyById.ToString)
        End If

        ModifyBy = m_objModifyBy
    End Function
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            ' Uses AccountId, which has to be assigned before the first call; afterwards the
            ' cached account is returned even if AccountId changes.
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
        End If

        Account = m_objAccount
    End Function
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        ' Routes the new key into the ProjectEmployeeBillingRateHistoryId property.
        ProjectEmployeeBillingRateHistoryId = PKId
    End Sub
    ''' <summary>
    ''' Always returns a new ProjectEmployeeBillingRateHistory. The fields are copied through Clone
    ''' only when bClone is True; otherwise the caller gets a blank record of the same type.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim RetVal As New ProjectEmployeeBillingRateHistory
        If bClone Then
            Clone(RetVal)
        End If
        Copy = RetVal
    End Function
    Public Overrides Function GetTableLevelClassName() As String
        ' Returns the table-level class name as a string, with the plural spelled exactly as
        ' shown.
        GetTableLevelClassName = "ProjectEmployeeBillingRateHistorys"
    End Function

    Public Sub New()
        ' Stores the table and key column names in the base-class fields when each instance is
        ' built.
        m_strTableName = "tblProjectEmployeeBillingRateHistory"
        m_strPrimaryFieldName = "ProjectEmployeeBillingRateHistoryId"
    End Sub

End Class
