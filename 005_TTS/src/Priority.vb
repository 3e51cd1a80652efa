''' <summary>
''' Holds one priority row: a Guid key, a separate integer ID, a name, a PriorityOrder value, a
''' status, audit fields for creation and modification, and an owning account. The related Status,
''' Employee and Account objects load lazily the first time their functions are called. They are
''' then kept in private fields, so later calls skip the lookup. Like the other BaseRecord types, it
''' sets its table and key names in the constructor and overrides SetId, Copy and
''' GetTableLevelClassName.
''' </summary>
Public Class Priority
    Inherits TTS.BaseRecord

    Dim m_gudPriorityId As System.Guid
    Dim m_intID As Integer = 0
    Dim m_strName As String = ""
    Dim m_intPriorityOrder As Integer = 0

    Dim m_gudStatusId As System.Guid
    ''' <summary>
    ''' Date fields start at a fixed early date from their initializers, not at DateTime's default
    ''' value.
    ''' </summary>
    Dim m_dtStatusChangeDate As DateTime = New DateTime(1900, 1, 1)
    Dim m_dtCreationDate As DateTime = New DateTime(1900, 1, 1)
    Dim m_gudCreatedById As System.Guid
    Dim m_dtModificationDate As DateTime = New DateTime(1900, 1, 1)
    Dim m_gudModifyById As System.Guid
    Dim m_gudAccountId As System.Guid

    ''' <summary>
    ''' These caches are filled on first access and are not cleared when the matching Id property
    ''' changes. Set the Ids before reading the related objects, or the old object is still
    ''' returned.
    ''' </summary>
    Dim m_objStatus As Status
    Dim m_objCreatedBy As Employee
    Dim m_objModifyBy As Employee
    Dim m_objAccount As Account

    Sub New()
        MyBase.New()
        m_strTableName = "tblPriority"
        m_strPrimaryFieldName = "PriorityId"
    End Sub

    Property PriorityId() As System.Guid
        Get
            PriorityId = m_gudPriorityId
        End Get
        Set(Value As System.Guid)
            m_gudPriorityId = Value
        End Set
    End Property

    ''' <summary>
    ''' ID is an integer kept apart from the Guid PriorityId; SetId writes only PriorityId.
    ''' </summary>
    Property ID As Integer
        Get
            ID = m_intID
        End Get
        Set(Value As Integer)
            m_intID = Value
        End Set
    End Property

    Property Name As String
        Get
            Name = m_strName
        End Get
        Set(Value As String)
            m_strName = Value
        End Set
    End Property

    Property PriorityOrder As Integer
        Get
            PriorityOrder = m_intPriorityOrder
        End Get
        Set(Value As Integer)
            m_intPriorityOrder = Value
        End Set
    End Property

    Property StatusId() As System.Guid
        Get
            StatusId = m_gudStatusId
        End Get
        Set(Value As System.Guid)
            m_gudStatusId = Value
        End Set
    End Property

    Property StatusChangeDate As DateTime
        Get
            StatusChangeDate = m_dtStatusChangeDate
        End Get
        Set(Value As DateTime)
            m_dtStatusChangeDate = Value
        End Set
    End Property

    Property CreationDate As DateTime
        Get
            CreationDate = m_dtCreationDate
        End Get
        Set(Value As DateTime)
            m_dtCreationDate = Value
        End Set
    End Property

    Property CreatedById() As System.Guid
        Get
            CreatedById = m_gudCreatedById
        End Get
        Set(Value As System.Guid)
            m_gudCreatedById = Value
        End Set
    End Property

    Property ModificationDate As DateTime
        Get
            ModificationDate = m_dtModificationDate
        End Get
        Set(Value As DateTime)
            m_dtModificationDate = Value
        End Set
    End Property

    Property ModifyById() As System.Guid
        Get
            ModifyById = m_gudModifyById
        End Get
        Set(Value As System.Guid)
            m_gudModifyById = Value
        End Set
    End Property

    Property AccountId() As System.Guid
        Get
            AccountId = m_gudAccountId
        End Get
        Set(Value As System.Guid)
            m_gudAccountId = Value
        End Set
    End Property


    Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim arr As New ArrayList
            ' Asks Utilities.GetStatus for statuses matching m_gudStatusId and keeps the first
            ' entry. If the list is empty, the cache stays Nothing, so the lookup is tried again
            ' on the next call.
            arr = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If arr.Count > 0 Then
                m_objStatus = CType(arr(0), TTS.Status)
            End If
        End If
        Status = m_objStatus
    End Function

    Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees
            ' A new Employees is built on each cache miss, and GetById's result is cast to
            ' Employee. ModifyBy below does the same with m_gudModifyById.
            m_objCreatedBy = CType(objEmployees.GetById(m_gudCreatedById.ToString), TTS.Employee)
        End If
        CreatedBy = m_objCreatedBy
    End Function

    Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objModifyBy = CType(objEmployees.GetById(m_gudModifyById.ToString), TTS.Employee)
        End If
        ModifyBy = m_objModifyBy
    End Function

    Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            ' Same lazy pattern through Accounts.GetById. If the result is Nothing, the next call
            ' queries again.
            m_objAccount = CType(objAccounts.GetById(m_gudAccountId.ToString), TTS.Account)
        End If
        Account = m_objAccount
    End Function

    Public Overrides Sub SetId(PKId As Guid)
        ' Sets only the Guid key; the integer ID and the cached related objects are left as they
        ' were.
        Me.PriorityId = PKId
    End Sub

    ''' <summary>
    ''' The return type is implicitly Object. Clone runs only when bClone is True; otherwise the
    ''' result is a new Priority with its initializer defaults and empty caches.
    ''' </summary>
    Public Overrides Function Copy(Optional bClone As Boolean = False)
        Dim objClone As New Priority
        If bClone Then
            Clone(objClone)
        End If

        Copy = objClone
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        GetTableLevelClassName = "Prioritys"
    End Function

End Class
