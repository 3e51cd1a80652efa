' Holds one employee row as a BaseRecord bound to tblEmployee, keeping each column in a private
' field behind a plain get/set property that stores whatever it is given. Foreign-key columns are
' kept as Guids. A matching method for each one turns that Guid into its related object on first
' call by asking the related type's collection class, then caches the result in a private field.
' IsEmployeeHaveRole is the exception: it queries the employee's role rows again on every call.
' SetId, Copy and GetTableLevelClassName fill in the record-specific members BaseRecord declares.
Option Explicit On

Imports System
Imports System.Data.SqlClient
Imports System.Collections
Imports TTSL.BaseUtilities.Utilities

Public Class Employee
    Inherits BaseRecord

#Region " Constructors "
    ''' <summary>
    ''' Names the table and key column this record works against.
    ''' </summary>
    Public Sub New()
        ' The base constructor runs before the two inherited fields are set, and the key column
        ' named here must be the one behind EmployeeId, which SetId writes.
        MyBase.New()
        ' Table and key names are set per instance. Every Employee therefore carries them from
        ' construction, including the blank record that Copy creates.
        m_strTableName = "tblEmployee"
        m_strPrimaryFieldName = "EmployeeId"
    End Sub

#End Region

#Region " Class Member Declarations "
    ''' <summary>
    ''' Column fields start at known values: Guids start as Guid.Empty, strings as empty text rather
    ''' than Nothing, and dates as 1 January 1900. A freshly built record therefore never holds a
    ''' null string or DateTime.MinValue.
    ''' </summary>
    Private m_gudEmployeeId As Guid
    Private m_strFirstName As String = ""
    Private m_strMiddleInitial As String = ""
    Private m_strLastName As String = ""
    Private m_strAddress1 As String = ""
    Private m_strAddress2 As String = ""
    Private m_strCity As String = ""
    Private m_strState As String = ""
    Private m_strEmailAddress As String = ""
    Private m_gudStatusId As Guid
    Private m_dtStatusChangeDate As DateTime = #1/1/1900#
    Private m_strLoginId As String = ""
    Private m_strPassword As String = ""
    Private m_gudEmployeeTypeId As Guid
    Private m_strZip As String = ""
    Private m_strHomePhone As String = ""
    Private m_strCellPhone As String = ""
    Private m_gudAccountId As Guid
    ''' <summary>
    ''' An integer column kept beside the Guid key. Nothing in this class ties the two together, and
    ''' SetId writes only the Guid.
    ''' </summary>
    Private m_intID As Integer = 0
    Private m_gudCountryId As Guid
    Private m_strWorkPhoneNo As String = ""
    Private m_gudTimezoneId As Guid
    Private m_strJobTitle As String = ""
    Private m_gudDepartmentId As Guid
    Private m_gudAdditionalDepartmentId As Guid
    Private m_gudEmployeeManagerId As Guid
    Private m_gudLocationId As Guid
    Private m_gudEmployeeStatusId As Guid
    Private m_gudEmployeeTimeOffPolicyId As Guid
    Private m_gudTimeOffApprovalTypeId As Guid
    Private m_gudHolidayTypeId As Guid
    Private m_dtHiredDate As DateTime = #1/1/1900#
    Private m_dtTerminationDate As DateTime = #1/1/1900#
    Private m_bForecPasswordChnage As Boolean = False
    Private m_gudWorkTypeId As Guid
    Private m_gudBillingTypeId As Guid
    Private m_gudEmployeeRateCurrencyId As Guid
    ''' <summary>
    ''' The decimal rate fields have no initializer, so each starts at 0 until it is assigned.
    ''' </summary>
    Private m_dcEmployeeRate As Decimal
    Private m_gudBillingRateCurrencyId As Guid
    Private m_dcBillingRate As Decimal
    Private m_dtBillingRateStartDate As DateTime = #1/1/1900#
    Private m_dtBillingRateEndDate As DateTime = #1/1/1900#
    Private m_strAccessAllowedFromIP As String = ""
    Private m_bShowPic As Boolean = False
    Private m_strColor As String = ""
    Private m_strLayout As String = ""
    Private m_strLayoutTop As String = ""
    Private m_dtCreationDate As DateTime = #1/1/1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As DateTime = #1/1/1900#
    Private m_gudModifyById As Guid
    Private m_gudWorkingDayTypeId As Guid
    Private m_strLayoutLeft As String = ""
    Private m_strCode As String = ""

    ''' <summary>
    ''' Caches for the lookup methods below. Each stays Nothing until its method gets a non-Nothing
    ''' result, and none is cleared when its Id property is later set. After a lookup has run,
    ''' changing the Id keeps returning the earlier object on this instance.
    ''' </summary>
    Private m_objStatus As Status
    Private m_objEmployeeType As EmployeeType
    Private m_objAccount As Account
    Private m_objCountry As Country
    Private m_objTimezone As TimeZone
    Private m_objDepartment As Department
    ''' <summary>
    ''' Three caches hold objects of this same Employee type. Each is filled only on demand, so
    ''' loading one employee never pulls in a chain of managers or authors.
    ''' </summary>
    Private m_objEmployeeManager As Employee
    Private m_objLocation As Location
    ''' <summary>
    ''' A second Status cache, separate from m_objStatus, because EmployeeStatus resolves a
    ''' different Id column through a different route.
    ''' </summary>
    Private m_objEmployeeStatus As Status
    Private m_objEmployeeTimeOffPolicy As TimeOffPolicy
    Private m_objTimeOffApprovalType As ApprovalType
    Private m_objHolidayType As HolidayType
    Private m_objWorkType As WorkingType
    Private m_objBillingType As BillingType
    Private m_objEmployeeRateCurrency As Currency
    Private m_objBillingRateCurrency As Currency
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objWorkingDayType As WorkingDayType
#End Region

