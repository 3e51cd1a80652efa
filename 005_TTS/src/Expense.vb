' Holds one expense record's column values as typed fields on top of BaseRecord, and the
' constructor names the table and primary key field. Foreign keys are kept as Guids, and the
' matching expense type, status, creator, modifier and account objects are looked up on first
' request and cached in private fields. The overrides at the end supply the key setter, a blank or
' cloned copy, and the name of the collection class.
Option Strict On
Option Explicit On

Public Class Expense
    Inherits BaseRecord

    Private m_gudExpenseId As Guid
    Private m_intID As Int32 = 0
    Private m_strName As String = ""
    Private m_gudExpenseTypeId As Guid
    Private m_dcDefaultExpenseRate As Decimal = 0
    Private m_bDisabledEditingOfRate As Boolean = False
    Private m_bBillable As Boolean = False
    Private m_gudStatusId As Guid
    ''' <summary>
    ''' The date fields start at 1 January 1900 (VB date literals are month/day/year) rather than
    ''' DateTime.MinValue, so an unset date reads as that value.
    ''' </summary>
    Private m_dtStatusChangeDate As DateTime = #1/1/1900#
    Private m_dtCreationDate As DateTime = #1/1/1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As DateTime = #1/1/1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid

    ''' <summary>
    ''' These are lazy caches filled by the functions below. Once filled, they are not cleared when
    ''' the matching Id property changes. For example, setting ExpenseTypeId after calling
    ''' ExpenseType() still returns the earlier object.
    ''' </summary>
    Private m_objExpenseType As ExpenseType
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account

    Public Sub New()
        MyBase.New()
        ' These base fields are set here, so every Expense, including the fresh one built in Copy,
        ' carries the same table and key names.
        m_strTableName = "tblExpense"
        m_strPrimaryFieldName = "ExpenseId"
    End Sub

    Public Property ExpenseId() As Guid
        Get
            Return m_gudExpenseId
        End Get
        Set(ByVal Value As Guid)
            m_gudExpenseId = Value
        End Set
    End Property

    ''' <summary>
    ''' This Int32 is separate from ExpenseId, which is the Guid named as the primary field in the
    ''' constructor.
    ''' </summary>
    Public Property ID() As Int32
        Get
            Return m_intID
        End Get
        Set(ByVal Value As Int32)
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

    Public Property ExpenseTypeId() As Guid
        Get
            Return m_gudExpenseTypeId
        End Get
        Set(ByVal Value As Guid)
            m_gudExpenseTypeId = Value
        End Set
    End Property

    Public Property DefaultExpenseRate() As Decimal
        Get
            Return m_dcDefaultExpenseRate
        End Get
        Set(ByVal Value As Decimal)
            m_dcDefaultExpenseRate = Value
        End Set
    End Property

    Public Property DisabledEditingOfRate() As Boolean
        Get
            Return m_bDisabledEditingOfRate
        End Get
        Set(ByVal Value As Boolean)
            m_bDisabledEditingOfRate = Value
        End Set
    End Property

    Public Property Billable() As Boolean
        Get
            Return m_bBillable
        End Get
        Set(ByVal Value As Boolean)
            m_bBillable = Value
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

    Public Property StatusChangeDate() As DateTime
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtStatusChangeDate = Value
        End Set
    End Property

    Public Property CreationDate() As DateTime
        Get
            Return m_dtCreationDate
        End Get
        Set(ByVal Value As DateTime)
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

    Public Property ModificationDate() As DateTime
        Get
            Return m_dtModificationDate
        End Get
        Set(ByVal Value As DateTime)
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

    Public Function ExpenseType() As TTS.ExpenseType
        ' The cache test is on Nothing, so if GetById finds nothing, every call repeats the
        ' lookup. The key is passed as the Guid's string form, and DirectCast throws if GetById
        ' returns an object that is not an ExpenseType.
        If m_objExpenseType Is Nothing Then
            With New TTS.ExpenseTypes
                m_objExpenseType = DirectCast(.GetById(m_gudExpenseTypeId.ToString), TTS.ExpenseType)
            End With
        End If
        Return m_objExpenseType
    End Function

    Public Function Status() As TTS.Status
        If m_objStatus Is Nothing Then
            ' The empty ArrayList made here is replaced at once by the list that GetStatus
            ' returns.
            Dim colstatus As New ArrayList
            colstatus = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            ' Only the first entry is used. An empty list leaves m_objStatus as Nothing, so the
            ' next call queries again.
            If colstatus.Count > 0 Then
                m_objStatus = DirectCast(colstatus(0), TTS.Status)
            End If
        End If
        Return m_objStatus
    End Function

    Public Function CreatedBy() As TTS.Employee
        ' CreatedBy and ModifyBy keep separate caches, so when both Ids hold the same Guid, the
        ' same employee is fetched twice.
        If m_objCreatedBy Is Nothing Then
            With New TTS.Employees
                m_objCreatedBy = DirectCast(.GetById(m_gudCreatedById.ToString), TTS.Employee)
            End With
        End If
        Return m_objCreatedBy
    End Function

    Public Function ModifyBy() As TTS.Employee
        If m_objModifyBy Is Nothing Then
            With New TTS.Employees
                m_objModifyBy = DirectCast(.GetById(m_gudModifyById.ToString), TTS.Employee)
            End With
        End If
        Return m_objModifyBy
    End Function

    Public Function Account() As TTS.Account
        ' This follows the same lazy pattern as ExpenseType, using the Accounts collection and
        ' AccountId.
        If m_objAccount Is Nothing Then
            With New TTS.Accounts
                m_objAccount = DirectCast(.GetById(m_gudAccountId.ToString), TTS.Account)
            End With
        End If
        Return m_objAccount
    End Function

    Public Overrides Sub SetId(PKId As Guid)
        ' The key goes only into ExpenseId. ID is left unchanged.
        ExpenseId = PKId
    End Sub

    Public Overrides Function Copy(Optional bClone As Boolean = False) As Object
        ' Without bClone, the result is a new Expense holding only default values, not this
        ' record's data.
        Dim objOut As New Expense
        If bClone Then
            Dim objBase As BaseRecord = objOut
            ' Clone receives the new object typed as BaseRecord. The cast back requires objBase to
            ' still hold an Expense afterwards, or DirectCast throws.
            Clone(objBase)
            objOut = DirectCast(objBase, Expense)
        End If
        Return objOut
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        ' This is the plural collection class name as a plain string, not the table name
        ' "tblExpense".
        Return "Expenses"
    End Function
End Class
