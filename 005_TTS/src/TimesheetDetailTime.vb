Imports TTSL

Public Class TimesheetDetailTime
    Inherits BaseRecord

    'local variable(s) to hold property value(s)
    Private m_gudTimesheetDetailTimeId As System.Guid
    Private m_gudTimesheetDetailId As System.Guid
    Private m_dtTimeIn As System.DateTime = #1/1/1900#
    Private m_dtTimeOut As System.DateTime = #1/1/1900#
    Private m_dcTimeHours As Decimal = 0
    Private m_strDescription As String = ""
    Private m_dtTimesheetDate As System.DateTime = #1/1/1900#
    Private m_gudStatusId As System.Guid
    Private m_dtStatusChangeDate As System.DateTime = #1/1/1900#
    Private m_dtCreationDate As System.DateTime = #1/1/1900#
    Private m_gudCreatedById As System.Guid
    Private m_dtModificationDate As System.DateTime = #1/1/1900#
    Private m_gudModifyById As System.Guid
    Private m_gudAccountId As System.Guid
    Private m_intPersentageCompleted As Integer = 0
    Private m_dcDuration As Decimal = 0
    Private m_dcBillingRate As Decimal = 0
    Private m_dcEmployeeRate As Decimal = 0
    Private m_dcEmployeeCost As Decimal = 0
    Private m_dcBillingCost As Decimal = 0
    Private m_strLatitude As String = ""
    Private m_strlongitude As String = ""
    Private m_strGeoLocation As String = ""
    Private m_objTimesheetDetail As TimesheetDetail
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account

    Public Sub New()
        MyBase.New()
        m_strTableName = "tblTimesheetDetailTime"
        m_strPrimaryFieldName = "TimesheetDetailTimeId"
    End Sub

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

    Public Property EmployeeCost() As Decimal
        Get
            EmployeeCost = m_dcEmployeeCost
        End Get
        Set(ByVal Value As Decimal)
            m_dcEmployeeCost = Value
        End Set
    End Property

    Public Property GeoLocation() As String
        Get
            GeoLocation = m_strGeoLocation
        End Get
        Set(ByVal Value As String)
            m_strGeoLocation = Value
        End Set
    End Property

    Public Property Latitude() As String
        Get
            Latitude = m_strLatitude
        End Get
        Set(ByVal Value As String)
            m_strLatitude = Value
        End Set
    End Property

    Public Property Longitude() As String
        Get
            Longitude = m_strlongitude
        End Get
        Set(ByVal Value As String)
            m_strlongitude = Value
        End Set
    End Property

    Public Property BillingCost() As Decimal
        Get
            BillingCost = m_dcBillingCost
        End Get
        Set(ByVal Value As Decimal)
            m_dcBillingCost = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the TimesheetDetailId column value in the database table.
    ''' </summary>
    ''' <value>Guid</value>
    ''' <returns>TimesheetDetailId of type Guid</returns>
    ''' <remarks></remarks>
    Public Property TimesheetDetailId() As Guid
        Get
            TimesheetDetailId = m_gudTimesheetDetailId
        End Get
        Set(ByVal Value As Guid)
            m_gudTimesheetDetailId = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the TimesheetDetailTime TimeIn column value in the database table.
    ''' </summary>
    ''' <value>DateTime</value>
    ''' <returns>DateTime of type TimeIn</returns>
    ''' <remarks></remarks>
    Public Property TimeIn() As DateTime
        Get
            TimeIn = m_dtTimeIn
        End Get
        Set(ByVal Value As DateTime)
            m_dtTimeIn = Value
        End Set
    End Property
    ''' <summary>
    ''' Gets/sets the TimesheetDetailTime TimeOut column value in the database table.
    ''' </summary>
    ''' <value>DateTime</value>
    ''' <returns>DateTime of type TimeOut</returns>
    ''' <remarks></remarks>
    Public Property TimeOut() As DateTime
        Get
            TimeOut = m_dtTimeOut
        End Get
        Set(ByVal Value As DateTime)
            m_dtTimeOut = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the EmployeeRate column value in the database table.
    ''' </summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal of type EmployeeRate</returns>
    ''' <remarks></remarks>
    Public Property EmployeeRate() As Decimal
        Get
            EmployeeRate = m_dcEmployeeRate
        End Get
        Set(ByVal Value As Decimal)
            m_dcEmployeeRate = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the BillingRate column value in the database table.
    ''' </summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal of type BillingRate</returns>
    ''' <remarks></remarks>
    Public Property BillingRate() As Decimal
        Get
            BillingRate = m_dcBillingRate
        End Get
        Set(ByVal Value As Decimal)
            m_dcBillingRate = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the PersentageCompleted column value in the database table.
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer of type PersentageCompleted</returns>
    ''' <remarks></remarks>
    Public Property PersentageCompleted() As Integer
        Get
            PersentageCompleted = m_intPersentageCompleted
        End Get
        Set(ByVal Value As Integer)
            m_intPersentageCompleted = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the Duration column value in the database table.
    ''' </summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal of type Duration</returns>
    ''' <remarks></remarks>
    Public Property Duration() As Decimal
        Get
            Duration = m_dcDuration
        End Get
        Set(ByVal Value As Decimal)
            m_dcDuration = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the TimesheetDetailTime TimeHours column value in the database table.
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
    ''' Gets/sets the TimesheetDetailTime Description column value in the database table.
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String of type Description</returns>
    ''' <remarks></remarks>
    Public Property Description() As String
        Get
            Description = m_strDescription
        End Get
        Set(ByVal Value As String)
            m_strDescription = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the TimesheetDetailTime Date column value in the database table.
    ''' </summary>
    ''' <value>DateTime</value>
    ''' <returns>DateTime of type Date</returns>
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
    ''' Gets/sets the StatusId column value in the database table.
    ''' </summary>
    ''' <value>Guid</value>
    ''' <returns>Guid of type StatusId</returns>
    ''' <remarks></remarks>
    Public Property StatusId() As Guid
        Get
            StatusId = m_gudStatusId
        End Get
        Set(ByVal Value As Guid)
            m_gudStatusId = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the StatusChangeDate column value in the database table.
    ''' </summary>
    ''' <value>DateTime</value>
    ''' <returns>DateTime of type StatusChangeDate</returns>
    ''' <remarks></remarks>
    Public Property StatusChangeDate() As DateTime
        Get
            StatusChangeDate = m_dtStatusChangeDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtStatusChangeDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the CreationDate column value in the database table.
    ''' </summary>
    ''' <value>DateTime</value>
    ''' <returns>DateTime of type CreationDate</returns>
    ''' <remarks></remarks>
    Public Property CreationDate() As DateTime
        Get
            CreationDate = m_dtCreationDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtCreationDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the CreatedById column value in the database table.
    ''' </summary>
    ''' <value>Guid</value>
    ''' <returns>Guid of type CreatedBy</returns>
    ''' <remarks></remarks>
    Public Property CreatedById() As Guid
        Get
            CreatedById = m_gudCreatedById
        End Get
        Set(ByVal Value As Guid)
            m_gudCreatedById = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the ModificationDate column value in the database table.
    ''' </summary>
    ''' <value>DateTime</value>
    ''' <returns>DateTime of type ModificationDate</returns>
    ''' <remarks></remarks>
    Public Property ModificationDate() As DateTime
        Get
            ModificationDate = m_dtModificationDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtModificationDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the ModifyById column value in the database table.
    ''' </summary>
    ''' <value>Guid</value>
    ''' <returns>Guid of type ModifyBy</returns>
    ''' <remarks></remarks>
    Public Property ModifyById() As Guid
        Get
            ModifyById = m_gudModifyById
        End Get
        Set(ByVal Value As Guid)
            m_gudModifyById = Value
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
    ''' Gets objTimesheetDetail the TimesheetDetail object using the TimesheetDetailId value in the database table.
    ''' </summary>
    ''' <returns>TimesheetDetail</returns>
    ''' <remarks></remarks>
    Public Function TimesheetDetail() As TimesheetDetail
        If m_objTimesheetDetail Is Nothing Then
            Dim objTimesheetDetails As New TimesheetDetails
            m_objTimesheetDetail = objTimesheetDetails.GetById(m_gudTimesheetDetailId.ToString)
        End If
        TimesheetDetail = m_objTimesheetDetail
    End Function

    ''' <summary>
    ''' Gets objStatus the Status object using the Status.StatusId column value
    ''' </summary>
    ''' <returns>Status</returns>
    ''' <remarks></remarks>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim arrStatuss As New ArrayList
            arrStatuss = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If arrStatuss.Count > 0 Then
                m_objStatus = arrStatuss(0)
            End If
        End If
        Status = m_objStatus
    End Function

    ''' <summary>
    ''' Gets objCreatedBy the Employee object using the Employee.EmployeeId column value
    ''' </summary>
    ''' <returns>Employee</returns>
    ''' <remarks></remarks>
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objCreatedBy = objEmployees.GetById(m_gudCreatedById.ToString)
        End If
        CreatedBy = m_objCreatedBy
    End Function

    ''' <summary>
    ''' Gets objModifyBy the Employee object using the Employee.EmployeeId column value
    ''' </summary>
    ''' <returns>Employee</returns>
    ''' <remarks></remarks>
    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objModifyBy = objEmployees.GetById(m_gudModifyById.ToString)
        End If
        ModifyBy = m_objModifyBy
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
    ''' Sets the TimesheetDetailTime PK Id value
    ''' </summary>
    ''' <parameters>PKId of type Guid</parameters>
    ''' <remarks></remarks>
    Public Overrides Sub SetId(ByVal PKId As Guid)
        TimesheetDetailTimeId = PKId
    End Sub

    ''' <summary>
    ''' Override copy
    ''' </summary>
    ''' <parameters> Optional ByVal lclone As Boolean, if not passed in as True </parameters>
    ''' <remarks></remarks>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Copy = New TimesheetDetailTime
        If bClone Then
            Clone(Copy)
        End If
    End Function

    ''' <summary>
    ''' Override to return plural version of the object class name
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetTableLevelClassName() As String
        GetTableLevelClassName = "TimesheetDetailTimes"
    End Function

End Class
