' Holds one row of tblEmailNotificationTemplate as Guid, string and date fields exposed through
' properties. It also has functions that turn the Guid foreign keys into related objects on
' demand. The constructor fixes the table and key names the inherited record code works with, and
' SetId, Copy and GetTableLevelClassName are the overrides it calls. Each related-object function
' looks its target up through a collection class or Utilities on its first call and keeps the
' result in a private field. Setting an Id property afterwards therefore does not change what that
' function returns.
Imports System.Data.SqlClient
'-------------------------------------------------------------------------------
Public Class EmailNotificationTemplate : Inherits BaseRecord

    Private m_gudEmailNotificationId As Guid
    Private m_strSubject As String = ""
    Private m_strBody As String = ""
    Private m_gudRecipientTypeId As Guid
    Private m_gudRecipientId As Guid
    Private m_strDescription As String = ""
    Private m_gudStatusId As Guid
    ''' <summary>
    ''' Date fields start at a fixed default rather than DateTime.MinValue, so an unset date reads
    ''' as that value.
    ''' </summary>
    Private m_dtStatusChangeDate As DateTime = New DateTime(1899, 12, 30)
    Private m_dtCreationDate As DateTime = New DateTime(1899, 12, 30)
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As DateTime = New DateTime(1899, 12, 30)
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid

    ''' <summary>
    ''' Cache fields for the related objects. Each stays Nothing until its function first loads it,
    ''' and nothing in this class clears it again.
    ''' </summary>
    Private m_objEmailNotification As EmailNotification
    Private m_objRecipientType As RecipientType
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account

    Public Sub New()
        MyBase.New()
        ' The key field is EmailNotificationId, the same value SetId writes, so the record is
        ' identified by that Guid.
        m_strTableName = "tblEmailNotificationTemplate"
        m_strPrimaryFieldName = "EmailNotificationId"
    End Sub

    Public Property EmailNotificationId As Guid
        Get
            Return m_gudEmailNotificationId
        End Get
        Set(value As Guid)
            m_gudEmailNotificationId = value
        End Set
    End Property
    Public Property Subject As String
        Get
            Return m_strSubject
        End Get
        Set(value As String)
            m_strSubject = value
        End Set
    End Property
    Public Property Body As String
        Get
            Return m_strBody
        End Get
        Set(value As String)
            m_strBody = value
        End Set
    End Property
    Public Property RecipientTypeId As Guid
        Get
            Return m_gudRecipientTypeId
        End Get
        Set(value As Guid)
            m_gudRecipientTypeId = value
        End Set
    End Property
    Public Property RecipientId As Guid
        Get
            Return m_gudRecipientId
        End Get
        Set(value As Guid)
            m_gudRecipientId = value
        End Set
    End Property
    Public Property Description As String
        Get
            Return m_strDescription
        End Get
        Set(value As String)
            m_strDescription = value
        End Set
    End Property
    Public Property StatusId As Guid
        Get
            Return m_gudStatusId
        End Get
        Set(value As Guid)
            m_gudStatusId = value
        End Set
    End Property
    Public Property StatusChangeDate As DateTime
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(value As DateTime)
            m_dtStatusChangeDate = value
        End Set
    End Property
    Public Property CreationDate As DateTime
        Get
            Return m_dtCreationDate
        End Get
        Set(value As DateTime)
            m_dtCreationDate = value
        End Set
    End Property
    Public Property CreatedById As Guid
        Get
            Return m_gudCreatedById
        End Get
        Set(value As Guid)
            m_gudCreatedById = value
        End Set
    End Property
    Public Property ModificationDate As DateTime
        Get
            Return m_dtModificationDate
        End Get
        Set(value As DateTime)
            m_dtModificationDate = value
        End Set
    End Property
    Public Property ModifyById As Guid
        Get
            Return m_gudModifyById
        End Get
        Set(value As Guid)
            m_gudModifyById = value
        End Set
    End Property
    Public Property AccountId As Guid
        Get
            Return m_gudAccountId
        End Get
        Set(value As Guid)
            m_gudAccountId = value
        End Set
    End Property

    ''' <summary>
    ''' Looks the notification up by EmailNotificationId only on the first call. Later calls return
    ''' the cached object even if EmailNotificationId has changed since.
    ''' </summary>
    Public Function EmailNotification() As EmailNotification
        If m_objEmailNotification Is Nothing Then
            Dim objEmailNotifications As New EmailNotifications
            m_objEmailNotification = CType(objEmailNotifications.GetById(m_gudEmailNotificationId.ToString), EmailNotification)
        End If
        Return m_objEmailNotification
    End Function
    Public Function RecipientType() As RecipientType
        If m_objRecipientType Is Nothing Then
            Dim objRecipientTypes As New RecipientTypes
            m_objRecipientType = CType(objRecipientTypes.GetById(m_gudRecipientTypeId.ToString), RecipientType)
        End If
        Return m_objRecipientType
    End Function
    ''' <summary>
    ''' Status comes from Utilities.GetStatus rather than from a collection class, and only the
    ''' first entry of the returned list is kept.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim arrStatus As New ArrayList
            arrStatus = Utilities.GetStatus(m_gudStatusId.ToString(), True, False, "")
            ' If the list is empty, the cache stays Nothing, so the lookup runs again on each call
            ' until a status is found.
            If arrStatus.Count > 0 Then
                m_objStatus = CType(arrStatus(0), Status)
            End If
        End If
        Return m_objStatus
    End Function
    ''' <summary>
    ''' CreatedBy and ModifyBy keep separate caches, so each loads its own Employee even when both
    ''' Ids are equal.
    ''' </summary>
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objCreatedBy = CType(objEmployees.GetById(m_gudCreatedById.ToString), Employee)
        End If
        Return m_objCreatedBy
    End Function
    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objModifyBy = CType(objEmployees.GetById(m_gudModifyById.ToString), Employee)
        End If
        Return m_objModifyBy
    End Function
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            m_objAccount = CType(objAccounts.GetById(m_gudAccountId.ToString), Account)
        End If
        Return m_objAccount
    End Function

    ''' <summary>
    ''' Lets the inherited code assign a new key. It is stored in EmailNotificationId, the primary
    ''' field named in the constructor.
    ''' </summary>
    Public Overrides Sub SetId(PKId As System.Guid)
        EmailNotificationId = PKId
    End Sub
    ''' <summary>
    ''' Always returns a new EmailNotificationTemplate. It is passed to the inherited Clone only
    ''' when bClone is True; otherwise it keeps its default field values.
    ''' </summary>
    Public Overrides Function Copy(Optional bClone As Boolean = False) As Object
        Dim objEmailNotificationTemplate As New EmailNotificationTemplate
        If bClone Then Clone(objEmailNotificationTemplate)
        Return objEmailNotificationTemplate
    End Function
    ''' <summary>
    ''' Returns the name of the plural collection class paired with this record type.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "EmailNotificationTemplates"
    End Function

End Class
