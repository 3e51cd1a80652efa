''' <summary>
''' Represents one holiday record whose base class is told to use the table "tblHoliday" keyed by
''' "HolidayId". Scalar properties hold the record's values, including the Guid keys of its holiday
''' type, status, creator, modifier and account. Each accessor function resolves its key into a full
''' object on first call and caches it in a private field, so later calls do no lookup. Copy and
''' SetId fill in the BaseRecord overrides that let the base class create instances and assign the
''' primary key.
''' </summary>
Public Class Holiday
    Inherits BaseRecord
    Private m_gudHolidayId As Guid
    ''' <summary>
    ''' Date fields start at #1/1/1900#, so a date never set reads as that value rather than
    ''' Date.MinValue.
    ''' </summary>
    Private m_dtHolidayDate As Date = #1/1/1900#
    Private m_strDescription As String = ""
    Private m_gudHolidayTypeId As Guid
    Private m_gudStatusId As Guid
    Private m_dtStatusChangeDate As Date = #1/1/1900#
    Private m_dtCreationDate As Date = #1/1/1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As Date = #1/1/1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid
    ''' <summary>
    ''' These cached objects stay Nothing until their accessor first runs. Changing the matching Id
    ''' property afterwards does not clear them, so the old object keeps being returned.
    ''' </summary>
    Private m_objHolidayType As HolidayType
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account

    Public Sub New()

        MyBase.New()

        ' Tells BaseRecord which table name and primary field name belong to this record type;
        ' every Holiday instance gets the same two values here.
        MyBase.m_strTableName = "tblHoliday"
        MyBase.m_strPrimaryFieldName = "HolidayId"

    End Sub

    Public Property HolidayId() As Guid
        Get
            Return m_gudHolidayId
        End Get
        Set(ByVal Value As Guid)
            m_gudHolidayId = Value
        End Set
    End Property

    Public Property HolidayDate() As Date
        Get
            Return m_dtHolidayDate
        End Get
        Set(ByVal Value As Date)
            m_dtHolidayDate = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return m_strDescription
        End Get
        Set(ByVal Value As String)
            m_strDescription = Value
        End Set
    End Property

    Public Property HolidayTypeId() As Guid
        Get
            Return m_gudHolidayTypeId
        End Get
        Set(ByVal Value As Guid)
            m_gudHolidayTypeId = Value
        End Set
    End Property

    Public Property StatusId() As Guid
        Get
            Return m_gudStatusId
        End Get
        Set(ByVal Value As Guid)
            m_gudStatusId = Value
        End Set
    End Property

    Public Property StatusChangeDate() As Date
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(ByVal Value As Date)
            m_dtStatusChangeDate = Value
        End Set
    End Property

    Public Property CreationDate() As Date
        Get
            Return m_dtCreationDate
        End Get
        Set(ByVal Value As Date)
            m_dtCreationDate = Value
        End Set
    End Property

    Public Property CreatedById() As Guid
        Get
            Return m_gudCreatedById
        End Get
        Set(ByVal Value As Guid)
            m_gudCreatedById = Value
        End Set
    End Property

    Public Property ModificationDate() As Date
        Get
            Return m_dtModificationDate
        End Get
        Set(ByVal Value As Date)
            m_dtModificationDate = Value
        End Set
    End Property

    Public Property ModifyById() As Guid
        Get
            Return m_gudModifyById
        End Get
        Set(ByVal Value As Guid)
            m_gudModifyById = Value
        End Set
    End Property

    Public Property AccountId() As Guid
        Get
            Return m_gudAccountId
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountId = Value
        End Set
    End Property

    Public Function HolidayType() As HolidayType

        Dim objHolidayTypes As HolidayTypes


        ' A lookup runs only while the cache is empty. If GetById returns Nothing, the field stays
        ' Nothing and the next call queries again.
        If m_objHolidayType Is Nothing Then
            objHolidayTypes = New HolidayTypes()
            m_objHolidayType = objHolidayTypes.GetById(m_gudHolidayTypeId.ToString)
        End If

        Return m_objHolidayType
    End Function

    Public Function Status() As Status

        Dim arlStatuses As New ArrayList()

        If m_objStatus Is Nothing Then
            ' Utilities.GetStatus returns an ArrayList, and only its first element is kept. An
            ' empty list leaves m_objStatus as Nothing, so the next call repeats the query.
            arlStatuses = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")

            'even though I asked for an array, the function will return just one
            'instantiated Status object
            If arlStatuses.Count > 0 Then
                m_objStatus = arlStatuses(0)
            End If
        End If

        Return m_objStatus

    End Function

    Public Function CreatedBy() As Employee

        Dim objEmployees As Employees

        If m_objCreatedBy Is Nothing Then
            objEmployees = New Employees()
            m_objCreatedBy = objEmployees.GetById(m_gudCreatedById.ToString)
        End If

        Return m_objCreatedBy
    End Function


    Public Function ModifyBy() As Employee

        Dim objEmployees As Employees

        If m_objModifyBy Is Nothing Then
            objEmployees = New Employees()
            m_objModifyBy = objEmployees.GetById(m_gudModifyById.ToString)
        End If

        Return m_objModifyBy
    End Function

    Public Function Account() As Account

        Dim objAccounts As Accounts

        If m_objAccount Is Nothing Then
            objAccounts = New Accounts()
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
        End If

        Return m_objAccount
    End Function

    Public Overrides Sub SetId(ByVal PKId As System.Guid)

        ' Assigns the key through the HolidayId property rather than the field, so any logic added
        ' to that setter also applies here.
        HolidayId = PKId

    End Sub

    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object

        ' Without bClone the caller gets a freshly constructed Holiday with default field values
        ' and the table settings from New. Only when bClone is True does Clone receive the new
        ' object.
        Dim objTarget As New Holiday()

        If (bClone) Then

            Clone(objTarget)

        End If

        Return objTarget

    End Function

    Public Overrides Function GetTableLevelClassName() As String

        ' Returns the collection-level class name, in the same plural form as the HolidayTypes,
        ' Employees and Accounts classes used by the accessors above.
        Return "Holidays"

    End Function

End Class
