' Holds one audit entry for a time-off record: which field changed, its old and new text values,
' when, by whom and for which account, stored in tblTimeOffAudit and keyed by TimeOffAuditId. The
' related ids are plain Guid properties. The Employee and Account objects behind UpdateById and
' AccountId are fetched on first request and then cached in private fields. SetId, Copy and
' GetTableLevelClassName fit the record into the shared BaseRecord handling.
Imports TTS
Imports TTSL.BaseTypes.DB.QueryManager
Imports CALLANIX.DB.QueryManager
Namespace Global.TTS

    Public Class TimeOffAudit
        Inherits BaseRecord
#Region " Private and Public Members"
        Private m_gudTimeOffAuditId As Guid
        Private m_gudTimeOffId As Guid
        ''' <summary>
        ''' Starts at 1 Jan 1900 rather than the Date default of year 1 until a real update time is
        ''' assigned.
        ''' </summary>
        Private m_dtUpdateDate As Date = #1/1/1900#
        Private m_strFieldName As String = ""
        ''' <summary>
        ''' Old and new values are stored as text, whatever the type of the audited field.
        ''' </summary>
        Private m_strOldValue As String = ""
        Private m_strNewValue As String = ""
        Private m_gudUpdateById As Guid
        Private m_gudAccountId As Guid

        ''' <summary>
        ''' These two caches serve UpdateBy() and Account(); Nothing means not loaded yet.
        ''' </summary>
        Private m_objUpdateBy As Employee
        Private m_objAccount As Account

        Public Property TimeOffAuditId() As Guid
            Get
                Return m_gudTimeOffAuditId
            End Get
            Set(value As Guid)
                m_gudTimeOffAuditId = value
            End Set
        End Property
        Public Property TimeOffId() As Guid
            Get
                Return m_gudTimeOffId
            End Get
            Set(value As Guid)
                m_gudTimeOffId = value
            End Set
        End Property
        Public Property UpdateDate() As Date
            Get
                Return m_dtUpdateDate
            End Get
            Set(value As Date)
                m_dtUpdateDate = value
            End Set
        End Property
        Public Property FieldName() As String
            Get
                Return m_strFieldName
            End Get
            Set(value As String)
                m_strFieldName = value
            End Set
        End Property
        Public Property OldValue() As String
            Get
                Return m_strOldValue
            End Get
            Set(value As String)
                m_strOldValue = value
            End Set
        End Property
        Public Property NewValue() As String
            Get
                Return m_strNewValue
            End Get
            Set(value As String)
                m_strNewValue = value
            End Set
        End Property
        Public Property UpdateById() As Guid
            Get
                Return m_gudUpdateById
            End Get
            Set(value As Guid)
                m_gudUpdateById = value
            End Set
        End Property
        Public Property AccountId() As Guid
            Get
                Return m_gudAccountId
            End Get
            Set(value As Guid)
                m_gudAccountId = value
            End Set
        End Property
        ''' <summary>
        ''' Loads the employee once through Employees.GetById, passing the id as text, and then
        ''' returns the cached object. Changing UpdateById after the first call does not reload it.
        ''' If GetById gives Nothing, the lookup runs again on the next call.
        ''' </summary>
        Public Function UpdateBy() As Employee
            If m_objUpdateBy Is Nothing Then
                Dim objects As New Employees
                m_objUpdateBy = objects.GetById(m_gudUpdateById.ToString)
            End If
            Return m_objUpdateBy
        End Function
        ''' <summary>
        ''' Uses the same lazy, cached lookup as UpdateBy, through Accounts.GetById with AccountId.
        ''' </summary>
        Public Function Account() As Account
            If m_objAccount Is Nothing Then
                Dim objects As New Accounts
                m_objAccount = objects.GetById(m_gudAccountId.ToString)
            End If
            Return m_objAccount
        End Function

        ''' <summary>
        ''' Puts the generic key value into TimeOffAuditId, the column named as the key in the
        ''' constructor.
        ''' </summary>
        Public Overrides Sub SetId(PKId As Guid)
            TimeOffAuditId = PKId
        End Sub
#End Region


#Region " Methods "

        ''' <summary>
        ''' Sets the table and key-column names that the base record uses for its SQL.
        ''' </summary>
        Public Sub New()

            m_strTableName = "tblTimeOffAudit"  'SET the table name
            m_strPrimaryFieldName = "TimeOffAuditId"
        End Sub

        ''' <summary>
        ''' Returns a new TimeOffAudit, and Clone receives it only when bClone is True. The cached
        ''' Employee and Account fields start empty on the copy, so they load again when first
        ''' requested.
        ''' </summary>
        Public Overrides Function Copy(Optional bClone As Boolean = False) As Object
            Dim cp As New TimeOffAudit
            If (bClone) Then
                Clone(cp)
            End If
            Return cp
        End Function

        ''' <summary>
        ''' Names the collection class paired with this record.
        ''' </summary>
        Public Overrides Function GetTableLevelClassName() As String
            Return "TimeOffAudits"
        End Function


#End Region

    End Class

End Namespace
