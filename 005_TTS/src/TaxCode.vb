Option Explicit On

''' <summary>
''' Holds one tblTaxCode row with the same audit, status and account fields as TaskType, plus
''' Formula text and a TaxZoneId with an on-demand TaxZone lookup. Cached related objects are not
''' cleared when their Guid keys change later.
''' </summary>
Public Class TaxCode
    Inherits BaseRecord

    'local variable(s) to hold property value(s)
    Private m_gudTaxCodeId As System.Guid 'local copy
    Private m_intID As Integer = 0 'local copy
    Private m_strName As String = "" 'local copy
    ''' <summary>
    ''' Stored as a plain string; nothing in this class reads, parses or checks its contents.
    ''' </summary>
    Private m_strFormula As String = "" 'local copy
    Private m_gudTaxZoneId As System.Guid 'local copy
    Private m_gudStatusId As System.Guid 'local copy
    ''' <summary>
    ''' An unassigned date keeps the fixed value built here rather than DateTime.MinValue.
    ''' </summary>
    Private m_dtStatusChangeDate As System.DateTime = New System.DateTime(1899, 12, 30, 0, 0, 0) 'local copy
    Private m_dtCreationDate As System.DateTime = New System.DateTime(1899, 12, 30, 0, 0, 0) 'local copy
    Private m_gudCreatedById As System.Guid 'local copy
    Private m_dtModificationDate As System.DateTime = New System.DateTime(1899, 12, 30, 0, 0, 0) 'local copy
    Private m_gudModifyById As System.Guid
    Private m_gudAccountId As System.Guid
    ''' <summary>
    ''' Each cache stays Nothing until its accessor first gets a non-Nothing result.
    ''' </summary>
    Private m_objTaxZone As TaxZone
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account
    ''' <summary>
    ''' The table and primary field names are kept in inherited fields and read back through
    ''' GetTableName.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_strTableName = "tblTaxCode"
        m_strPrimaryFieldName = "TaxCodeId"
    End Sub

    Public Property TaxCodeId() As System.Guid
        Get
            Return m_gudTaxCodeId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudTaxCodeId = Value
        End Set
    End Property

    Public Property ID() As Integer
        Get
            Return m_intID
        End Get
        Set(ByVal Value As Integer)
            m_intID = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal Value As String)
            m_strName = Value
        End Set
    End Property

    Public Property Formula() As String
        Get
            Return m_strFormula
        End Get
        Set(ByVal Value As String)
            m_strFormula = Value
        End Set
    End Property

    Public Property TaxZoneId() As System.Guid
        Get
            Return m_gudTaxZoneId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudTaxZoneId = Value
        End Set
    End Property

    Public Property StatusId() As System.Guid
        Get
            Return m_gudStatusId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudStatusId = Value
        End Set
    End Property

    Public Property StatusChangeDate() As System.DateTime
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(ByVal Value As System.DateTime)
            m_dtStatusChangeDate = Value
        End Set
    End Property

    Public Property CreationDate() As System.DateTime
        Get
            Return m_dtCreationDate
        End Get
        Set(ByVal Value As System.DateTime)
            m_dtCreationDate = Value
        End Set
    End Property

    Public Property CreatedById() As System.Guid
        Get
            Return m_gudCreatedById
        End Get
        Set(ByVal Value As System.Guid)
            m_gudCreatedById = Value
        End Set
    End Property

    Public Property ModificationDate() As System.DateTime
        Get
            Return m_dtModificationDate
        End Get
        Set(ByVal Value As System.DateTime)
            m_dtModificationDate = Value
        End Set
    End Property

    Public Property ModifyById() As System.Guid
        Get
            Return m_gudModifyById
        End Get
        Set(ByVal Value As System.Guid)
            m_gudModifyById = Value
        End Set
    End Property

    Public Property AccountId() As System.Guid
        Get
            Return m_gudAccountId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudAccountId = Value
        End Set
    End Property

    ''' <summary>
    ''' Looks up the zone through TaxZones.GetById using the Guid as a string. A Nothing result
    ''' leaves the cache empty, so the next call looks it up again.
    ''' </summary>
    Public Function TaxZone() As TaxZone
        If m_objTaxZone Is Nothing Then
            Dim objTaxZones As New TaxZones
            m_objTaxZone = CType(objTaxZones.GetById(m_gudTaxZoneId.ToString), TaxZone)
        End If
        Return m_objTaxZone
    End Function

    ''' <summary>
    ''' Keeps only the first item returned by Utilities.GetStatus; an empty list leaves the cache
    ''' Nothing, and the lookup is retried on each later call.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim alStatus As New ArrayList
            alStatus = Utilities.GetStatus(m_gudStatusId.ToString(), True, False, "")
            If alStatus.Count > 0 Then
                m_objStatus = CType(alStatus(0), Status)
            End If
        End If
        Return m_objStatus
    End Function

    ''' <summary>
    ''' Employee lookup keyed by CreatedById, cached after the first non-Nothing result.
    ''' </summary>
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objCreatedBy = CType(objEmployees.GetById(m_gudCreatedById.ToString), Employee)
        End If
        Return m_objCreatedBy

    End Function

    ''' <summary>
    ''' The same lookup pattern, keyed by ModifyById.
    ''' </summary>
    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objModifyBy = CType(objEmployees.GetById(m_gudModifyById.ToString), Employee)
        End If
        Return m_objModifyBy
    End Function

    ''' <summary>
    ''' Account lookup through Accounts.GetById, cached the same way.
    ''' </summary>
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            m_objAccount = CType(objAccounts.GetById(m_gudAccountId.ToString), Account)
        End If
        Return m_objAccount
    End Function

    ''' <summary>
    ''' A primary key supplied through the BaseRecord type is stored in TaxCodeId.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        TaxCodeId = PKId
    End Sub

    ''' <summary>
    ''' Always returns a new TaxCode; it is filled from this instance by the inherited Clone only
    ''' when bClone is True.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim alDup As New TaxCode
        If bClone Then
            Clone(alDup)
        End If
        Return alDup
    End Function

    ''' <summary>
    '''  Return Complete TableLevel ClassName
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        ' Gives the name of the matching collection class.
        Return "TaxCodes"
    End Function
End Class
