''' <summary>
''' Represents one row of tblEmailTag as an object: plain properties for its columns, plus functions
''' that fetch the linked records. RecipientTypeId, StatusId, CreatedById, ModifyById and AccountId
''' are stored as Guids. The matching functions look up the related object on first call, through
''' its collection class or Utilities.GetStatus, and cache it in a private field. SetId, Copy and
''' GetTableLevelClassName are the hooks the base record calls for key assignment, duplication and
''' finding the paired collection class.
''' </summary>
Public Class EmailTag
    Inherits BaseRecord

    Private m_gudEmailTagId As System.Guid
    Private m_strName As String = ""
    Private m_gudRecipientTypeId As System.Guid
    ''' <summary>
    ''' This private field shadows the base record's m_strTableName; it backs the TableName property
    ''' and is not the table this record maps to.
    ''' </summary>
    Private m_strTableName As String = ""
    Private m_strFieldName As String = ""
    Private m_gudStatusId As System.Guid
    Private m_dtStatusChangeDate As Date = #1/1/1900#
    Private m_dtCreationDate As Date = #1/1/1900#
    Private m_gudCreatedById As System.Guid
    Private m_dtModificationDate As Date = #1/1/1900#
    Private m_gudModifyById As System.Guid
    Private m_gudAccountId As System.Guid

    ''' <summary>
    ''' Cache fields filled by the matching functions below and never reset. Changing an id property
    ''' after its object was loaded leaves the old object in place.
    ''' </summary>
    Private m_objRecipientType As RecipientType
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account

    Public Sub New()
        MyBase.New()
        ' MyBase is required here because a plain m_strTableName would assign the private field
        ' above and leave the base table name unset.
        MyBase.m_strTableName = "tblEmailTag"
        m_strPrimaryFieldName = "EmailTagId"
    End Sub


    Public Property EmailTagId() As System.Guid
        Get
            Return m_gudEmailTagId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudEmailTagId = Value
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

    Public Property RecipientTypeId() As System.Guid
        Get
            Return m_gudRecipientTypeId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudRecipientTypeId = Value
        End Set
    End Property

    Public Property TableName() As String
        Get
            Return m_strTableName
        End Get
        Set(ByVal Value As String)
            m_strTableName = Value
        End Set
    End Property

    Public Property FieldName() As String
        Get
            Return m_strFieldName
        End Get
        Set(ByVal Value As String)
            m_strFieldName = Value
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

    Public Property StatusChangeDate() As Date
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(ByVal Value As Date)
            m_dtStatusChangeDate = Value
        End Set
    End Property

    Public Property CreationDate() As Date
        Get
            Return m_dtCreationDate
        End Get
        Set(ByVal Value As Date)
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

    Public Property ModificationDate() As Date
        Get
            Return m_dtModificationDate
        End Get
        Set(ByVal Value As Date)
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
    ''' Looks up by the Guid's string form through RecipientTypes.GetById. A Nothing result is not
    ''' cached, so the lookup runs again on the next call.
    ''' </summary>
    Public Function RecipientType() As RecipientType
        If m_objRecipientType Is Nothing Then
            Dim Recipients As New RecipientTypes
            m_objRecipientType = CType(Recipients.GetById(m_gudRecipientTypeId.ToString), RecipientType)
        End If
        Return m_objRecipientType
    End Function

    ''' <summary>
    ''' Keeps only the first entry returned by Utilities.GetStatus. If the list is empty, the field
    ''' stays Nothing and the query repeats on the next call.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim oStatuss As New System.Collections.ArrayList
            oStatuss = Utilities.GetStatus(m_gudStatusId.ToString(), True, False, "")
            If oStatuss.Count > 0 Then
                m_objStatus = oStatuss.Item(0)
            End If
        End If
        Return m_objStatus
    End Function

    ''' <summary>
    ''' Same lazy pattern for the creating employee, and below for the last modifier, each through a
    ''' new Employees instance.
    ''' </summary>
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim Employees As New Employees
            m_objCreatedBy = CType(Employees.GetById(m_gudCreatedById.ToString), Employee)
        End If
        Return m_objCreatedBy
    End Function

    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim Employees As New Employees
            m_objModifyBy = CType(Employees.GetById(m_gudModifyById.ToString), Employee)
        End If
        Return m_objModifyBy
    End Function

    ''' <summary>
    ''' Loads the owning account once through Accounts.GetById and caches it.
    ''' </summary>
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim Accounts As New Accounts
            m_objAccount = CType(Accounts.GetById(m_gudAccountId.ToString), Account)
        End If
        Return m_objAccount
    End Function

    ''' <summary>
    ''' Routes the base class's key assignment to EmailTagId.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        EmailTagId = PKId
    End Sub

    ''' <summary>
    ''' Returns a new EmailTag. Clone is applied only when bClone is True; otherwise the copy holds
    ''' just the field defaults.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim myCopy = New EmailTag()
        If bClone = True Then
            Clone(myCopy)
        End If
        Return myCopy
    End Function
    Public Overrides Function GetTableLevelClassName() As String
        Return "EmailTags"
    End Function

End Class