#Region " Class Property Declarations "
    ''' <summary>
    ''' This is the primary key: the constructor names EmployeeId as the key column, and SetId
    ''' assigns through this property.
    ''' </summary>
    Public Property EmployeeId() As Guid
        Get
            Return (m_gudEmployeeId)
        End Get
        Set(ByVal Value As Guid)
            m_gudEmployeeId = Value
        End Set
    End Property

    Public Property FirstName() As String
        Get
            Return (m_strFirstName)
        End Get
        Set(ByVal Value As String)
            m_strFirstName = Value
        End Set
    End Property

    Public Property MiddleInitial() As String
        Get
            Return (m_strMiddleInitial)
        End Get
        Set(ByVal Value As String)
            m_strMiddleInitial = Value
        End Set
    End Property

    Public Property LastName() As String
        Get
            Return (m_strLastName)
        End Get
        Set(ByVal Value As String)
            m_strLastName = Value
        End Set
    End Property

    Public Property Address1() As String
        Get
            Return (m_strAddress1)
        End Get
        Set(ByVal Value As String)
            m_strAddress1 = Value
        End Set
    End Property

    Public Property Address2() As String
        Get
            Return (m_strAddress2)
        End Get
        Set(ByVal Value As String)
            m_strAddress2 = Value
        End Set
    End Property

    Public Property City() As String
        Get
            Return (m_strCity)
        End Get
        Set(ByVal Value As String)
            m_strCity = Value
        End Set
    End Property

    Public Property State() As String
        Get
            Return (m_strState)
        End Get
        Set(ByVal Value As String)
            m_strState = Value
        End Set
    End Property

    Public Property EmailAddress() As String
        Get
            Return (m_strEmailAddress)
        End Get
        Set(ByVal Value As String)
            m_strEmailAddress = Value
        End Set
    End Property

    ''' <summary>
    ''' Read by Status(), which resolves it through Utilities.GetStatus rather than through a
    ''' collection class's GetById.
    ''' </summary>
    Public Property StatusId() As Guid
        Get
            Return (m_gudStatusId)
        End Get
        Set(ByVal Value As Guid)
            m_gudStatusId = Value
        End Set
    End Property

    Public Property StatusChangeDate() As DateTime
        Get
            Return (m_dtStatusChangeDate)
        End Get
        Set(ByVal Value As DateTime)
            m_dtStatusChangeDate = Value
        End Set
    End Property

    Public Property LoginId() As String
        Get
            Return (m_strLoginId)
        End Get
        Set(ByVal Value As String)
            m_strLoginId = Value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return (m_strPassword)
        End Get
        Set(ByVal Value As String)
            m_strPassword = Value
        End Set
    End Property

    Public Property EmployeeTypeId() As Guid
        Get
            Return (m_gudEmployeeTypeId)
        End Get
        Set(ByVal Value As Guid)
            m_gudEmployeeTypeId = Value
        End Set
    End Property

    Public Property Zip() As String
        Get
            Return (m_strZip)
        End Get
        Set(ByVal Value As String)
            m_strZip = Value
        End Set
    End Property

    Public Property HomePhone() As String
        Get
            Return (m_strHomePhone)
        End Get
        Set(ByVal Value As String)
            m_strHomePhone = Value
        End Set
    End Property

    Public Property CellPhone() As String
        Get
            Return (m_strCellPhone)
        End Get
        Set(ByVal Value As String)
            m_strCellPhone = Value
        End Set
    End Property

    Public Property AccountId() As Guid
        Get
            Return (m_gudAccountId)
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountId = Value
        End Set
    End Property

    ''' <summary>
    ''' Plain integer column with no link to EmployeeId in this class.
    ''' </summary>
    Public Property ID() As Integer
        Get
            Return (m_intID)
        End Get
        Set(ByVal Value As Integer)
            m_intID = Value
        End Set
    End Property

    Public Property CountryId() As Guid
        Get
            Return (m_gudCountryId)
        End Get
        Set(ByVal Value As Guid)
            m_gudCountryId = Value
        End Set
    End Property
    Public Property WorkingDayTypeId() As Guid
        Get
            Return (m_gudWorkingDayTypeId)
        End Get
        Set(ByVal Value As Guid)
            m_gudWorkingDayTypeId = Value
        End Set
    End Property
    Public Property WorkPhoneNo() As String
        Get
            Return (m_strWorkPhoneNo)
        End Get
        Set(ByVal Value As String)
            m_strWorkPhoneNo = Value
        End Set
    End Property
    ''' <summary>
    ''' Only the first name and initial are right-trimmed, so an empty initial leaves no double
    ''' space. First "Ann", initial "", last "Lee" gives RTrim("Ann ") &amp; " Lee" = "Ann Lee", and
    ''' initial "B" gives "Ann B Lee". An empty last name still leaves a trailing space ("Ann B ").
    ''' Empty first name and initial give " Lee".
    ''' </summary>
    ReadOnly Property FullName() As String
        Get
            Return (RTrim(FirstName & " " & MiddleInitial) & " " & LastName)
        End Get
    End Property
    Public Property TimezoneId() As Guid
        Get
            Return (m_gudTimezoneId)
        End Get
        Set(ByVal Value As Guid)
            m_gudTimezoneId = Value
        End Set
    End Property

    Public Property JobTitle() As String
        Get
            Return (m_strJobTitle)
        End Get
        Set(ByVal Value As String)
            m_strJobTitle = Value
        End Set
    End Property

    Public Property DepartmentId() As Guid
        Get
            Return (m_gudDepartmentId)
        End Get
        Set(ByVal Value As Guid)
            m_gudDepartmentId = Value
        End Set
    End Property

    Public Property AdditionalDepartmentId() As Guid
        Get
            Return (m_gudAdditionalDepartmentId)
        End Get
        Set(ByVal Value As Guid)
            m_gudAdditionalDepartmentId = Value
        End Set
    End Property

    Public Property EmployeeManagerId() As Guid
        Get
            Return (m_gudEmployeeManagerId)
        End Get
        Set(ByVal Value As Guid)
            m_gudEmployeeManagerId = Value
        End Set
    End Property

    Public Property LocationId() As Guid
        Get
            Return (m_gudLocationId)
        End Get
        Set(ByVal Value As Guid)
            m_gudLocationId = Value
        End Set
    End Property

    ''' <summary>
    ''' Separate from StatusId: EmployeeStatus() resolves this one through Statuss.GetById.
    ''' </summary>
    Public Property EmployeeStatusId() As Guid
        Get
            Return (m_gudEmployeeStatusId)
        End Get
        Set(ByVal Value As Guid)
            m_gudEmployeeStatusId = Value
        End Set
    End Property

    Public Property EmployeeTimeOffPolicyId() As Guid
        Get
            Return (m_gudEmployeeTimeOffPolicyId)
        End Get
        Set(ByVal Value As Guid)
            m_gudEmployeeTimeOffPolicyId = Value
        End Set
    End Property

    Public Property TimeOffApprovalTypeId() As Guid
        Get
            Return (m_gudTimeOffApprovalTypeId)
        End Get
        Set(ByVal Value As Guid)
            m_gudTimeOffApprovalTypeId = Value
        End Set
    End Property

    Public Property HolidayTypeId() As Guid
        Get
            Return (m_gudHolidayTypeId)
        End Get
        Set(ByVal Value As Guid)
            m_gudHolidayTypeId = Value
        End Set
    End Property

    Public Property HiredDate() As DateTime
        Get
            Return (m_dtHiredDate)
        End Get
        Set(ByVal Value As DateTime)
            m_dtHiredDate = Value
        End Set
    End Property

    Public Property TerminationDate() As DateTime
        Get
            Return (m_dtTerminationDate)
        End Get
        Set(ByVal Value As DateTime)
            m_dtTerminationDate = Value
        End Set
    End Property

    Public Property ForecPasswordChnage() As Boolean
        Get
            Return (m_bForecPasswordChnage)
        End Get
        Set(ByVal Value As Boolean)
            m_bForecPasswordChnage = Value
        End Set
    End Property

    Public Property WorkTypeId() As Guid
        Get
            Return (m_gudWorkTypeId)
        End Get
        Set(ByVal Value As Guid)
            m_gudWorkTypeId = Value
        End Set
    End Property

    Public Property BillingTypeId() As Guid
        Get
            Return (m_gudBillingTypeId)
        End Get
        Set(ByVal Value As Guid)
            m_gudBillingTypeId = Value
        End Set
    End Property

    Public Property EmployeeRateCurrencyId() As Guid
        Get
            Return (m_gudEmployeeRateCurrencyId)
        End Get
        Set(ByVal Value As Guid)
            m_gudEmployeeRateCurrencyId = Value
        End Set
    End Property

    ''' <summary>
    ''' Paired with EmployeeRateCurrencyId. No conversion happens here; the amount is stored as
    ''' given.
    ''' </summary>
    Public Property EmployeeRate() As Decimal
        Get
            Return (m_dcEmployeeRate)
        End Get
        Set(ByVal Value As Decimal)
            m_dcEmployeeRate = Value
        End Set
    End Property

    Public Property BillingRateCurrencyId() As Guid
        Get
            Return (m_gudBillingRateCurrencyId)
        End Get
        Set(ByVal Value As Guid)
            m_gudBillingRateCurrencyId = Value
        End Set
    End Property

    ''' <summary>
    ''' Paired with BillingRateCurrencyId and the start and end dates below. This class does not
    ''' check that a date falls inside that range, or that the start date comes before the end date.
    ''' </summary>
    Public Property BillingRate() As Decimal
        Get
            Return (m_dcBillingRate)
        End Get
        Set(ByVal Value As Decimal)
            m_dcBillingRate = Value
        End Set
    End Property

    Public Property BillingRateStartDate() As DateTime
        Get
            Return (m_dtBillingRateStartDate)
        End Get
        Set(ByVal Value As DateTime)
            m_dtBillingRateStartDate = Value
        End Set
    End Property

    Public Property BillingRateEndDate() As DateTime
        Get
            Return (m_dtBillingRateEndDate)
        End Get
        Set(ByVal Value As DateTime)
            m_dtBillingRateEndDate = Value
        End Set
    End Property

    Public Property AccessAllowedFromIP() As String
        Get
            Return (m_strAccessAllowedFromIP)
        End Get
        Set(ByVal Value As String)
            m_strAccessAllowedFromIP = Value
        End Set
    End Property

    Public Property ShowPic() As Boolean
        Get
            Return (m_bShowPic)
        End Get
        Set(ByVal Value As Boolean)
            m_bShowPic = Value
        End Set
    End Property

    Public Property Color() As String
        Get
            Return (m_strColor)
        End Get
        Set(ByVal Value As String)
            m_strColor = Value
        End Set
    End Property
    Public Property Code() As String
        Get
            Return (m_strCode)
        End Get
        Set(ByVal Value As String)
            m_strCode = Value
        End Set
    End Property
    Public Property Layout() As String
        Get
            Return (m_strLayout)
        End Get
        Set(ByVal Value As String)
            m_strLayout = Value
        End Set
    End Property

    Public Property LayoutLeft() As String
        Get
            Return (m_strLayoutLeft)
        End Get
        Set(ByVal Value As String)
            m_strLayoutLeft = Value
        End Set
    End Property

    Public Property LayoutTop() As String
        Get
            Return (m_strLayoutTop)
        End Get
        Set(ByVal Value As String)
            m_strLayoutTop = Value
        End Set
    End Property

    ''' <summary>
    ''' Audit columns are plain properties. This class never stamps these dates or author Ids
    ''' itself.
    ''' </summary>
    Public Property CreationDate() As DateTime
        Get
            Return (m_dtCreationDate)
        End Get
        Set(ByVal Value As DateTime)
            m_dtCreationDate = Value
        End Set
    End Property

    Public Property CreatedById() As Guid
        Get
            Return (m_gudCreatedById)
        End Get
        Set(ByVal Value As Guid)
            m_gudCreatedById = Value
        End Set
    End Property

    Public Property ModificationDate() As DateTime
        Get
            Return (m_dtModificationDate)
        End Get
        Set(ByVal Value As DateTime)
            m_dtModificationDate = Value
        End Set
    End Property

    Public Property ModifyById() As Guid
        Get
            Return (m_gudModifyById)
        End Get
        Set(ByVal Value As Guid)
            m_gudModifyById = Value
        End Set
    End Property

