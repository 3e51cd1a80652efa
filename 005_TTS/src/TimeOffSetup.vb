''' <summary>
''' Holds one time-off setup row from tblTimeOffSetup, with AccountId set as the primary field name,
''' plus working hours, a show-project flag and audit columns. The related time-off type, status,
''' creator, modifier and account are each fetched on their first call through their own lookup
''' classes and then cached in private fields. Copy, SetId and GetTableLevelClassName are the
''' overrides the BaseRecord base calls on.
''' </summary>
Public Class TimeOffSetup
    Inherits BaseRecord

    Private m_decWorkingHours As Decimal = 0
    Private m_gudTimeOffSetupId As Guid
    Private m_bShowProjectForTimeOff As Boolean = False
    Private m_gudShowTimeOffTypeId As Guid
    Private m_gudStatusId As Guid
    ''' <summary>
    ''' The date fields start at #1/1/1900#, the same value the TimeOffPolicys filters treat as
    ''' unset.
    ''' </summary>
    Private m_dtStatusChangeDate As Date = #1/1/1900#
    Private m_dtCreationDate As Date = #1/1/1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As Date = #1/1/1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid


    ''' <summary>
    ''' These caches stay Nothing until their accessor runs. They are not cleared when the matching
    ''' id property changes, so after the first call a new id does not replace the object already
    ''' held.
    ''' </summary>
    Private m_objShowTimeOffType As TimeOffType
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account


    Public Property WorkingHours() As Decimal
        Get
            WorkingHours = m_decWorkingHours
        End Get
        Set(ByVal Value As Decimal)
            m_decWorkingHours = Value
        End Set
    End Property
    Public Property TimeOffSetupId() As Guid
        Get
            TimeOffSetupId = m_gudTimeOffSetupId
        End Get
        Set(ByVal Value As Guid)
            m_gudTimeOffSetupId = Value
        End Set
    End Property
    Public Property ShowProjectForTimeOff() As Boolean
        Get
            ShowProjectForTimeOff = m_bShowProjectForTimeOff
        End Get
        Set(ByVal Value As Boolean)
            m_bShowProjectForTimeOff = Value
        End Set
    End Property
    Public Property ShowTimeOffTypeId() As Guid
        Get
            ShowTimeOffTypeId = m_gudShowTimeOffTypeId
        End Get
        Set(ByVal Value As Guid)
            m_gudShowTimeOffTypeId = Value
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


    ''' <summary>
    ''' If GetById returns Nothing, the cache stays empty and the next call queries again.
    ''' </summary>
    Public Function ShowTimeOffType() As TimeOffType
        If m_objShowTimeOffType Is Nothing Then
            Dim objTimeOffTypes As New TimeOffTypes
            m_objShowTimeOffType = objTimeOffTypes.GetById(m_gudShowTimeOffTypeId.ToString)
        End If
        Return m_objShowTimeOffType
    End Function


    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim objStatuss As New ArrayList
            ' Only the first item of the returned list is kept. An empty list leaves the cache
            ' Nothing, so the lookup repeats on the next call.
            objStatuss = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If objStatuss.Count > 0 Then m_objStatus = objStatuss.Item(0)
        End If
        Return m_objStatus
    End Function
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees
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
    ''' These two values tell the base which table and key field this record maps to.
    ''' </summary>
    Sub New()
        MyBase.New()
        m_strTableName = "tblTimeOffSetup"
        m_strPrimaryFieldName = "AccountId"

    End Sub


    ''' <summary>
    ''' The supplied key is stored as TimeOffSetupId, not as AccountId, even though AccountId is the
    ''' primary field name.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        Me.TimeOffSetupId = PKId
    End Sub

    ''' <summary>
    ''' A new TimeOffSetup is always returned. Only when bClone is True is it passed to
    ''' MyBase.Clone; otherwise it keeps its default field values.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object

        Dim objTimeOffSetup As New TimeOffSetup

        If bClone Then
            MyBase.Clone(objTimeOffSetup)
        End If

        Return objTimeOffSetup

    End Function

    ''' <summary>
    ''' This returns the name of the collection class that pairs with this record.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "TimeOffSetups"
    End Function

End Class
