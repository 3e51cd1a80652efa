''' <summary>
''' Holds one tax zone record mapped to tblTaxZone with key column TaxZoneId, and resolves its
''' related status, creating and modifying employees and account on demand. The constructor sets the
''' table and key names on BaseRecord. The scalar properties hold column values, with dates starting
''' at 1/1/1900 and Guids at Guid.Empty. Each related-object function looks up its object by the
''' stored Guid on its first call and caches the result in a private field. SetId, Copy and
''' GetTableLevelClassName are the BaseRecord overrides.
''' </summary>
Public Class TaxZone
    Inherits BaseRecord

    Sub New()
        MyBase.New()
        m_strTableName = "tblTaxZone"
        m_strPrimaryFieldName = "TaxZoneId"
    End Sub
    Private m_gudTaxZoneId As Guid
    Public Property TaxZoneId() As Guid
        Get
            Return m_gudTaxZoneId
        End Get
        Set(ByVal value As Guid)
            m_gudTaxZoneId = value
        End Set
    End Property

    Private m_strName As String = ""
    Public Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal value As String)
            m_strName = value
        End Set
    End Property

    Private m_gudStatusId As Guid
    Public Property StatusId() As Guid
        Get
            Return m_gudStatusId
        End Get
        Set(ByVal value As Guid)
            m_gudStatusId = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 1/1/1900, the same value the date filters in TaxCodes treat as not given.
    ''' </summary>
    Private m_dtStatusChangeDate As Date = #1/1/1900#
    Public Property StatusChangeDate() As Date
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(ByVal value As Date)
            m_dtStatusChangeDate = value
        End Set
    End Property

    Private m_dtCreationDate As Date = #1/1/1900#
    Public Property CreationDate() As Date
        Get
            Return m_dtCreationDate
        End Get
        Set(ByVal value As Date)
            m_dtCreationDate = value
        End Set
    End Property

    Private m_gudCreatedById As Guid
    Public Property CreatedById() As Guid
        Get
            Return m_gudCreatedById
        End Get
        Set(ByVal value As Guid)
            m_gudCreatedById = value
        End Set
    End Property

    Private m_dtModificationDate As Date = #1/1/1900#
    Public Property ModificationDate() As Date
        Get
            Return m_dtModificationDate
        End Get
        Set(ByVal value As Date)
            m_dtModificationDate = value
        End Set
    End Property

    Private m_gudModifyById As Guid
    Public Property ModifyById() As Guid
        Get
            Return m_gudModifyById
        End Get
        Set(ByVal value As Guid)
            m_gudModifyById = value
        End Set
    End Property

    Private m_gudAccountId As Guid
    Public Property AccountId() As Guid
        Get
            Return m_gudAccountId
        End Get
        Set(ByVal value As Guid)
            m_gudAccountId = value
        End Set
    End Property

    Private m_objStatus As Status
    ''' <summary>
    ''' Loads the status on the first call by looking up m_gudStatusId and keeping the first match.
    ''' If there is no match, m_objStatus stays Nothing and the next call looks again. Once a status
    ''' is cached, changing StatusId does not change what this returns.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim objStatus As New ArrayList
            objStatus = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If objStatus.Count > 0 Then
                m_objStatus = CType(objStatus.Item(0), Status)
            End If
        End If
        Return m_objStatus
    End Function

    Private m_objCreatedBy As Employee
    ''' <summary>
    ''' Follows the same caching rule as Status: a Nothing result is not kept, and once an employee
    ''' is cached, later changes to CreatedById are not reflected.
    ''' </summary>
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objCreatedBy = CType(objEmployees.GetById(m_gudCreatedById.ToString), Employee)
        End If
        Return m_objCreatedBy
    End Function

    Private m_objModifyBy As Employee
    ''' <summary>
    ''' Cached the same way as CreatedBy, but keyed by ModifyById.
    ''' </summary>
    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objModifyBy = CType(objEmployees.GetById(m_gudModifyById.ToString), Employee)
        End If
        Return m_objModifyBy
    End Function

    Private m_objAccount As Account
    ''' <summary>
    ''' Cached the same way; the lookup goes through Accounts.GetById with the AccountId Guid as
    ''' text.
    ''' </summary>
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            m_objAccount = CType(objAccounts.GetById(m_gudAccountId.ToString), Account)
        End If
        Return m_objAccount
    End Function

    ''' <summary>
    ''' Stores the key in TaxZoneId, the property behind m_strPrimaryFieldName.
    ''' </summary>
    Public Overrides Sub SetId(PKId As Guid)
        TaxZoneId = PKId
    End Sub

    ''' <summary>
    ''' Starts from a blank TaxZone and passes it to BaseRecord's Clone only when bClone is True, so
    ''' the default call returns a record with default values rather than this record's values.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objTaxZone As New TaxZone
        If bClone Then
            Clone(objTaxZone)
        End If
        Return objTaxZone
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        Return "TaxZones"
    End Function

End Class
