' Holds one attendance row as a BaseRecord bound to tblEmployeeAttendance, keeping each column in
' a private field behind a plain get/set property that stores whatever it is given. Foreign keys
' are Guids that methods such as Employee and AbsenceType resolve into related objects on first
' call, caching each result in a private field. Latitude, Longitude and GeoLocation are plain text
' with no parsing. SetId, Copy and GetTableLevelClassName fill in the record-specific members
' BaseRecord declares.
Option Explicit On

Imports System
Imports System.Data.SqlClient
Imports System.Collections
Imports TTSL.BaseUtilities.Utilities

Public Class EmployeeAttendance
    Inherits BaseRecord

#Region " Constructors "
    ''' <summary>
    ''' Names the table and key column for this record.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' Set per instance after the base constructor, so the blank records Copy creates carry the
        ' same table and key names.
        m_strTableName = "tblEmployeeAttendance"
        m_strPrimaryFieldName = "EmployeeAttendanceId"
    End Sub

#End Region

#Region " Class Member Declarations "
    Private m_gudEmployeeAttendanceId As Guid
    Private m_gudEmployeeId As Guid
    ''' <summary>
    ''' The attendance date and in/out times start at 1 January 1900 rather than DateTime.MinValue.
    ''' No code here links the three, or checks that the out time follows the in time.
    ''' </summary>
    Private m_dtAttendanceDate As DateTime = #1/1/1900#
    Private m_dtAttendanceIn As DateTime = #1/1/1900#
    Private m_dtAttendanceOut As DateTime = #1/1/1900#
    Private m_gudAbsenceTypeId As Guid
    Private m_gudStatusId As Guid
    Private m_dtStatusChangeDate As DateTime = #1/1/1900#
    Private m_dtCreationDate As DateTime = #1/1/1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As DateTime = #1/1/1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid

    ''' <summary>
    ''' Lookup caches stay Nothing until a lookup gets a result, and they are not reset when their
    ''' Id property changes. A changed Id therefore keeps the earlier object on this instance.
    ''' </summary>
    Private m_objEmployee As Employee
    Private m_objAbsenceType As AbsenceType
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account
    ''' <summary>
    ''' Location values are kept as text and start empty rather than Nothing.
    ''' </summary>
    Private m_strLatitude As String = ""
    Private m_strlongitude As String = ""
    Private m_strGeoLocation As String = ""
#End Region

#Region " Class Property Declarations "
    Public Property EmployeeAttendanceId() As Guid
        Get
            Return (m_gudEmployeeAttendanceId)
        End Get
        Set(ByVal Value As Guid)
            m_gudEmployeeAttendanceId = Value
        End Set
    End Property

    Public Property EmployeeId() As Guid
        Get
            Return (m_gudEmployeeId)
        End Get
        Set(ByVal Value As Guid)
            m_gudEmployeeId = Value
        End Set
    End Property

    Public Property AttendanceDate() As DateTime
        Get
            Return (m_dtAttendanceDate)
        End Get
        Set(ByVal Value As DateTime)
            m_dtAttendanceDate = Value
        End Set
    End Property

    Public Property AttendanceIn() As DateTime
        Get
            Return (m_dtAttendanceIn)
        End Get
        Set(ByVal Value As DateTime)
            m_dtAttendanceIn = Value
        End Set
    End Property
    Public Property GeoLocation() As String
        Get
            Return (m_strGeoLocation)
        End Get
        Set(ByVal Value As String)
            m_strGeoLocation = Value
        End Set
    End Property
    Public Property Latitude() As String
        Get
            Return (m_strLatitude)
        End Get
        Set(ByVal Value As String)
            m_strLatitude = Value
        End Set
    End Property
    Public Property Longitude() As String
        Get
            Return (m_strlongitude)
        End Get
        Set(ByVal Value As String)
            m_strlongitude = Value
        End Set
    End Property
    Public Property AttendanceOut() As DateTime
        Get
            Return (m_dtAttendanceOut)
        End Get
        Set(ByVal Value As DateTime)
            m_dtAttendanceOut = Value
        End Set
    End Property

    Public Property AbsenceTypeId() As Guid
        Get
            Return (m_gudAbsenceTypeId)
        End Get
        Set(ByVal Value As Guid)
            m_gudAbsenceTypeId = Value
        End Set
    End Property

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

    Public Property AccountId() As Guid
        Get
            Return (m_gudAccountId)
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountId = Value
        End Set
    End Property

#End Region

#Region " Public Class Methods "
    ''' <summary>
    ''' Loads the owning Employee through Employees.GetById on first call. That Employee loads none
    ''' of its own related objects until asked.
    ''' </summary>
    Public Function Employee() As Employee
        If m_objEmployee Is Nothing Then
            Dim objEmployees As New Employees
            m_objEmployee = CType(objEmployees.GetById(m_gudEmployeeId.ToString), Employee)
        End If
        Return m_objEmployee
    End Function

    ''' <summary>
    ''' On a cache miss, builds an AbsenceTypes collection and caches its GetById result. A Nothing
    ''' result is retried on the next call.
    ''' </summary>
    Public Function AbsenceType() As AbsenceType
        If m_objAbsenceType Is Nothing Then
            Dim objAbsenceTypes As New AbsenceTypes
            m_objAbsenceType = CType(objAbsenceTypes.GetById(m_gudAbsenceTypeId.ToString), AbsenceType)
        End If
        Return m_objAbsenceType
    End Function

    ''' <summary>
    ''' Keeps only the first item of the list Utilities.GetStatus returns for StatusId. An empty
    ''' list leaves the cache Nothing, so the next call queries again.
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
    ''' CreatedBy and ModifyBy each resolve their own Id through Employees and cache separately,
    ''' even when both Ids are the same.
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

    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            m_objAccount = CType(objAccounts.GetById(m_gudAccountId.ToString), Account)
        End If
        Return m_objAccount
    End Function

    ''' <summary>
    ''' Routes BaseRecord's key assignment to EmployeeAttendanceId, the key column named in the
    ''' constructor.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As Guid)
        EmployeeAttendanceId = PKId
    End Sub

    ''' <summary>
    ''' Always returns a new EmployeeAttendance. Only when bClone is True is it passed to the
    ''' inherited Clone. Otherwise it holds just the constructor's settings and the field defaults.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim m_Copy As New EmployeeAttendance()

        If bClone Then Clone(m_Copy)
        Return m_Copy

    End Function

    ''' <summary>
    ''' Names the collection class for this record type.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "EmployeeAttendances"
    End Function
#End Region

End Class
