''' <summary>
''' ExpenseType holds one expense type record as plain field-backed properties and names its table
''' and key field for the BaseRecord base class in its constructor. Related objects (tax code,
''' status, creating and modifying employees, account) are not stored with the record. Each is
''' fetched from its id on the first call to the matching function and then cached in a private
''' field. Copy returns a new ExpenseType that is filled through Clone only when asked.
''' </summary>
Public Class ExpenseType
    Inherits BaseRecord

    Private m_gudExpenseTypeId As Guid
    Private m_intID As Integer = 0
    Private m_strName As String = ""
    Private m_gudTaxCodeId As Guid
    Private m_bIsShowQuantity As Boolean = False
    Private m_strQuantityCaption As String = ""
    Private m_gudStatusId As Guid
    Private m_dtStatusChangeDate As Date = #1/1/1900#
    Private m_dtCreationDate As Date = #1/1/1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As Date = #1/1/1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid

    ''' <summary>
    ''' Caches for the lazy functions below. Each stays Nothing until its function first finds a
    ''' match. Changing the matching id property later does not clear the cache, so the old object
    ''' is still returned.
    ''' </summary>
    Private m_objTaxCode As TaxCode
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account

    Public Property ExpenseTypeId() As Guid
        Get
            ExpenseTypeId = m_gudExpenseTypeId
        End Get
        Set(ByVal Value As Guid)
            m_gudExpenseTypeId = Value
        End Set
    End Property

    Public Property ID() As Integer
        Get
            ID = m_intID
        End Get
        Set(ByVal Value As Integer)
            m_intID = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Name = m_strName
        End Get
        Set(ByVal Value As String)
            m_strName = Value
        End Set
    End Property

    Public Property TaxCodeId() As Guid
        Get
            TaxCodeId = m_gudTaxCodeId
        End Get
        Set(ByVal Value As Guid)
            m_gudTaxCodeId = Value
        End Set
    End Property

    Public Property IsShowQuantity() As Boolean
        Get
            IsShowQuantity = m_bIsShowQuantity
        End Get
        Set(ByVal Value As Boolean)
            m_bIsShowQuantity = Value
        End Set
    End Property

    Public Property QuantityCaption() As String
        Get
            QuantityCaption = m_strQuantityCaption
        End Get
        Set(ByVal Value As String)
            m_strQuantityCaption = Value
        End Set
    End Property

    Public Property StatusId() As Guid
        Get
            StatusId = m_gudStatusId
        End Get
        Set(ByVal Value As Guid)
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

    Public Property CreatedById() As Guid
        Get
            CreatedById = m_gudCreatedById
        End Get
        Set(ByVal Value As Guid)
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

    Public Property ModifyById() As Guid
        Get
            ModifyById = m_gudModifyById
        End Get
        Set(ByVal Value As Guid)
            m_gudModifyById = Value
        End Set
    End Property

    Public Property AccountId() As Guid
        Get
            AccountId = m_gudAccountId
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountId = Value
        End Set
    End Property

    Public Function TaxCode() As TaxCode
        If m_objTaxCode Is Nothing Then
            Dim objTaxCodes As New TaxCodes
            ' The Guid is passed to GetById as a string. If no tax code is found the cache stays
            ' Nothing, so the next call queries again.
            m_objTaxCode = objTaxCodes.GetById(m_gudTaxCodeId.ToString)
        End If
        Return m_objTaxCode
    End Function

    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim arrStatus As New ArrayList
            ' The empty ArrayList created above is replaced by the list GetStatus returns. The
            ' first element is taken as the status. An empty list leaves the cache Nothing, so the
            ' next call retries.
            arrStatus = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If arrStatus.Count > 0 Then m_objStatus = arrStatus(0)
        End If
        Return m_objStatus
    End Function

    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees
            ' CreatedBy and ModifyBy both look up through Employees but keep separate ids and
            ' caches. The same employee in both roles is therefore fetched twice.
            m_objCreatedBy = objEmployees.GetById(m_gudCreatedById.ToString)
        End If
        Return m_objCreatedBy
    End Function

    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objModifyBy = objEmployees.GetById(m_gudModifyById.ToString)
        End If
        Return m_objModifyBy
    End Function

    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
        End If
        Return m_objAccount
    End Function

    ''' <summary>
    ''' The table and primary key names are written into fields inherited from BaseRecord. Every
    ''' ExpenseType gets them at construction.
    ''' </summary>
    Public Sub New()

        ' Table Name for this class
        m_strTableName = "tblExpenseType"

        ' Primary Key Field name for this class table
        m_strPrimaryFieldName = "ExpenseTypeId"

    End Sub

    ''' <summary>
    ''' Override that writes a primary key value given by the caller into ExpenseTypeId.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        ExpenseTypeId = PKId
    End Sub

    ''' <summary>
    ''' With bClone False the result is a fresh default ExpenseType with none of this record's
    ''' values. With True the new object is passed to the inherited Clone.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objNew As New ExpenseType
        If bClone Then
            Clone(objNew)
        End If
        Return objNew
    End Function

    ''' <summary>
    ''' Returns the name of the collection class for this record type as a plain string.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "ExpenseTypes"
    End Function
    
End Class
