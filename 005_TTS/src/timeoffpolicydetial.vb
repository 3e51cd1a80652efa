Imports TTS
Imports System
Namespace Global.TTS
    ''' <summary>
    ''' A row of tblTimeOffPolicyDetial. It is linked to a parent policy and a time-off type,
    ''' carries hour settings, and loads each referenced record on demand.
    ''' </summary>
    Public Class TimeOffPolicyDetial
        Inherits BaseRecord

        Private m_gudTimeOffPolicyDetialId As Guid
        ''' <summary>
        ''' Foreign key to the parent policy, resolved by TimeOffPolicy() below.
        ''' </summary>
        Private m_gudTimeOffPolicyId As Guid
        Private m_gudTimeOffTypeId As Guid
        ''' <summary>
        ''' Like the other dates here, it defaults to 1/1/1900 until a value is set.
        ''' </summary>
        Private m_dtEffectiveDate As DateTime = #1/1/1900#
        ''' <summary>
        ''' The hour values are whole Integers starting at 0, so fractional hours cannot be held in
        ''' these fields.
        ''' </summary>
        Private m_intInitialSetToHours As Integer = 0
        Private m_intEarnHours As Integer = 0
        ''' <summary>
        ''' EarnPeriodId and ResetAtId are resolved into records by EarnPeriod() and ResetAt()
        ''' below.
        ''' </summary>
        Private m_gudEarnPeriodId As Guid
        Private m_gudResetAtId As Guid
        Private m_intResetHours As Integer = 0
        Private m_intMaximumAvailableHour As Integer = 0
        Private m_gudStatusId As Guid
        Private m_dtStatusChangeDate As DateTime = #1/1/1900#
        Private m_dtCreationDate As DateTime = #1/1/1900#
        Private m_gudCreatedById As Guid
        Private m_dtModificationDate As DateTime = #1/1/1900#
        Private m_gudModifyById As Guid
        Private m_gudAccountId As Guid

        ''' <summary>
        ''' One cache per lookup function. Each is filled only when its lookup first returns a
        ''' record.
        ''' </summary>
        Dim m_objTimeOffPolicy As TimeOffPolicy
        Dim m_objTimeOffType As TimeOffType
        Dim m_objEarnPeriod As EarnPeriod
        Dim m_objResetAt As ResetAt

        Dim m_objStatus As Status
        Dim m_objCreatedBy As Employee
        Dim m_objModifyBy As Employee
        Dim m_objAccount As Account

        ''' <summary>
        ''' The base constructor runs first, then the table and key names are set. The base can then
        ''' target tblTimeOffPolicyDetial by TimeOffPolicyDetialId.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            MyBase.m_strTableName = "tblTimeOffPolicyDetial"
            MyBase.m_strPrimaryFieldName = "TimeOffPolicyDetialId"
        End Sub

        Public Property TimeOffPolicyDetialId() As Guid
            Get
                TimeOffPolicyDetialId = m_gudTimeOffPolicyDetialId
            End Get
            Set(ByVal Value As Guid)
                m_gudTimeOffPolicyDetialId = Value
            End Set
        End Property

        Public Property TimeOffPolicyId() As Guid
            Get
                TimeOffPolicyId = m_gudTimeOffPolicyId
            End Get
            Set(ByVal Value As Guid)
                m_gudTimeOffPolicyId = Value
            End Set
        End Property

        Public Property TimeOffTypeId() As Guid
            Get
                TimeOffTypeId = m_gudTimeOffTypeId
            End Get
            Set(ByVal Value As Guid)
                m_gudTimeOffTypeId = Value
            End Set
        End Property

        Public Property EffectiveDate() As DateTime
            Get
                EffectiveDate = m_dtEffectiveDate
            End Get
            Set(ByVal Value As DateTime)
                m_dtEffectiveDate = Value
            End Set
        End Property

        Public Property InitialSetToHours() As Integer
            Get
                InitialSetToHours = m_intInitialSetToHours
            End Get
            Set(ByVal Value As Integer)
                m_intInitialSetToHours = Value
            End Set
        End Property

        Public Property EarnHours() As Integer
            Get
                EarnHours = m_intEarnHours
            End Get
            Set(ByVal Value As Integer)
                m_intEarnHours = Value
            End Set
        End Property

        Public Property EarnPeriodId() As Guid
            Get
                EarnPeriodId = m_gudEarnPeriodId
            End Get
            Set(ByVal Value As Guid)
                m_gudEarnPeriodId = Value
            End Set
        End Property

        Public Property ResetAtId() As Guid
            Get
                ResetAtId = m_gudResetAtId
            End Get
            Set(ByVal Value As Guid)
                m_gudResetAtId = Value
            End Set
        End Property

        Public Property ResetHours() As Integer
            Get
                ResetHours = m_intResetHours
            End Get
            Set(ByVal Value As Integer)
                m_intResetHours = Value
            End Set
        End Property

        Public Property MaximumAvailableHour() As Integer
            Get
                MaximumAvailableHour = m_intMaximumAvailableHour
            End Get
            Set(ByVal Value As Integer)
                m_intMaximumAvailableHour = Value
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

        Public Property StatusChangeDate() As DateTime
            Get
                StatusChangeDate = m_dtStatusChangeDate
            End Get
            Set(ByVal Value As DateTime)
                m_dtStatusChangeDate = Value
            End Set
        End Property

        Public Property CreationDate() As DateTime
            Get
                CreationDate = m_dtCreationDate
            End Get
            Set(ByVal Value As DateTime)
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

        Public Property ModificationDate() As DateTime
            Get
                ModificationDate = m_dtModificationDate
            End Get
            Set(ByVal Value As DateTime)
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
        ''' Loads the parent policy once through TimeOffPolicys.GetById. A Nothing result is not
        ''' kept, so the next call tries again. A found policy is kept even if TimeOffPolicyId is
        ''' later changed.
        ''' </summary>
        Public Function TimeOffPolicy() As TimeOffPolicy
            If m_objTimeOffPolicy Is Nothing Then
                Dim objTimeOffPolicys As New TimeOffPolicys()
                m_objTimeOffPolicy = objTimeOffPolicys.GetById(m_gudTimeOffPolicyId.ToString)
            End If
            Return m_objTimeOffPolicy
        End Function

        ''' <summary>
        ''' Same pattern for the time-off type, keyed on TimeOffTypeId.
        ''' </summary>
        Public Function TimeOffType() As TimeOffType
            If m_objTimeOffType Is Nothing Then
                Dim objTimeOffTypes As New TimeOffTypes()
                m_objTimeOffType = objTimeOffTypes.GetById(m_gudTimeOffTypeId.ToString)
            End If
            Return m_objTimeOffType
        End Function

        ''' <summary>
        ''' Same pattern, keyed on EarnPeriodId and resolved through EarnPeriods.
        ''' </summary>
        Public Function EarnPeriod() As EarnPeriod
            If m_objEarnPeriod Is Nothing Then
                Dim objEarnPeriods As New EarnPeriods()
                m_objEarnPeriod = objEarnPeriods.GetById(m_gudEarnPeriodId.ToString)
            End If
            Return m_objEarnPeriod
        End Function

        ''' <summary>
        ''' Same pattern, keyed on ResetAtId and resolved through ResetAts.
        ''' </summary>
        Public Function ResetAt() As ResetAt
            If m_objResetAt Is Nothing Then
                Dim objResetAts As New ResetAts()
                m_objResetAt = objResetAts.GetById(m_gudResetAtId.ToString)
            End If
            Return m_objResetAt
        End Function

        ''' <summary>
        ''' Asks Utilities.GetStatus for the status matching StatusId and keeps the first entry. An
        ''' empty list leaves the cache Nothing, so later calls query again.
        ''' </summary>
        Public Function Status() As Status
            If m_objStatus Is Nothing Then
                Dim arrStatus As New ArrayList
                arrStatus = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
                If arrStatus.Count > 0 Then m_objStatus = arrStatus(0)
            End If
            Return m_objStatus
        End Function

        ''' <summary>
        ''' Loaded once through Employees.GetById. The cached employee is returned even after
        ''' CreatedById changes.
        ''' </summary>
        Public Function CreatedBy() As Employee
            If m_objCreatedBy Is Nothing Then
                Dim objEmployees As New Employees()
                m_objCreatedBy = objEmployees.GetById(m_gudCreatedById.ToString)
            End If
            Return m_objCreatedBy
        End Function

        ''' <summary>
        ''' Same caching as CreatedBy, keyed on ModifyById.
        ''' </summary>
        Public Function ModifyBy() As Employee
            If m_objModifyBy Is Nothing Then
                Dim objEmployees As New Employees()
                m_objModifyBy = objEmployees.GetById(m_gudModifyById.ToString)
            End If
            Return m_objModifyBy
        End Function

        ''' <summary>
        ''' Same caching, keyed on AccountId and resolved through Accounts.
        ''' </summary>
        Public Function Account() As Account
            If m_objAccount Is Nothing Then
                Dim objAccounts As New Accounts()
                m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
            End If
            Return m_objAccount
        End Function

        ''' <summary>
        ''' Lets base-class code assign a new primary key through TimeOffPolicyDetialId.
        ''' </summary>
        Public Overrides Sub SetId(ByVal PKId As System.Guid)
            TimeOffPolicyDetialId = PKId
        End Sub

        ''' <summary>
        ''' Always returns a new TimeOffPolicyDetial. Only when bClone is set is it passed to Clone;
        ''' otherwise it has only the constructor defaults.
        ''' </summary>
        Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
            Dim objTimeOffPolicyDetial As New TimeOffPolicyDetial()

            If bClone Then
                Clone(objTimeOffPolicyDetial)
            End If

            Return objTimeOffPolicyDetial
        End Function

        ''' <summary>
        ''' Names the matching collection class for this record type.
        ''' </summary>
        Public Overrides Function GetTableLevelClassName() As String
            Return "TimeOffPolicyDetials"
        End Function

    End Class
End Namespace
