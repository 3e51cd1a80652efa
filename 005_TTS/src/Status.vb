Imports Encryption
Imports System.Data.SqlClient

''' <summary>
''' Besides id and name, statuses can be filtered by type id, by a substring of their type's name
''' and by exact ruName. Fixed values can also be excluded.
''' </summary>
Public Class Statuss
  Inherits BaseTable

  Sub New()
    MyBase.New(New Status)
  End Sub

  ''' <summary>
  ''' bWithOutDelete and bWithOutApplicationStatus default to True, so both fixed exclusions below
  ''' apply unless a caller passes False. strruName comes last in the argument list, after strJoin.
  ''' </summary>
  Public Function GetStatusDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudStatusId As String = "", Optional ByVal strName As String = "", _
                                     Optional ByVal gudStatusTypeId As String = "", Optional ByVal strStatusType As String = "", Optional ByVal bWithOutApplicationStatus As Boolean = True, _
                                         Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing, Optional ByVal strruName As String = "") As DataTable

    Dim strSQL As String = " SELECT "
    Dim strTableName As String = objBaseRecordObject.GetTableName

    Dim strWhere As String = ""


    If strfield Is Nothing Then
      strSQL += " * FROM " + objBaseRecordObject.GetTableName
    Else
      Dim intCount As Integer = 0
      For Each f As String In strfield
        If intCount = strfield.Count - 1 Then
          strSQL += f + " FROM " + objBaseRecordObject.GetTableName
        Else
          strSQL += f + ", "
        End If
        intCount += 1
      Next
    End If

    If Not strJoin Is Nothing Then
      For Each str As String In strJoin
        strSQL += " " + str
      Next
    End If


    If gudStatusId.Length > 0 Then
      strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".StatusId = '" + Replace(gudStatusId, "'", "''") + "'"
    End If

    If strName.Length > 0 Then
      strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".Name like '%" + Replace(strName, "'", "''") + "%'"
    End If

    If gudStatusTypeId.Length > 0 Then
      strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".StatusTypeId = '" + Replace(gudStatusTypeId, "'", "''") + "'"
    End If

    ' ruName is matched exactly rather than with LIKE. The N prefix makes the literal a Unicode
    ' string, so non-ASCII text compares as entered.
    If strruName.Length > 0 Then
      strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ruName = N'" + Replace(strruName, "'", "''") + "'"
    End If

    If strStatusType.Length > 0 Then
      ' Matches statuses whose type's Name in tblStatusType contains strStatusType. If several
      ' types match, the statuses of all of them are included.
      strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".StatusTypeId in (Select StatusTypeId from tblStatusType where Name like '%" + Replace(strStatusType, "'", "''") + "%')"
    End If

    ' When True, the row with this one fixed StatusId is left out. The joiner is added on its own
    ' line first, so this works whether or not earlier conditions exist.
    If bWithOutDelete Then
      strWhere += IIf(strWhere = "", "", " and ")
      strWhere += " " + strTableName + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
    End If

    ' When True, every status whose StatusTypeId equals this fixed value is left out.
    If bWithOutApplicationStatus Then
      strWhere += IIf(strWhere = "", "", " and ")
      strWhere += " " + strTableName + ".StatusTypeId <> '455d1e86-f6cc-4b73-a199-52c236abcdbb'"
    End If

    ' With strName "Open" and the defaults, the text becomes " where T.Name like '%Open%' and
    ' T.StatusId <> '…' and T.StatusTypeId <> '…'", where T is the table name.
    strSQL += IIf(strWhere = "", "", " where") + strWhere

    strSQL += " ORDER BY " + strTableName + ".Name "

    Return GetDataSet(strSQL).Tables(0)

  End Function

  ''' <summary>
  ''' Applies the same filters as GetStatusDataTable, except that no StatusTypeId exclusion is added
  ''' here. The fixed StatusId is still left out by default. Returns the ArrayList from Search.
  ''' </summary>
  Public Function GetStatuss(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudStatusId As String = "", Optional ByVal strName As String = "", Optional ByVal gudStatusTypeId As String = "", Optional ByVal strStatusType As String = "", Optional ByVal strruName As String = "") As ArrayList
    Dim strSQL As String = " SELECT * FROM " + objBaseRecordObject.GetTableName
    Dim strTableName As String = objBaseRecordObject.GetTableName

    Dim strWhere As String = ""

    If gudStatusId.Length > 0 Then
      strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".StatusId = '" + Replace(gudStatusId, "'", "''") + "'"
    End If

    If strName.Length > 0 Then
      strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".Name like '%" + Replace(strName, "'", "''") + "%'"
    End If

    If gudStatusTypeId.Length > 0 Then
      strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".StatusTypeId = '" + Replace(gudStatusTypeId, "'", "''") + "'"
    End If
    If strruName.Length > 0 Then
      strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ruName = N'" + Replace(strruName, "'", "''") + "'"
    End If
    If strStatusType.Length > 0 Then
      strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".StatusTypeId in (Select StatusTypeId from tblStatusType where Name like '%" + Replace(strStatusType, "'", "''") + "%')"
    End If

    If bWithOutDelete Then
      strWhere += IIf(strWhere = "", "", " and ")
      strWhere += " " + strTableName + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
    End If

    strSQL += IIf(strWhere = "", "", " where") + strWhere

    strSQL += " ORDER BY " + strTableName + ".Name "

    Return Search(strSQL)
  End Function

  ''' <summary>
  ''' Deletes one row by its primary key and returns ExecuteSQL's result.
  ''' </summary>
  Public Function DeleteStatus(ByVal strId As String) As Boolean
    Dim strSQL As String
    strSQL = " Delete from " + objBaseRecordObject.GetTableName + " where " + objBaseRecordObject.GetPrimaryFieldName + " = '" + Replace(strId, "'", "''") + "'"
    Return ExecuteSQL(strSQL)
  End Function
End Class

''' <summary>
''' One row of tblStatus, holding its key, Name, ruName and the StatusTypeId that links it to a
''' StatusType row.
''' </summary>
Public Class Status
  Inherits BaseRecord

#Region "Members Variables"
  Private m_gudStatusId As Guid
  Private m_strName As String = ""
  Private m_gudStatusTypeId As Guid
  Private m_str_ruName As String = ""

  ''' <summary>
  ''' Cache, filled on the first call to StatusType().
  ''' </summary>
  Private m_objStatusType As StatusType
