''' <summary>
''' Holds one client contact row: name, e-mail, address, phone and fax text, plus Guid keys that
''' point at the contact's country, department, client, status, account and the employees who
''' created and last modified it. The constructor names the table "tblClientContact" and its key
''' field "ClientContactId" for the base record to use. Each related object is looked up from its
''' key the first time its function is called and then kept in a private field. Changing a key
''' property afterwards does not clear that cached object, so a later call still returns the earlier
''' one. SetId, Copy and GetTableLevelClassName fill in the overridable hooks of the base record.
''' </summary>
Public Class ClientContact
	Inherits BaseRecord

#Region "Property Declarations"

	''' <summary>
	''' Like the other Guid fields here, this has no initializer, so it is Guid.Empty until
	''' assigned.
	''' </summary>
	Private m_gudClientContactId As Guid
    Public Property ClientContactId() As Guid
        Get
            Return (m_gudClientContactId)
        End Get
        Set(Value As Guid)
            m_gudClientContactId = Value
        End Set
    End Property

    ''' <summary>
    ''' Only trailing spaces are trimmed. FirstName "Ann" with an empty LastName gives "Ann", but an
    ''' empty FirstName with LastName "Lee" gives " Lee" with its leading space kept.
    ''' </summary>
    Public ReadOnly Property FullName() As String
        Get
            Return (RTrim(FirstName & " " & LastName))
        End Get
    End Property

    ''' <summary>
    ''' This Integer is separate from the Guid key ClientContactId. SetId writes only the Guid, so
    ''' ID keeps whatever was last assigned, 0 by default.
    ''' </summary>
    Private m_intID As Integer = 0
    Public Property ID() As Integer
        Get
            Return (m_intID)
        End Get
        Set(ByVal Value As Integer)
            m_intID = Value
        End Set
    End Property

    Private m_strFirstName As String = ""
    Public Property FirstName() As String
        Get
            Return (m_strFirstName)
        End Get
        Set(ByVal Value As String)
            m_strFirstName = Value
        End Set
    End Property

    Private m_strLastName As String = ""
    Public Property LastName() As String
        Get
            Return (m_strLastName)
        End Get
        Set(ByVal Value As String)
            m_strLastName = Value
        End Set
    End Property

    Private m_strEmailAddress As String = ""
    Public Property EmailAddress() As String
        Get
            Return (m_strEmailAddress)
        End Get
        Set(ByVal Value As String)
            m_strEmailAddress = Value
        End Set
    End Property

    Private m_strAddress1 As String = ""
    Public Property Address1() As String
        Get
            Return (m_strAddress1)
        End Get
        Set(ByVal Value As String)
            m_strAddress1 = Value
        End Set
    End Property

    Private m_strAddress2 As String = ""
    Public Property Address2() As String
        Get
            Return (m_strAddress2)
        End Get
        Set(ByVal Value As String)
            m_strAddress2 = Value
        End Set
    End Property

    Private m_gudCountryId As Guid
    Public Property CountryId() As Guid
        Get
            Return (m_gudCountryId)
        End Get
        Set(ByVal Value As Guid)
            m_gudCountryId = Value
        End Set
    End Property

    Private m_strState As String = ""
    Public Property State() As String
        Get
            Return (m_strState)
        End Get
        Set(ByVal Value As String)
            m_strState = Value
        End Set
    End Property

    Private m_strCity As String = ""
    Public Property City() As String
        Get
            Return (m_strCity)
        End Get
        Set(ByVal Value As String)
            m_strCity = Value
        End Set
    End Property

    Private m_strZipCode As String = ""
    Public Property ZipCode() As String
        Get
            Return (m_strZipCode)
        End Get
        Set(ByVal Value As String)
            m_strZipCode = Value
        End Set
    End Property

    Private m_strTelephone1 As String = ""
    Public Property Telephone1() As String
        Get
            Return (m_strTelephone1)
        End Get
        Set(ByVal Value As String)
            m_strTelephone1 = Value
        End Set
    End Property

    Private m_strTelephone2 As String = ""
    Public Property Telephone2() As String
        Get
            Return (m_strTelephone2)
        End Get
        Set(ByVal Value As String)
            m_strTelephone2 = Value
        End Set
    End Property

    Private m_strFax As String = ""
    Public Property Fax() As String
        Get
            Return (m_strFax)
        End Get
        Set(ByVal Value As String)
            m_strFax = Value
        End Set
    End Property

    Private m_gudClientDepartmentId As Guid
    Public Property ClientDepartmentId() As Guid
        Get
            Return (m_gudClientDepartmentId)
        End Get
        Set(ByVal Value As Guid)
            m_gudClientDepartmentId = Value
        End Set
    End Property

    Private m_strLocation As String = ""
    Public Property Location() As String
        Get
            Return (m_strLocation)
        End Get
        Set(ByVal Value As String)
            m_strLocation = Value
        End Set
    End Property

    Private m_gudClientId As Guid
    Public Property ClientId() As Guid
        Get
            Return (m_gudClientId)
        End Get
        Set(ByVal Value As Guid)
            m_gudClientId = Value
        End Set
    End Property

    Private m_gudStatusId As Guid
    Public Property StatusId() As Guid
        Get
            Return (m_gudStatusId)
        End Get
        Set(ByVal Value As Guid)
            m_gudStatusId = Value
        End Set
    End Property

    ''' <summary>
    ''' StatusChangeDate, CreationDate and ModificationDate all start at 1/1/1900 rather than
    ''' Date.MinValue until they are assigned.
    ''' </summary>
    Private m_dtStatusChangeDate As Date = #1/1/1900#
    Public Property StatusChangeDate() As Date
        Get
            Return (m_dtStatusChangeDate)
        End Get
        Set(ByVal Value As Date)
            m_dtStatusChangeDate = Value
        End Set
    End Property

    Private m_dtCreationDate As Date = #1/1/1900#
    Public Property CreationDate() As Date
        Get
            Return (m_dtCreationDate)
        End Get
        Set(ByVal Value As Date)
            m_dtCreationDate = Value
        End Set
    End Property

    Private m_gudCreatedById As Guid
    Public Property CreatedById() As Guid
        Get
            Return (m_gudCreatedById)
        End Get
        Set(ByVal Value As Guid)
            m_gudCreatedById = Value
        End Set
    End Property

    Private m_dtModificationDate As Date = #1/1/1900#
    Public Property ModificationDate() As Date
        Get
            Return (m_dtModificationDate)
        End Get
        Set(ByVal Value As Date)
            m_dtModificationDate = Value
        End Set
    End Property

    Private m_gudModifyById As Guid
    Public Property ModifyById() As Guid
        Get
            Return (m_gudModifyById)
        End Get
        Set(ByVal Value As Guid)
            m_gudModifyById = Value
        End Set
    End Property

    Private m_gudAccountId As Guid
    Public Property AccountId() As Guid
        Get
            Return (m_gudAccountId)
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountId = Value
        End Set
    End Property

#End Region
#Region "Object Instance Declarations"
    Private m_objCountry As Country
    ''' <summary>
    ''' The lookup runs only while m_objCountry is Nothing. If it yields Nothing, the field stays
    ''' empty and the next call queries again; once it holds an object, later CountryId changes are
    ''' ignored.
    ''' </summary>
    Public Function Country() As Country
        If m_objCountry Is Nothing Then
            Dim objCountrys As Countrys = New Countrys
            ' The key is passed as Guid.ToString, the hyphenated 36-character form. An unset
            ' CountryId therefore sends the Guid.Empty string.
            m_objCountry = CType(objCountrys.GetById(m_gudCountryId.ToString), Country)
        End If
        Return (m_objCountry)
    End Function
    Private m_objClientDepartment As ClientDepartment
    ''' <summary>
    ''' This follows the same cache-on-first-call pattern as Country, keyed by ClientDepartmentId.
    ''' </summary>
    Public Function ClientDepartment() As ClientDepartment
        If m_objClientDepartment Is Nothing Then
            Dim objClientDepartments As ClientDepartments = New ClientDepartments
            m_objClientDepartment = CType(objClientDepartments.GetById(m_gudClientDepartmentId.ToString), ClientDepartment)
        End If
        Return (m_objClientDepartment)
    End Function
    Private m_objClient As Client
    ''' <summary>
    ''' This caches by the same rule, keyed by ClientId. A new ClientId takes effect only on an
    ''' instance whose m_objClient is still Nothing.
    ''' </summary>
    Public Function Client() As Client
        If m_objClient Is Nothing Then
            Dim objClients As Clients = New Clients
            m_objClient = CType(objClients.GetById(m_gudClientId.ToString), Client)
        End If
        Return (m_objClient)
    End Function
    Private m_objStatus As Status
    ''' <summary>
    ''' Status is read through Utilities.GetStatus, which returns a list, not through a collection
    ''' class's GetById.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim objRS As New ArrayList
            objRS = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            ' An empty list leaves m_objStatus as Nothing, so the function returns Nothing and
            ' repeats the query next time. If the list has more than one entry, only the first is
            ' used.
            If objRS.Count > 0 Then
                m_objStatus = CType(objRS(0), Status)
            End If
        End If
        Return (m_objStatus)
    End Function
    Private m_objCreatedBy As Employee
    ''' <summary>
    ''' CreatedBy and ModifyBy each keep their own cache. When both ids are equal, the same employee
    ''' is still fetched twice, once per function.
    ''' </summary>
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As Employees = New Employees
            m_objCreatedBy = CType(objEmployees.GetById(m_gudCreatedById.ToString), Employee)
        End If
        Return (m_objCreatedBy)
    End Function
    Private m_objModifyBy As Employee
    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As Employees = New Employees
            m_objModifyBy = CType(objEmployees.GetById(m_gudModifyById.ToString), Employee)
        End If
        Return (m_objModifyBy)
    End Function
    Private m_objAccount As Account
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As Accounts = New Accounts
            m_objAccount = CType(objAccounts.GetById(m_gudAccountId.ToString), Account)
        End If
        Return (m_objAccount)
    End Function

