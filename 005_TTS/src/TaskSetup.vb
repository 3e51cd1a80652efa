Imports System

''' <summary>
''' Record class for the task setup table: the constructor names the table and primary field for the
''' inherited BaseRecord, plain properties hold the column values, and the parameterless functions
''' fetch related rows on first use and keep them.
''' </summary>
Public Class TaskSetup
    Inherits BaseRecord
#Region "    Member Variables "
    Private m_gudTaskSetupId As Guid
    Private m_bShowProjectNameInTask As Boolean = False
    Private m_bShowClientNameInTask As Boolean = False
    Private m_gudSortTaskById As Guid
    Private m_gudStatusId As Guid
    ''' <summary>
    ''' The three dates start at 1 Jan 1900. That is the same value the filter methods of TaskSetups
    ''' treat as no date given, so an unset record date never narrows a search built from it.
    ''' </summary>
    Private m_dtStatusChangeDate As DateTime = New DateTime(1900, 1, 1)
    Private m_dtCreationDate As DateTime = New DateTime(1900, 1, 1)
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As DateTime = New DateTime(1900, 1, 1)
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid

#End Region

#Region "    Class Contructor "

    ''' <summary>
    ''' Runs the base constructor, then stores the table name and the primary field name the base
    ''' class reads.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        MyBase.m_strTableName = "tblTaskSetup"
        m_strPrimaryFieldName = "AccountId"
    End Sub

#End Region

#Region "    Class Properties"
    Public Property TaskSetupId() As Guid
        Get
            TaskSetupId = m_gudTaskSetupId
        End Get
        Set
            m_gudTaskSetupId = Value
        End Set
    End Property
    Public Property ShowProjectNameInTask() As Boolean
        Get
            ShowProjectNameInTask = m_bShowProjectNameInTask
        End Get
        Set
            m_bShowProjectNameInTask = Value
        End Set
    End Property
    Public Property ShowClientNameInTask() As Boolean
        Get
            ShowClientNameInTask = m_bShowClientNameInTask
        End Get
        Set
            m_bShowClientNameInTask = Value
        End Set
    End Property
    Public Property SortTaskById() As Guid
        Get
            SortTaskById = m_gudSortTaskById
        End Get
        Set
            m_gudSortTaskById = Value
        End Set
    End Property
    Public Property StatusId() As Guid
        Get
            StatusId = m_gudStatusId
        End Get
        Set
            m_gudStatusId = Value
        End Set
    End Property
    Public Property StatusChangeDate() As DateTime
        Get
            StatusChangeDate = m_dtStatusChangeDate
        End Get
        Set
            m_dtStatusChangeDate = Value
        End Set
    End Property
    Public Property CreationDate() As DateTime
        Get
            CreationDate = m_dtCreationDate
        End Get
        Set
            m_dtCreationDate = Value
        End Set
    End Property
    Public Property CreatedById() As Guid
        Get
            CreatedById = m_gudCreatedById
        End Get
        Set
            m_gudCreatedById = Value
        End Set
    End Property
    Public Property ModificationDate() As DateTime
        Get
            ModificationDate = m_dtModificationDate
        End Get
        Set
            m_dtModificationDate = Value
        End Set
    End Property
    Public Property ModifyById() As Guid
        Get
            ModifyById = m_gudModifyById
        End Get
        Set
            m_gudModifyById = Value
        End Set
    End Property
    Public Property AccountId() As Guid
        Get
            AccountId = m_gudAccountId
        End Get
        Set
            m_gudAccountId = Value
        End Set
    End Property

    ''' <summary>
    ''' Caches for the related objects, each filled by the matching function below on its first
    ''' call. Changing an Id property does not clear its cache, so a related object once loaded
    ''' keeps being returned for the old Id.
    ''' </summary>
    Private m_objSortTaskBy As SortTaskBy
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account

    ''' <summary>
    ''' Looks the row up by the Guid's string form through a fresh SortTaskBys collection. If the
    ''' lookup yields Nothing, the cache stays empty and the next call queries again.
    ''' </summary>
    Public Function SortTaskBy() As SortTaskBy
        If m_objSortTaskBy Is Nothing Then
            Dim tbSortTaskBys As TTS.SortTaskBys = New TTS.SortTaskBys
            m_objSortTaskBy = tbSortTaskBys.GetById(m_gudSortTaskById.ToString)
        End If
        Return m_objSortTaskBy
    End Function
    ''' <summary>
    ''' Takes the first item of the list Utilities.GetStatus returns for this StatusId. With an
    ''' empty list nothing is cached and Nothing is returned, so the next call asks again.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim lstSearchResult As ArrayList = New ArrayList
            lstSearchResult = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If (lstSearchResult.Count > 0) Then
                m_objStatus = lstSearchResult(0)
            End If
        End If
        Return m_objStatus
    End Function
    ''' <summary>
    ''' Same lazy pattern as SortTaskBy, keyed on CreatedById; ModifyBy and Account below repeat it
    ''' for their own Ids.
    ''' </summary>
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim tbEmployees As TTS.Employees = New TTS.Employees
            m_objCreatedBy = tbEmployees.GetById(m_gudCreatedById.ToString)
        End If
        Return m_objCreatedBy
    End Function
    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim tbEmployees As TTS.Employees = New TTS.Employees
            m_objModifyBy = tbEmployees.GetById(m_gudModifyById.ToString)
        End If
        Return m_objModifyBy
    End Function
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim tbAccounts As TTS.Accounts = New TTS.Accounts
            m_objAccount = tbAccounts.GetById(m_gudAccountId.ToString)
        End If
        Return m_objAccount
    End Function

#End Region

#Region " Class Functions"

    ''' <summary>
    ''' Called with the new primary key, which is stored in TaskSetupId.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        Me.TaskSetupId = PKId
    End Sub
    ''' <summary>
    ''' Always builds a new TaskSetup. Only with bClone True is it passed to Clone; otherwise the
    ''' caller gets a record holding the field defaults, not this record's values.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim tbTaskSetup As New TaskSetup
        If bClone = True Then
            Clone(tbTaskSetup)
        End If
        Copy = tbTaskSetup
    End Function
    ''' <summary>
    ''' Returns the name of the collection class, TaskSetups, that pairs with this record.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "TaskSetups"
    End Function
#End Region

End Class
