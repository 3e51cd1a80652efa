Option Strict Off
Option Explicit On

Imports System.String

Public Class ProjectTeam
    Inherits BaseRecord 'ProjectTeam Base class Inherits from BaseRecord
    '-- Stores that holds the data specific to ProjectTeam in RAM
    Private m_gudProjectTeamId As Guid
    Private m_gudProjectId As Guid
    Private m_gudEmployeeId As Guid
    Private m_gudStatusId As Guid
    Private m_dtStatusChangeDate As Date = #1/1/1900#
    Private m_dtCreationDate As Date = #1/1/1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As Date = #1/1/1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid

    '-- A reference to a Project object.
    Private m_objProject As Project
    '-- A reference to a Employee object.
    Private m_objEmployee As Employee
    '-- A reference to a Status object.
    Private m_objStatus As Status
    '-- A reference to a Employee object.
    Private m_objCreatedBy As Employee
    '-- A reference to a Employee object.
    Private m_objModifyBy As Employee
    '-- A reference to a Account object.
    Private m_objAccount As Account

    '-- Setting the Table Name and Primary Field Name of the corresponding Database table.
    Public Sub New()
        m_strTableName = "tblProjectTeam"
        m_strPrimaryFieldName = "ProjectTeamId"

    End Sub


    '-- Implementation of all the Public Properties related to ProjectTeam.
    Public Property ProjectTeamId() As Guid
        Get
            Return m_gudProjectTeamId
        End Get
        Set(ByVal Value As Guid)
            m_gudProjectTeamId = Value
        End Set
    End Property

    '-- All the Public Properties related to ProjectTeam field in the database
    Public Property ProjectId() As Guid
        Get
            Return m_gudProjectId
        End Get
        Set(ByVal Value As Guid)
            m_gudProjectId = Value
        End Set
    End Property

    '-- All the Public Properties related to ProjectTeam field in the database
    Public Property EmployeeId() As Guid
        Get
            Return m_gudEmployeeId
        End Get
        Set(ByVal Value As Guid)
            m_gudEmployeeId = Value
        End Set
    End Property

    '-- All the Public Properties related to ProjectTeam field in the database
    Public Property StatusId() As Guid
        Get
            Return m_gudStatusId
        End Get
        Set(ByVal Value As Guid)
            m_gudStatusId = Value
        End Set
    End Property

    '-- All the Public Properties related to ProjectTeam field in the database
    Public Property StatusChangeDate() As Date
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(ByVal Value As Date)
            m_dtStatusChangeDate = Value
        End Set
    End Property

    '-- All the Public Properties related to ProjectTeam field in the database
    Public Property CreationDate() As Date
        Get
            Return m_dtCreationDate
        End Get
        Set(ByVal Value As Date)
            m_dtCreationDate = Value
        End Set
    End Property

    '-- All the Public Properties related to ProjectTeam field in the database
    Public Property CreatedById() As Guid
        Get
            Return m_gudCreatedById
        End Get
        Set(ByVal Value As Guid)
            m_gudCreatedById = Value
        End Set
    End Property

    '-- All the Public Properties related to ProjectTeam field in the database
    Public Property ModificationDate() As Date
        Get
            Return m_dtModificationDate
        End Get
        Set(ByVal Value As Date)
            m_dtModificationDate = Value
        End Set
    End Property

    '-- All the Public Properties related to ProjectTeam field in the database
    Public Property ModifyById() As Guid
        Get
            Return m_gudModifyById
        End Get
        Set(ByVal Value As Guid)
            m_gudModifyById = Value
        End Set
    End Property

    '-- All the Public Properties related to ProjectTeam field in the database
    Public Property AccountId() As Guid
        Get
            Return m_gudAccountId
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountId = Value
        End Set
    End Property


    '-- Implementation of Project object.
    Public Function Project() As Project
        If m_objProject Is Nothing Then
            Dim objProjectTmp As New Projects
            m_objProject = objProjectTmp.GetById(m_gudProjectId.ToString)
        End If
        Return m_objProject
    End Function
    '-- Implementation of Employee object.
    Public Function Employee() As Employee
        If m_objEmployee Is Nothing Then
            Dim objEmployees As New Employees
            m_objEmployee = objEmployees.GetById(m_gudEmployeeId.ToString)
        End If
        Return m_objEmployee
    End Function
    '-- Implementation of Status object.
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim objStatuss As New ArrayList
            objStatuss = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If objStatuss.Count > 0 Then
                m_objStatus = objStatuss(0)
            End If
        End If
        Return m_objStatus
    End Function
    '-- Implementation of Employee object.
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objCreatedBy = objEmployees.GetById(m_gudCreatedById.ToString)
        End If
        Return m_objCreatedBy
    End Function
    '-- Implementation of Employee object.
    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objModifyBy = objEmployees.GetById(m_gudModifyById.ToString)
        End If
        Return m_objModifyBy
    End Function
    '-- Implementation of Account object.
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
        End If
        Return m_objAccount
    End Function


    '-- Function to set the Primary Key value. This can be overridden in the child class.
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        ProjectTeamId = PKId
    End Sub

    '-- Function to create a new instance of ProjectTeam object, copies all attribute values and returns the newly created object.
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objProjectTeamNew As New ProjectTeam
        If bClone Then
            Clone(objProjectTeamNew)
        End If
        Return objProjectTeamNew
    End Function

    '-- String representing the Table Object Name.
    Public Overrides Function GetTableLevelClassName() As String
        Return "ProjectTeams"
    End Function


End Class