#End Region
#Region "Class Methods"

    ''' <summary>
    ''' This constructor and Copy are the only places shown that create a ClientContact.
    ''' </summary>
    Public Sub New()
		' The table and key names are set after MyBase.New, so any values the base constructor
		' assigns to them are overwritten here.
		MyBase.New()

        'Table Name
		m_strTableName = "tblClientContact"

        'Primary Field Name
        m_strPrimaryFieldName = "ClientContactId"
    End Sub

    ''' <summary>
    ''' Only the Guid key changes. The Integer ID and any related objects already cached stay as
    ''' they were.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As Guid)
		ClientContactId = PKId
	End Sub

	''' <summary>
	''' A new ClientContact is always returned. With bClone False it carries only the defaults:
	''' empty strings, Guid.Empty keys, 1/1/1900 dates and no cached related objects. With bClone
	''' True the blank target is handed to Clone before it is returned.
	''' </summary>
	Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objTarget As ClientContact = New ClientContact
        If bClone = True Then
            Clone(objTarget)
        End If
        Return objTarget
    End Function

	''' <summary>
	''' The name returned is a fixed string, the same for every instance and independent of any
	''' property value.
	''' </summary>
	Public Overrides Function GetTableLevelClassName() As String
        Return ("ClientContacts")
    End Function

#End Region
End Class
