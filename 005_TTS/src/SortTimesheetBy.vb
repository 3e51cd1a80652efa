Imports Encryption
Imports System.Data.SqlClient

''' <summary>
''' Collection-level access to one table. The base class is built with a new SortTimesheetBy, and
''' every statement below is plain SQL text run by inherited helpers.
''' </summary>
Public Class SortTimesheetBys
  Inherits BaseTable

  Sub New()
    MyBase.New(New SortTimesheetBy)
  End Sub

  Public Function GetSortTimesheetByDataTable(Optional ByVal gudSortTimesheetById As String = "", Optional ByVal strName As String = "", _
                                         Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable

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

    ' Each join string is appended verbatim after FROM and before WHERE, so callers pass whole
    ' clauses, for example an INNER JOIN with its ON condition.
    If Not strJoin Is Nothing Then
      For Each str As String In strJoin
        strSQL += " " + str
      Next
    End If


    If gudSortTimesheetById.Length > 0 Then
      strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".SortTimesheetById = '" + Replace(gudSortTimesheetById, "'", "''") + "'"
    End If

    If strName.Length > 0 Then
      ' Only quotes are escaped, so a % or _ typed into strName still acts as a LIKE wildcard. The
      ' match is on any substring of Name.
      strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".Name like '%" + Replace(strName, "'", "''") + "%'"
    End If

    ' With gudSortTimesheetById "x" and strName "a'b", this yields " where T.SortTimesheetById =
    ' 'x' and T.Name like '%a''b%'", where T is the table name. With both empty, nothing is added
    ' and the query goes straight to ORDER BY.
    strSQL += IIf(strWhere = "", "", " where") + strWhere

    strSQL += " ORDER BY " + strTableName + ".Name "

    Return GetDataSet(strSQL).Tables(0)

  End Function

  ''' <summary>
  ''' Returns the ArrayList from Search instead of a DataTable. No field list or joins are accepted,
  ''' so every column of the one table is read.
  ''' </summary>
  Public Function GetSortTimesheetBys(Optional ByVal gudSortTimesheetById As String = "", Optional ByVal strName As String = "") As ArrayList
    Dim strSQL As String = " SELECT * FROM " + objBaseRecordObject.GetTableName
    Dim strTableName As String = objBaseRecordObject.GetTableName

    Dim strWhere As String = ""

    If gudSortTimesheetById.Length > 0 Then
      strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".SortTimesheetById = '" + Replace(gudSortTimesheetById, "'", "''") + "'"
    End If

    If strName.Length > 0 Then
      strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".Name like '%" + Replace(strName, "'", "''") + "%'"
    End If

    strSQL += IIf(strWhere = "", "", " where") + strWhere

    strSQL += " ORDER BY " + strTableName + ".Name "

    Return Search(strSQL)
  End Function

  ''' <summary>
  ''' strId is compared as quoted text against the primary-key column. A quote inside it is doubled
  ''' first.
  ''' </summary>
  Public Function DeleteSortTimesheetBy(ByVal strId As String) As Boolean
    Dim strSQL As String
    strSQL = " Delete from " + objBaseRecordObject.GetTableName + " where " + objBaseRecordObject.GetPrimaryFieldName + " = '" + Replace(strId, "'", "''") + "'"
    Return ExecuteSQL(strSQL)
  End Function
End Class

''' <summary>
''' Holds one row's values. The constructor stores the table name and primary-key name in inherited
''' fields.
''' </summary>
Public Class SortTimesheetBy
  Inherits BaseRecord

#Region "Members Variables"
  Private m_gudSortTimesheetById As Guid
  ''' <summary>
  ''' Name and ruName start as empty strings, so they return "" rather than Nothing on a new object.
  ''' </summary>
  Private m_strName As String = ""
  Private m_strruName As String = ""
#End Region

#Region "Constructor"
  Public Sub New()
    m_strTableName = "tblSortTimesheetBy"
    m_strPrimaryFieldName = "SortTimesheetById"
  End Sub

#End Region

#Region "Properties"
  Property SortTimesheetById() As Guid
    Get
      SortTimesheetById = m_gudSortTimesheetById
    End Get
    Set(ByVal Value As Guid)
      m_gudSortTimesheetById = Value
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
      ruName = m_strruName
    End Get
    Set(ByVal Value As String)
      m_strruName = Value
    End Set
  End Property

#End Region

#Region "Base Class Areas"
  ''' <summary>
  ''' Lets code that only knows BaseRecord assign the primary key. It writes through the
  ''' SortTimesheetById property.
  ''' </summary>
  Public Overrides Sub SetId(ByVal PKId As Guid)
    SortTimesheetById = PKId
  End Sub

  ''' <summary>
  ''' Always returns a new SortTimesheetBy. Only when bClone is True is the new object passed to the
  ''' inherited Clone; otherwise its fields keep their defaults.
  ''' </summary>
  Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
    Dim objSortTimesheetBy As New SortTimesheetBy
    If bClone Then
      Clone(objSortTimesheetBy)
    End If
    Return objSortTimesheetBy
  End Function

  ''' <summary>
  ''' Gives the name of the matching collection class, SortTimesheetBys, declared above in this
  ''' file.
  ''' </summary>
  Public Overrides Function GetTableLevelClassName() As String
    Return "SortTimesheetBys"
  End Function

#End Region

End Class
