''' <summary>
''' Represents one billing type row: its key, name, status and audit fields, plus ids of its
''' category, status, creator, modifier and account. Each related id has a matching function that
''' loads the object on first call, through the related collection class or Utilities.GetStatus, and
''' caches it in a private field. The id setters never clear these caches. Changing an id after its
''' object was read keeps returning the old object. SetId, Copy and GetTableLevelClassName fill in
''' the BaseRecord hooks.
''' </summary>
Public Class BillingType
    Inherits BaseRecord

    Private m_gudBillingTypeId As Guid
    Private m_strName As String = ""
    Private m_gudBillingCategoryId As Guid
    Private m_gudStatusId As Guid
    ''' <summary>
    ''' The three dates start at 1 January 1900 rather than Date.MinValue.
    ''' </summary>
    Private m_dtStatusChangeDate As Date = New Date(1900, 1, 1)
    Private m_dtCreationDate As Date = New Date(1900, 1, 1)
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As Date = New Date(1900, 1, 1)
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid

    ''' <summary>
    ''' Nothing in any of these fields means the object has not been loaded yet, or the last lookup
    ''' returned Nothing.
    ''' </summary>
    Private m_objBillingCategory As BillingCategory
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account

    Public Sub New()
        MyBase.New()

        ' Set after MyBase.New so these values replace anything the base constructor assigns.
        Me.m_strTableName = "tblBillingType"
        Me.m_strPrimaryFieldName = "BillingTypeId"
    End Sub

    Public Property BillingTypeId() As Guid
        Get
            BillingTypeId = Me.m_gudBillingTypeId
        End Get
        Set(value As Guid)
            Me.m_gudBillingTypeId = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Name = Me.m_strName
        End Get
        Set(value As String)
            Me.m_strName = value
        End Set
    End Property

    Public Property BillingCategoryId() As Guid
        Get
            BillingCategoryId = Me.m_gudBillingCategoryId
        End Get
        Set(value As Guid)
            Me.m_gudBillingCategoryId = value
        End Set
    End Property

    Public Property StatusId() As Guid
        Get
            StatusId = Me.m_gudStatusId
        End Get
        Set(value As Guid)
            Me.m_gudStatusId = value
        End Set
    End Property

    Public Property StatusChangeDate() As Date
        Get
            StatusChangeDate = Me.m_dtStatusChangeDate
        End Get
        Set(value As Date)
            Me.m_dtStatusChangeDate = value
        End Set
    End Property

    Public Property CreationDate() As Date
        Get
            CreationDate = Me.m_dtCreationDate
        End Get
        Set(value As Date)
            Me.m_dtCreationDate = value
        End Set
    End Property

    Public Property CreatedById() As Guid
        Get
            CreatedById = Me.m_gudCreatedById
        End Get
        Set(value As Guid)
            Me.m_gudCreatedById = value
        End Set
    End Property

    Public Property ModificationDate() As Date
        Get
            ModificationDate = Me.m_dtModificationDate
        End Get
        Set(value As Date)
            Me.m_dtModificationDate = value
        End Set
    End Property

    Public Property ModifyById() As Guid
        Get
            ModifyById = Me.m_gudModifyById
        End Get
        Set(value As Guid)
            Me.m_gudModifyById = value
        End Set
    End Property

    Public Property AccountId() As Guid
        Get
            AccountId = Me.m_gudAccountId
        End Get
        Set(value As Guid)
            Me.m_gudAccountId = value
        End Set
    End Property

    Public Function BillingCategory() As BillingCategory
        ' The id is passed as text through Guid.ToString. If GetById returns Nothing, the cache
        ' stays empty and every later call queries again.
        If m_objBillingCategory Is Nothing Then
            Dim objBillingCategories As BillingCategorys
            objBillingCategories = New BillingCategorys
            m_objBillingCategory = objBillingCategories.GetById(Me.m_gudBillingCategoryId.ToString)
        End If

        Return m_objBillingCategory
    End Function

    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim arrItems As New ArrayList
            ' Only the first item of the returned list is kept. An empty list leaves m_objStatus
            ' Nothing, so the lookup repeats on the next call.
            arrItems = Utilities.GetStatus(Me.m_gudStatusId.ToString, True, False, "")
            If arrItems.Count > 0 Then
                m_objStatus = DirectCast(arrItems(0), Status)
            End If
        End If

        Return m_objStatus
    End Function

    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As Employees
            objEmployees = New Employees
            ' Creator and modifier use separate Employees instances and separate caches, so one
            ' employee in both roles is loaded twice.
            m_objCreatedBy = objEmployees.GetById(Me.m_gudCreatedById.ToString)
        End If

        Return m_objCreatedBy
    End Function

    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As Employees
            objEmployees = New Employees
            m_objModifyBy = objEmployees.GetById(Me.m_gudModifyById.ToString)
        End If

        Return m_objModifyBy
    End Function

    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As Accounts
            objAccounts = New Accounts
            ' The cache is keyed to the account id read on first call; setting AccountId later
            ' does not reload it.
            m_objAccount = objAccounts.GetById(Me.m_gudAccountId.ToString)
        End If

        Return m_objAccount
    End Function

    ''' <summary>
    ''' Lets BaseRecord code assign the key through the BillingTypeId property.
    ''' </summary>
    Public Overrides Sub SetId(PKId As System.Guid)
        BillingTypeId = PKId
    End Sub


    ''' <summary>
    ''' As with the other records, bClone False returns a blank BillingType. The cast after Clone
    ''' requires temp to still hold a BillingType.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objNew As New BillingType

        If bClone Then
            Dim temp = CType(objNew, BaseRecord)
            Clone(temp)
            objNew = DirectCast(temp, BillingType)
        End If


        Return objNew
    End Function

    ''' <summary>
    ''' Returns the collection class name as a plain string, so it must be kept in step with that
    ''' class's name.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "BillingTypes"
    End Function
End Class
