Imports Encryption.Encryption
''' <summary>
''' Holds one row of tblAccountInitial as typed properties, and adds Status and Employee lookups
''' that load the related object on first use and cache it in a private field.
''' </summary>
Public Class AccountInitial
    Inherits BaseRecord

    Dim m_gudAccountInitialId As Guid
    Dim m_gudPaymentCode As Guid
    ''' <summary>
    ''' Every date field starts at 1900-01-01 and each integer at 0. AccountInitials uses the same
    ''' values as parameter defaults that mean "no filter", so a record left at these defaults
    ''' matches the "unset" case there.
    ''' </summary>
    Dim m_dtStartDate As DateTime = #1900-01-01#
    Dim m_dtExpiryDate As DateTime = #1900-01-01#
    Dim m_intAccountId As Integer = 0
    Dim m_gudStatusId As Guid
    Dim m_dtStatusChangeDate As DateTime = #1900-01-01#
    Dim m_intNumberOfUser As Integer = 0
    Dim m_gudEmployeeId As Guid
    Dim m_dtCreationDate As DateTime = #1900-01-01#
    Dim m_gudPackageTypeId As Guid


    Sub New()
        MyBase.New()
        ' Sets the table name and primary key column that the base class keeps. AccountInitials
        ' builds its FROM clause from GetTableName and puts that name in front of every filter
        ' column, so renaming the table here changes every query.
        m_strTableName = "tblAccountInitial"
        m_strPrimaryFieldName = "AccountInitialId"
    End Sub

    Property AccountInitialId() As Guid
        Get
            Return m_gudAccountInitialId
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountInitialId = Value
        End Set
    End Property

    Property PackageTypeId() As Guid
        Get
            Return m_gudPackageTypeId
        End Get
        Set(ByVal Value As Guid)
            m_gudPackageTypeId = Value
        End Set
    End Property
    Property PaymentCode() As Guid
        Get
            Return m_gudPaymentCode
        End Get
        Set(ByVal Value As Guid)
            m_gudPaymentCode = Value
        End Set
    End Property
    Property StartDate() As DateTime
        Get
            Return m_dtStartDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtStartDate = Value
        End Set
    End Property
    Property ExpiryDate() As DateTime
        Get
            Return m_dtExpiryDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtExpiryDate = Value
        End Set
    End Property
    Property AccountId() As Integer
        Get
            Return m_intAccountId
        End Get
        Set(ByVal Value As Integer)
            m_intAccountId = Value
        End Set
    End Property
    Property StatusId() As Guid
        Get
            Return m_gudStatusId
        End Get
        Set(ByVal Value As Guid)
            m_gudStatusId = Value
        End Set
    End Property
    Property StatusChangeDate() As DateTime
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtStatusChangeDate = Value
        End Set
    End Property
    Property NumberOfUser() As Integer
        Get
            Return m_intNumberOfUser
        End Get
        Set(ByVal Value As Integer)
            m_intNumberOfUser = Value
        End Set
    End Property
    Property EmployeeId() As Guid
        Get
            Return m_gudEmployeeId
        End Get
        Set(ByVal Value As Guid)
            m_gudEmployeeId = Value
        End Set
    End Property
    Property CreationDate() As DateTime
        Get
            Return m_dtCreationDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtCreationDate = Value
        End Set
    End Property


    Private m_objStatus As Status
    ''' <summary>
    ''' Loads the status once. Utilities.GetStatus is called with the current StatusId as text, and
    ''' only the first element of the returned list is kept. If the list is empty, m_objStatus stays
    ''' Nothing and the next call queries again. Once the status is found, it is returned without
    ''' reading StatusId again.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim nStatus As New ArrayList
            nStatus = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If nStatus.Count > 0 Then
                m_objStatus = nStatus(0)
            End If
        End If
        Return m_objStatus
    End Function

    Private m_objEmployee As Employee
    Public Function Employee() As Employee
        If m_objEmployee Is Nothing Then
            Dim nEmployees As New Employees
            ' The Employees lookup runs only while m_objEmployee is Nothing. If GetById returns
            ' Nothing, every later call repeats the lookup.
            m_objEmployee = nEmployees.GetById(m_gudEmployeeId.ToString)
        End If
        Return m_objEmployee
    End Function

    ''' <summary>
    ''' Lets base-class code assign the primary key without knowing the property name; the new Guid
    ''' goes into AccountInitialId.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As Guid)
        Me.AccountInitialId = PKId
    End Sub
    ''' <summary>
    ''' With bClone False, the result is a blank AccountInitial with only the constructor defaults.
    ''' With True, Clone fills it from this instance before it is returned.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objNewAccountInitial As New AccountInitial
        If bClone Then
            Clone(objNewAccountInitial)
        End If
        Return objNewAccountInitial
    End Function

    ''' <summary>
    ''' Gives the name of the matching collection class, AccountInitials.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "AccountInitials"
    End Function

End Class
