Imports TTSL

Public Class TimesheetDetailTimeAudit
    Inherits BaseRecord

    'local variable(s) to hold property value(s)
    Private m_gudTimesheetDetailTimeAuditId As System.Guid
    Private m_gudTimesheetDetailTimeId As System.Guid
    Private m_dtTimesheetDate As System.DateTime = #1/1/1900#
    Private m_dtUpdateDate As System.DateTime = #1/1/1900#
    Private m_dcTimeHours As Decimal = 0
    Private m_strFieldName As String = ""
    Private m_strOldValue As String = ""
    Private m_strNewValue As String = ""
    Private m_gudUpdateById As System.Guid
    Private m_gudAccountId As System.Guid
    Private m_objTimesheetDetailTime As TimesheetDetailTime
    Private m_objUpdateBy As Employee
    Private m_objAccount As Account

    Public Sub New()
        MyBase.New()
        m_strTableName = "tblTimesheetDetailTimeAudit"
        m_strPrimaryFieldName = "TimesheetDetailTimeAuditId"
    End Sub

    ''' <summary>
    ''' Gets/sets the TimesheetDetailTimeAuditId column value in the database table.
    ''' </summary>
    ''' <value>Guid</value>
    ''' <returns>TimesheetDetailTimeAuditId of type Guid</returns>
    ''' <remarks></remarks>
    Public Property TimesheetDetailTimeAuditId() As Guid
        Get
            TimesheetDetailTimeAuditId = m_gudTimesheetDetailTimeAuditId
        End Get
        Set(ByVal Value As Guid)
            m_gudTimesheetDetailTimeAuditId = Value
        End Set
    End Property


    ''' <summary>
    ''' Gets/sets the TimesheetDetailTimeId column value in the database table.
    ''' </summary>
    ''' <value>Guid</value>
    ''' <returns>TimesheetDetailTimeId of type Guid</returns>
    ''' <remarks></remarks>
    Public Property TimesheetDetailTimeId() As Guid
        Get
            TimesheetDetailTimeId = m_gudTimesheetDetailTimeId
        End Get
        Set(ByVal Value As Guid)
            m_gudTimesheetDetailTimeId = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the TimesheetDetailTimeAudit TimesheetDate column value in the database table.
    ''' </summary>
    ''' <value>DateTime</value>
    ''' <returns>DateTime of type TimesheetDate</returns>
    ''' <remarks></remarks>
    Public Property TimesheetDate() As DateTime
        Get
            TimesheetDate = m_dtTimesheetDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtTimesheetDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the TimesheetDetailTimeAudit UpdateDate column value in the database table.
    ''' </summary>
    ''' <value>DateTime</value>
    ''' <returns>DateTime of type UpdateDate</returns>
    ''' <remarks></remarks>
    Public Property UpdateDate() As DateTime
        Get
            UpdateDate = m_dtUpdateDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtUpdateDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the TimeHours column value in the database table.
    ''' </summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal of type TimeHours</returns>
    ''' <remarks></remarks>
    Public Property TimeHours() As Decimal
        Get
            TimeHours = m_dcTimeHours
        End Get
        Set(ByVal Value As Decimal)
            m_dcTimeHours = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the FieldName column value in the database table.
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String of type FieldName</returns>
    ''' <remarks></remarks>
    Public Property FieldName() As String
        Get
            FieldName = m_strFieldName
        End Get
        Set(ByVal Value As String)
            m_strFieldName = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the OldValue column value in the database table.
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String of type OldValue</returns>
    ''' <remarks></remarks>
    Public Property OldValue() As String
        Get
            OldValue = m_strOldValue
        End Get
        Set(ByVal Value As String)
            m_strOldValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the NewValue column value in the database table.
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String of type NewValue</returns>
    ''' <remarks></remarks>
    Public Property NewValue() As String
        Get
            NewValue = m_strNewValue
        End Get
        Set(ByVal Value As String)
            m_strNewValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the UpdateById column value in the database table.
    ''' </summary>
    ''' <value>Guid</value>
    ''' <returns>Guid of type UpdateById</returns>
    ''' <remarks></remarks>
    Public Property UpdateById() As Guid
        Get
            UpdateById = m_gudUpdateById
        End Get
        Set(ByVal Value As Guid)
            m_gudUpdateById = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the AccountId column value in the database table.
    ''' </summary>
    ''' <value>Guid</value>
    ''' <returns>Guid of type AccountId</returns>
    ''' <remarks></remarks>
    Public Property AccountId() As Guid
        Get
            AccountId = m_gudAccountId
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountId = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets objTimesheetDetailTime the TimesheetDetailTime object using the TimesheetDetailTimeId value in the database table.
    ''' </summary>
    ''' <returns>TimesheetDetailTime</returns>
    ''' <remarks></remarks>
    Public Function TimesheetDetailTime() As TimesheetDetailTime
        If m_objTimesheetDetailTime Is Nothing Then
            Dim objTimesheetDetailTime As New TimesheetDetailTimes
            m_objTimesheetDetailTime = objTimesheetDetailTime.GetById(m_gudTimesheetDetailTimeId.ToString)
        End If
        TimesheetDetailTime = m_objTimesheetDetailTime
    End Function

    ''' <summary>
    ''' Gets objUpdateBy the Employee object using the Employee.EmployeeId column value
    ''' </summary>
    ''' <returns>Employee</returns>
    ''' <remarks></remarks>
    Public Function UpdateBy() As Employee
        If m_objUpdateBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objUpdateBy = objEmployees.GetById(m_gudUpdateById.ToString)
        End If
        UpdateBy = m_objUpdateBy
    End Function

    ''' <summary>
    ''' Gets objAccount the Account object using the AccountId value in the database table.
    ''' </summary>
    ''' <returns>Account</returns>
    ''' <remarks></remarks>
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
        End If
        Account = m_objAccount
    End Function

    ''' <summary>
    ''' Sets the TimesheetDetailTimeAudit PK Id value
    ''' </summary>
    ''' <parameters>PKId of type Guid</parameters>
    ''' <remarks></remarks>
    Public Overrides Sub SetId(ByVal PKId As Guid)
        TimesheetDetailTimeAuditId = PKId
    End Sub

    ''' <summary>
    ''' Override copy
    ''' </summary>
    ''' <parameters> Optional ByVal lclone As Boolean, if not passed in as True </parameters>
    ''' <remarks></remarks>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Copy = New TimesheetDetailTimeAudit
        If bClone Then
            Clone(Copy)
        End If
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        GetTableLevelClassName = "TimesheetDetailTimeAudits"
    End Function


End Class