#End Region

#Region "  Public Class Methods "

    ''' <summary>
    ''' Loads the status through Utilities.GetStatus, passing StatusId as text along with True,
    ''' False and an empty string. Only the first element of the returned list is kept. An empty
    ''' list leaves the cache Nothing, so this call returns Nothing and the next call runs the query
    ''' again.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim objStatuss As New ArrayList
            objStatuss = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If objStatuss.Count > 0 Then
                m_objStatus = CType(objStatuss(0), Status)
            End If
        End If
        Return m_objStatus
    End Function

    ''' <summary>
    ''' Each lookup follows this pattern. On a cache miss a new collection object is built and its
    ''' GetById result is cast and stored. If GetById returns Nothing, the cache stays Nothing and
    ''' the next call queries again.
    ''' </summary>
    Public Function EmployeeType() As EmployeeType
        If m_objEmployeeType Is Nothing Then
            Dim objEmployeeTypes As New EmployeeTypes
            m_objEmployeeType = CType(objEmployeeTypes.GetById(m_gudEmployeeTypeId.ToString), EmployeeType)
        End If
        Return m_objEmployeeType
    End Function

    ''' <summary>
    ''' Resolves AccountId through Accounts, caching the result as the other lookups do.
    ''' </summary>
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            m_objAccount = CType(objAccounts.GetById(m_gudAccountId.ToString), Account)
        End If
        Return m_objAccount
    End Function

    ''' <summary>
    ''' Resolves CountryId through the Countrys collection class.
    ''' </summary>
    Public Function Country() As Country
        If m_objCountry Is Nothing Then
            Dim objCountrys As New Countrys
            m_objCountry = CType(objCountrys.GetById(m_gudCountryId.ToString), Country)
        End If
        Return m_objCountry
    End Function

    ''' <summary>
    ''' Reads TimezoneId and casts the TimeZones result to the TimeZone type declared for
    ''' m_objTimezone.
    ''' </summary>
    Public Function Timezone() As TimeZone
        If m_objTimezone Is Nothing Then
            Dim objTimeZones As New TimeZones
            m_objTimezone = CType(objTimeZones.GetById(m_gudTimezoneId.ToString), TimeZone)
        End If
        Return m_objTimezone
    End Function

    ''' <summary>
    ''' Resolves only DepartmentId. AdditionalDepartmentId has no lookup method in this class.
    ''' </summary>
    Public Function Department() As Department
        If m_objDepartment Is Nothing Then
            Dim objDepartments As New Departments
            m_objDepartment = CType(objDepartments.GetById(m_gudDepartmentId.ToString), Department)
        End If
        Return m_objDepartment
    End Function

    ''' <summary>
    ''' Fetches a whole separate Employee whose own caches start empty. Walking up a chain of
    ''' managers therefore costs one lookup per level, each run only when asked for.
    ''' </summary>
    Public Function EmployeeManager() As Employee
        If m_objEmployeeManager Is Nothing Then
            Dim objEmployees As New Employees
            m_objEmployeeManager = CType(objEmployees.GetById(m_gudEmployeeManagerId.ToString), Employee)
        End If
        Return m_objEmployeeManager
    End Function

    ''' <summary>
    ''' Resolves LocationId through Locations.
    ''' </summary>
    Public Function Location() As Location
        If m_objLocation Is Nothing Then
            Dim objLocations As New Locations
            m_objLocation = CType(objLocations.GetById(m_gudLocationId.ToString), Location)
        End If
        Return m_objLocation
    End Function

    ''' <summary>
    ''' Resolves EmployeeStatusId through Statuss.GetById. Status() above instead uses
    ''' Utilities.GetStatus on StatusId, and the two caches are filled independently.
    ''' </summary>
    Public Function EmployeeStatus() As Status
        If m_objEmployeeStatus Is Nothing Then
            Dim objStatuss As New Statuss
            m_objEmployeeStatus = CType(objStatuss.GetById(m_gudEmployeeStatusId.ToString), Status)
        End If
        Return m_objEmployeeStatus
    End Function

    ''' <summary>
    ''' Resolves EmployeeTimeOffPolicyId through TimeOffPolicys.
    ''' </summary>
    Public Function EmployeeTimeOffPolicy() As TimeOffPolicy
        If m_objEmployeeTimeOffPolicy Is Nothing Then
            Dim objTimeOffPolicys As New TimeOffPolicys
            m_objEmployeeTimeOffPolicy = CType(objTimeOffPolicys.GetById(m_gudEmployeeTimeOffPolicyId.ToString), TimeOffPolicy)
        End If
        Return m_objEmployeeTimeOffPolicy
    End Function

    ''' <summary>
    ''' Resolves TimeOffApprovalTypeId through ApprovalTypes. The returned type is ApprovalType, not
    ''' a type named after the property.
    ''' </summary>
    Public Function TimeOffApprovalType() As ApprovalType
        If m_objTimeOffApprovalType Is Nothing Then
            Dim objApprovalTypes As New ApprovalTypes
            m_objTimeOffApprovalType = CType(objApprovalTypes.GetById(m_gudTimeOffApprovalTypeId.ToString), ApprovalType)
        End If
        Return m_objTimeOffApprovalType
    End Function

    ''' <summary>
    ''' Resolves HolidayTypeId through HolidayTypes.
    ''' </summary>
    Public Function HolidayType() As HolidayType
        If m_objHolidayType Is Nothing Then
            Dim objHolidayTypes As New HolidayTypes
            m_objHolidayType = CType(objHolidayTypes.GetById(m_gudHolidayTypeId.ToString), HolidayType)
        End If
        Return m_objHolidayType
    End Function

    ''' <summary>
    ''' Reads WorkTypeId but builds a WorkingTypes collection and returns a WorkingType.
    ''' </summary>
    Public Function WorkType() As WorkingType
        If m_objWorkType Is Nothing Then
            Dim objWorkTypes As New WorkingTypes
            m_objWorkType = CType(objWorkTypes.GetById(m_gudWorkTypeId.ToString), WorkingType)
        End If
        Return m_objWorkType
    End Function

    Public Function BillingType() As BillingType
        If m_objBillingType Is Nothing Then
            Dim objBillingTypes As New BillingTypes
            m_objBillingType = CType(objBillingTypes.GetById(m_gudBillingTypeId.ToString), BillingType)
        End If
        Return m_objBillingType
    End Function

    ''' <summary>
    ''' The two Currency lookups share a type but use separate Id fields and caches, so the
    ''' employee-rate and billing-rate currencies can resolve to different objects.
    ''' </summary>
    Public Function EmployeeRateCurrency() As Currency
        If m_objEmployeeRateCurrency Is Nothing Then
            Dim objCurrencys As New Currencys
            m_objEmployeeRateCurrency = CType(objCurrencys.GetById(m_gudEmployeeRateCurrencyId.ToString), Currency)
        End If
        Return m_objEmployeeRateCurrency
    End Function

    Public Function BillingRateCurrency() As Currency
        If m_objBillingRateCurrency Is Nothing Then
            Dim objCurrencys As New Currencys
            m_objBillingRateCurrency = CType(objCurrencys.GetById(m_gudBillingRateCurrencyId.ToString), Currency)
        End If
        Return m_objBillingRateCurrency
    End Function

    ''' <summary>
    ''' The audit-author lookups go through the same Employees route as EmployeeManager and return
    ''' full Employee records.
    ''' </summary>
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objCreatedBy = CType(objEmployees.GetById(m_gudCreatedById.ToString), Employee)
        End If
        Return m_objCreatedBy
    End Function

    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objModifyBy = CType(objEmployees.GetById(m_gudModifyById.ToString), Employee)
        End If
        Return m_objModifyBy
    End Function

    ''' <summary>
    ''' Resolves WorkingDayTypeId through WorkingDayTypes. This is the last lookup in the class and
    ''' follows the same cache rules.
    ''' </summary>
    Public Function WorkingDayType() As WorkingDayType
        If m_objWorkingDayType Is Nothing Then
            Dim objWorkingDayTypes As New WorkingDayTypes
            m_objWorkingDayType = CType(objWorkingDayTypes.GetById(m_gudWorkingDayTypeId.ToString), WorkingDayType)
        End If
        Return m_objWorkingDayType
    End Function

    ''' <summary>
    ''' True when the employee holds strRoleId, or when strRoleId1 is non-empty and the employee
    ''' holds either of the two roles. Role rows are fetched fresh on every call, filtered only by
    ''' this employee's Id in the second argument. The loop returns at the first match.
    ''' </summary>
    Public Function IsEmployeeHaveRole(strRoleId As String, Optional strRoleId1 As String = "") As Boolean
        Dim objEmployeeRoles As New EmployeeRoles
        Dim objEmployeeRoleList As New ArrayList
        ' For a Guid, Nothing means Guid.Empty. A record with no key yet runs no query, keeps an
        ' empty list and returns False.
        If Me.EmployeeId <> Nothing Then
            objEmployeeRoleList = objEmployeeRoles.GetEmployeeRoles("", Me.EmployeeId.ToString, "", "", "", "", "")
        End If

        ' ArrayList items are Object, so RoleId is read through late binding. Each item must
        ' expose a RoleId member, or the access fails at run time.
        For intCount As Integer = 0 To objEmployeeRoleList.Count - 1
            ' Ids are compared as text against Guid.ToString output, which is lowercase hex with
            ' hyphens, so pass role ids in that form. For example, if the list holds roles A then
            ' B and strRoleId is B, the second pass returns True. An empty strRoleId1 gives a
            ' single-role check.
            If strRoleId1.Length > 0 Then
                If objEmployeeRoleList(intCount).RoleId.ToString = strRoleId Or objEmployeeRoleList(intCount).RoleId.ToString = strRoleId1 Then
                    Return True
                End If
            Else
                If objEmployeeRoleList(intCount).RoleId.ToString = strRoleId Then
                    Return True
                End If
            End If

        Next
        ' Reached when nothing matched, including the empty-list case.
        Return False
    End Function


    ''' <summary>
    ''' Routes BaseRecord's key assignment to EmployeeId, the key column named in the constructor.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As Guid)
        EmployeeId = PKId
    End Sub

    ''' <summary>
    ''' Always returns a new Employee. Only when bClone is True is that instance passed to the
    ''' inherited Clone. Otherwise it holds just the constructor's table settings and the field
    ''' defaults.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim m_Copy As New Employee()

        If bClone Then Clone(m_Copy)
        Return m_Copy

    End Function

    ''' <summary>
    ''' Names the collection class for this record: the same Employees type the lookup methods above
    ''' create.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "Employees"
    End Function

#End Region

End Class
