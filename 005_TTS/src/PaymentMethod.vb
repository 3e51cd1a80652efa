' Holds one payment method row as typed fields named after its database columns, and lazily loads
' the status, creator, modifier and account objects those ids point to. The constructor sets the
' table and key names. GetTableLevelClassName names PaymentMethods, the class that queries this
' table and gives a PaymentMethod to its base. Dates start at 1/1/1900, the value PaymentMethods
' treats as no date filter, and Guid fields start as Guid.Empty.
Imports TTS
Imports Encryption
Imports System.Data.SqlClient
Imports System.Math
Imports TTSL

Namespace Global.TTS
Public Class PaymentMethod
    Inherits BaseRecord

    ''' <summary>
    ''' Primary key, kept outside the column region and also assigned through SetId.
    ''' </summary>
    Private m_gudPaymentMethodId As Guid
#Region "Database Columns"
    Private m_intID As Integer = 0
    Private m_strName As String = ""
    Private m_gudStatusId As Guid
    ''' <summary>
    ''' 1/1/1900 marks an unset date; the search methods in PaymentMethods skip any date filter
    ''' equal to it.
    ''' </summary>
    Private m_dtStatusChangeDate As DateTime = #1/1/1900#
    Private m_dtCreationDate As DateTime = #1/1/1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As DateTime = #1/1/1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid
#End Region

#Region "Object level varialbes"
    ''' <summary>
    ''' Caches for the lookup functions below; each stays Nothing until its function first gets a
    ''' non-Nothing result.
    ''' </summary>
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account
#End Region

    Public Sub New()
        ' Table and key names stored in base-class fields for the shared query and delete code.
        m_strTableName = "tblPaymentMethod"
        m_strPrimaryFieldName = "PaymentMethodId"
    End Sub

#Region "PUBLIC PROPERTIES"

#Region "Database properties"
    Public Property PaymentMethodId() As Guid
        Get
            Return m_gudPaymentMethodId
        End Get
        Set(ByVal value As Guid)
            m_gudPaymentMethodId = value
        End Set
    End Property

    Public Property ID() As Integer
        Get
            Return m_intID
        End Get
        Set(ByVal value As Integer)
            m_intID = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal value As String)
            m_strName = value
        End Set
    End Property

    Public Property StatusId() As Guid
        Get
            Return m_gudStatusId
        End Get
        Set(ByVal value As Guid)
            m_gudStatusId = value
        End Set
    End Property

    Public Property StatusChangeDate() As DateTime
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(ByVal value As DateTime)
            m_dtStatusChangeDate = value
        End Set
    End Property

    Public Property CreationDate() As DateTime
        Get
            Return m_dtCreationDate
        End Get
        Set(ByVal value As DateTime)
            m_dtCreationDate = value
        End Set
    End Property

    Public Property CreatedById() As Guid
        Get
            Return m_gudCreatedById
        End Get
        Set(ByVal value As Guid)
            m_gudCreatedById = value
        End Set
    End Property

    Public Property ModificationDate() As DateTime
        Get
            Return m_dtModificationDate
        End Get
        Set(ByVal value As DateTime)
            m_dtModificationDate = value
        End Set
    End Property

    Public Property ModifyById() As Guid
        Get
            Return m_gudModifyById
        End Get
        Set(ByVal value As Guid)
            m_gudModifyById = value
        End Set
    End Property

    Public Property AccountId() As Guid
        Get
            Return m_gudAccountId
        End Get
        Set(ByVal value As Guid)
            m_gudAccountId = value
        End Set
    End Property
#End Region

#Region "Data Base Object Function"
    ''' <summary>
    ''' Loads the status lazily and caches the first element of the list from Utilities.GetStatus.
    ''' An empty list leaves the cache Nothing, so the next call queries again. The cache is not
    ''' reset when StatusId changes, so later calls return the object for the id seen at the first
    ''' load.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim objStatuss As ArrayList = New ArrayList()
            objStatuss = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If objStatuss.Count > 0 Then
                m_objStatus = objStatuss(0)
            End If
        End If
        Return m_objStatus
    End Function

    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As Employees = New Employees
            ' The id is passed as its default hyphenated Guid string. Whatever GetById returns is
            ' cached, and a Nothing result means the lookup runs again on the next call.
            m_objCreatedBy = objEmployees.GetById(m_gudCreatedById.ToString)
        End If
        Return m_objCreatedBy
    End Function

    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As Employees = New Employees
            ' Works like CreatedBy: cached after the first non-Nothing result and not refreshed
            ' when ModifyById changes.
            m_objModifyBy = objEmployees.GetById(m_gudModifyById.ToString)
        End If
        Return m_objModifyBy
    End Function

    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As Accounts = New Accounts
            ' Cached the same way; changing AccountId afterwards does not reload the account.
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
        End If
        Return m_objAccount
    End Function
#End Region

#End Region

#Region "PROTECTED FUNCTIONS OVERRIDES"
    ''' <summary>
    ''' Lets base-class code assign a new primary key without knowing this class's property name.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        Me.PaymentMethodId = PKId
    End Sub
#End Region

#Region "PUBLIC FUNCTIONS"
    ''' <summary>
    ''' Returns a new PaymentMethod every time. It is passed to Clone only when bClone is True;
    ''' otherwise it keeps the constructor defaults.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objCopy As PaymentMethod = New PaymentMethod()
        If bClone Then
            Clone(objCopy)
        End If
        Return objCopy
    End Function

    ''' <summary>
    ''' Names the table-level class, PaymentMethods, that works with this record.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "PaymentMethods"
    End Function
#End Region

End Class
End Namespace