#End Region

#Region "Constructor"
  Public Sub New()
    m_strTableName = "tblStatus"
    m_strPrimaryFieldName = "StatusId"
  End Sub

#End Region

#Region "Properties"
  Property StatusId() As Guid
    Get
      StatusId = m_gudStatusId
    End Get
    Set(ByVal Value As Guid)
      m_gudStatusId = Value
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
  Property ruName() As String
    Get
      ruName = m_str_ruName
    End Get
    Set(ByVal Value As String)
      m_str_ruName = Value
    End Set
  End Property
  Property StatusTypeId() As Guid
    Get
      StatusTypeId = m_gudStatusTypeId
    End Get
    Set(ByVal Value As Guid)
      m_gudStatusTypeId = Value
    End Set
  End Property
  ''' <summary>
  ''' Loads the StatusType on first call through StatusTypes.GetById, then returns the cached
  ''' object. Changing StatusTypeId afterwards does not refresh it. If the lookup yields Nothing, it
  ''' is tried again on the next call.
  ''' </summary>
  Function StatusType() As StatusType
    If m_objStatusType Is Nothing Then
      Dim objStatusTypes As New StatusTypes
      m_objStatusType = objStatusTypes.GetById(m_gudStatusTypeId.ToString())
    End If
    Return m_objStatusType
  End Function

#End Region

#Region "Base Class Areas"
  Public Overrides Sub SetId(ByVal PKId As Guid)
    StatusId = PKId
  End Sub

  ''' <summary>
  ''' Returns a new Status. When bClone is True, the inherited Clone is applied to it first.
  ''' </summary>
  Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
    Dim objStatus As New Status
    If bClone Then
      Clone(objStatus)
    End If
    Return objStatus
  End Function

  ''' <summary>
  ''' Name of the collection class, Statuss, declared above in this file.
  ''' </summary>
  Public Overrides Function GetTableLevelClassName() As String
    Return "Statuss"
  End Function

#End Region

End Class
