Imports Encryption
Imports System.Data.SqlClient

''' <summary>
''' Record for tblStatusType with a Guid key and a Name. Status.StatusType() loads one, and the
''' status filters search its Name by substring.
''' </summary>
Public Class StatusType
  Inherits BaseRecord

#Region "Members Variables"
  Private m_gudStatusTypeId As Guid
  Private m_strName As String = ""
#End Region

#Region "Constructor"
  Public Sub New()
    m_strTableName = "tblStatusType"
    m_strPrimaryFieldName = "StatusTypeId"
  End Sub

#End Region

#Region "Properties"
  Property StatusTypeId() As Guid
    Get
      StatusTypeId = m_gudStatusTypeId
    End Get
    Set(ByVal Value As Guid)
      m_gudStatusTypeId = Value
    End Set
  End Property
  Property Name() As String
    Get
      Name = m_strName
    End Get
    Set(ByVal Value As String)
      m_strName = Value
    End Set
  End Property

#End Region

#Region "Base Class Areas"
  Public Overrides Sub SetId(ByVal PKId As Guid)
    StatusTypeId = PKId
  End Sub

  ''' <summary>
  ''' New StatusType, passed to the inherited Clone only when bClone is True.
  ''' </summary>
  Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
    Dim objStatusType As New StatusType
    If bClone Then
      Clone(objStatusType)
    End If
    Return objStatusType
  End Function

  ''' <summary>
  ''' Points to a collection class named StatusTypes, which Status.StatusType() also instantiates to
  ''' look records up by id.
  ''' </summary>
  Public Overrides Function GetTableLevelClassName() As String
    Return "StatusTypes"
  End Function

#End Region

End Class
