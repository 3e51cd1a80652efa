Imports System.Data.SqlClient
Imports System
Imports System.Xml.XPath
Imports System.Collections


''' <summary>
''' Holds one row of tblHolidayType as fields with properties, and loads the rows its Guid columns
''' point to only when asked. The constructor supplies the table and key names that BaseRecord works
''' from, and SetId, Copy and GetTableLevelClassName fill in the base class's overridable members.
''' </summary>
Public Class HolidayType
    Inherits BaseRecord

    ' member variables
    Private m_gudHolidayTypeId, m_gudStatusId, m_gudCreatedById, m_gudModifyById, m_gudAccountId As Guid
    Private m_strName As String = ""
    ''' <summary>
    ''' #1/1/1900# marks an unset date; the search methods in Holidays treat the same value as no
    ''' filter.
    ''' </summary>
    Private m_dtStatusChangeDate As DateTime = #1/1/1900#
    Private m_dtCreationDate As DateTime = #1/1/1900#
    Private m_dtModificationDate As DateTime = #1/1/1900#
    ' declare referenced objects
    Private m_objStatus As Status
    ''' <summary>
    ''' m_objStatus and the three fields here are caches: each is loaded by its function on first
    ''' use and then kept, so changing the matching Id property afterwards does not reload the
    ''' referenced object.
    ''' </summary>
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account
    ' constructor
    Public Sub New()
        ' define table name
        MyBase.New()
        ' These assignments run after MyBase.New, so these names replace anything the base
        ' constructor set.
        Me.m_strTableName = "tblHolidayType"
        Me.m_strPrimaryFieldName = "HolidayTypeId"
    End Sub

    Public Property HolidayTypeId() As Guid
        Get
            Return (m_gudHolidayTypeId)
        End Get
        Set(ByVal Value As Guid)
            m_gudHolidayTypeId = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return (m_strName)
        End Get
        Set(ByVal Value As String)
            m_strName = Value
        End Set
    End Property

    Public Property StatusId() As Guid
        Get
            Return (m_gudStatusId)
        End Get
        Set(ByVal Value As Guid)
            m_gudStatusId = Value
        End Set
    End Property

    Public Property StatusChangeDate() As DateTime
        Get
            Return (m_dtStatusChangeDate)
        End Get
        Set(ByVal Value As DateTime)
            m_dtStatusChangeDate = Value
        End Set
    End Property

    Public Property CreationDate() As DateTime
        Get
            Return (m_dtCreationDate)
        End Get
        Set(ByVal Value As DateTime)
            m_dtCreationDate = Value
        End Set
    End Property

    Public Property CreatedById() As Guid
        Get
            Return (m_gudCreatedById)
        End Get
        Set(ByVal Value As Guid)
            m_gudCreatedById = Value
        End Set
    End Property

    Public Property ModificationDate() As DateTime
        Get
            Return (m_dtModificationDate)
        End Get
        Set(ByVal Value As DateTime)
            m_dtModificationDate = Value
        End Set
    End Property

    Public Property ModifyById() As Guid
        Get
            Return (m_gudModifyById)
        End Get
        Set(ByVal Value As Guid)
            m_gudModifyById = Value
        End Set
    End Property

    Public Property AccountId() As Guid
        Get
            Return (m_gudAccountId)
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountId = Value
        End Set
    End Property
    ' declare referenced object functions

    Public Function Status() As Status
        ' Queries only when nothing is cached; if GetStatus finds no row, m_objStatus stays
        ' Nothing, so every later call queries again and returns Nothing.
        If m_objStatus Is Nothing Then
            Dim alStatus As New ArrayList
            alStatus = TTS.Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If alStatus.Count > 0 Then
                ' When GetStatus returns several entries, only the first is used.
                m_objStatus = CType(alStatus(0), Status)
            End If
        End If
        Return (m_objStatus)
    End Function

    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objCreatedBys As New Employees
            ' Whatever GetById returns is cached; a Nothing result leaves the field empty, so the
            ' lookup repeats on the next call. The same holds for ModifyBy and Account below.
            m_objCreatedBy = objCreatedBys.GetById(m_gudCreatedById.ToString)
        End If
        Return (m_objCreatedBy)
    End Function

    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objModifys As New Employees
            m_objModifyBy = objModifys.GetById(m_gudModifyById.ToString)
        End If
        Return (m_objModifyBy)
    End Function

    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
        End If
        Return (m_objAccount)
    End Function

    Public Overrides Sub SetId(ByVal PKId As Guid)

        ' Routes the base class's key assignment through the HolidayTypeId property.
        Me.HolidayTypeId = PKId

    End Sub

    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object

        ' A fresh instance is always returned. Without bClone it holds only the default field
        ' values; with bClone it is first passed to Clone.
        Dim ResultHolidayType = New HolidayType

        If bClone Then
            Clone(ResultHolidayType)
        End If

        Return ResultHolidayType

    End Function


    Public Overrides Function GetTableLevelClassName() As String

        Return "HolidayTypes"

    End Function

End Class
