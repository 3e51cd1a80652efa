Imports System.Data.SqlClient
''' <summary>
''' Record class for one row of tblFile. The constructor writes the table and primary key column
''' names into the base fields, and the properties hold the FileId, FileName and Description values.
''' </summary>
Public Class File
    Inherits BaseRecord

    Private m_gudFileId As Guid
    ''' <summary>
    ''' Text fields start as empty strings rather than Nothing, so the properties of a new File
    ''' never return Nothing until a caller sets one.
    ''' </summary>
    Private m_strFileName As String = ""
    Private m_strDescription As String = ""

    Public Sub New()
        MyBase.m_strTableName = "tblFile"
        MyBase.m_strPrimaryFieldName = "FileId"
    End Sub

#Region "Properties"
    Public Property FileId() As Guid
        Get
            Return m_gudFileId
        End Get
        Set(ByVal value As Guid)
            m_gudFileId = value
        End Set
    End Property


    Public Property FileName() As String
        Get
            Return Me.m_strFileName
        End Get
        Set(ByVal Value As String)
            m_strFileName = Value
        End Set
    End Property


    Public Property Description() As String
        Get
            Return Me.m_strDescription
        End Get
        Set(ByVal Value As String)
            m_strDescription = Value
        End Set
    End Property


#End Region

    ''' <summary>
    ''' Lets code that only sees BaseRecord assign the primary key, which is stored in FileId.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        Me.FileId = PKId
    End Sub

    ''' <summary>
    ''' Always creates a new File. The inherited Clone is called on it only when bClone is True;
    ''' otherwise the caller gets a File whose FileId is Guid.Empty and whose text fields are empty
    ''' strings.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        ' Make a copy of this object.
        Dim objNewFile As File
        objNewFile = New File
        If bClone = True Then Clone(objNewFile)
        Return objNewFile
    End Function
    ''' <summary>
    ''' Returns the name of the collection class for this record, which matches the Files class
    ''' below.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "Files"
    End Function
End Class

''' <summary>
''' Collection class for File records. The base class receives a new File, and every query reads its
''' table and key names from objBaseRecordObject.
''' </summary>
Public Class Files
    Inherits BaseTable

    Public Sub New()
        MyBase.New(New File())
    End Sub

    ''' <summary>
    ''' Get a file DataTable from the database for the specified record.
    ''' </summary>
    ''' <param name="gudFileId">FileId of the record to get.</param>
    ''' <returns>Returns a DataTable from the database.</returns>
    Public Function GetFileDataTable(Optional ByVal gudFileId As String = "", Optional ByVal strFileName As String = "", Optional ByVal strDescription As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim strSql As String
        strSql = " SELECT "
        Dim strTableName As String
        strTableName = objBaseRecordObject.GetTableName
        Dim strWhere As String
        strWhere = ""
        ' With no field list all columns are selected. Otherwise the names are joined with commas
        ' and FROM is attached after the final name.
        If strfield Is Nothing Then
            strSql = strSql & " * FROM " & objBaseRecordObject.GetTableName
        Else
            Dim intFieldCount As Integer
            intFieldCount = 0
            Dim strFieldName As String
            For Each strFieldName In strfield
                If intFieldCount = strfield.Count - 1 Then
                    strSql = strSql & strFieldName & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSql = strSql & strFieldName & ", "
                End If
                intFieldCount = intFieldCount + 1
            Next
        End If
        Dim strJoinName As String
        ' Join clauses are placed between FROM and WHERE, so each must be a full clause with its
        ' own JOIN and ON text.
        If strJoin IsNot Nothing Then
            For Each strJoinName In strJoin
                strSql = strSql & " " & strJoinName
            Next
        End If
        ' Filters are combined with "and". FileId must match exactly, while FileName and
        ' Description match any value containing the text, with single quotes doubled to stay
        ' inside the literal. Passing Nothing instead of an empty string fails at .Length.
        If gudFileId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".FileId = '" & Replace(gudFileId, "'", "''") & "'"
        End If
        If strFileName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".FileName like '%" & Replace(strFileName, "'", "''") & "%'"
        End If
        If strDescription.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".Description like '%" & Replace(strDescription, "'", "''") & "%'"
        End If
        strSql += IIf(strWhere = "", "", " where") + strWhere
        ' Results are always ordered by FileName, whether or not a WHERE was added.
        strSql = strSql + " ORDER BY " + strTableName + ".FileName "
        Dim tblResults As DataTable
        tblResults = GetDataSet(strSql).Tables(0)
        Return tblResults
    End Function

    ''' <summary>
    ''' Uses the same filters and ordering as GetFileDataTable but selects all columns with no
    ''' joins, and returns the ArrayList that Search gives for the finished SQL.
    ''' </summary>
    Public Function GetFile(Optional ByVal gudFileId As String = "", Optional ByVal strFileName As String = "", Optional ByVal strDescription As String = "") As ArrayList
        Dim strSql As String
        strSql = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        Dim strTableName As String
        strTableName = objBaseRecordObject.GetTableName
        Dim strWhere As String
        strWhere = ""
        If gudFileId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".FileId = '" & Replace(gudFileId, "'", "''") & "'"
        End If
        If strFileName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".FileName like '%" & Replace(strFileName, "'", "''") & "%'"
        End If
        If strDescription.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".Description like '%" & Replace(strDescription, "'", "''") & "%'"
        End If
        strSql += IIf(strWhere = "", "", " where") + strWhere
        strSql = strSql + " ORDER BY " + strTableName + ".FileName "
        Return Me.Search(strSql)
    End Function
    Public Function DeleteFile(ByVal intFileId As String) As Boolean
        Dim strSql As String
        ' Deletes the row whose primary key column, as named by objBaseRecordObject, equals the
        ' quoted id, and returns the result of ExecuteSQL.
        strSql = " Delete from " & objBaseRecordObject.GetTableName() & " where " & objBaseRecordObject.GetPrimaryFieldName() & " = '" & Replace(intFileId, "'", "''") & "'"
        Return ExecuteSQL(strSql)
    End Function
    ''' <summary>
    ''' GetFiles gets the Files that match the criteria. The criteria include FileId, FileName, EmployeeId and
    ''' ClientEmployeeId. All criteria are optional. If no criteria are given then all records are returned.
    ''' </summary>
    ''' <param name="sFileId">FileId of the record to get (optional).</param>
    ''' <param name="strOrderByClause">Field names that you want the returned records sorted by (optional).</param>
    ''' <returns>Returns ArrayList of File objects</returns>
    Public Function GetFiles(Optional ByVal sFileId As String = "0", _
                             Optional ByVal strOrderByClause As String = "FileId", _
                             Optional ByVal strFileName As String = "", Optional ByVal strEmployeeId As String = "", Optional ByVal strClientEmployeeId As String = "") As ArrayList
        ' Unlike GetFile, this method uses "0" rather than an empty string as the no-filter value
        ' for the id, matches FileName exactly, and leaves column names unqualified.
        Dim strWhere As String = ""
        Dim strSQL As String
        strSQL = "SELECT * FROM " & _
                            objBaseRecordObject.GetTableName()
        ' Only the value "0" skips the id filter. Every other value, even an empty string, is
        ' compared to FileId.
        If sFileId <> "0" Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " FileId = '" & Replace(sFileId, "'", "''") & "'"
        End If
        ' An employee's files are those linked in tblRoleFile to any role the employee holds in
        ' tblEmployeeRole. Because IN tests membership instead of joining rows, a file reached
        ' through two of the employee's roles still appears once.
        If strEmployeeId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " FileId in (select FileId from tblRoleFile where RoleId in (Select RoleId from tblEmployeeRole where EmployeeId = '" & Replace(strEmployeeId.ToString, "'", "''") & "'))"
        End If
        ' Performs the same role-based lookup for client employees, through tblClientEmployeeRole.
        ' When both employee ids are given, a file must be reachable from both to be returned.
        If strClientEmployeeId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " FileId in (select FileId from tblRoleFile where RoleId in (Select RoleId from tblClientEmployeeRole where ClientEmployeeId = '" & Replace(strClientEmployeeId.ToString, "'", "''") & "'))"
        End If
        ' Len returns an Integer that VB treats as True when non-zero, so a blank or all-space
        ' name skips this filter. A name with other characters is compared untrimmed and must
        ' match exactly.
        If Len(Trim(strFileName)) Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " FileName = '" & Replace(strFileName.ToString, "'", "''") & "'"
        End If
        ' A blank order clause adds no ORDER BY. Otherwise the text is placed after ORDER BY
        ' verbatim, so it must be valid sort text such as "FileName DESC".
        If Len(Trim(strOrderByClause)) Then
            strOrderByClause = " ORDER BY " + strOrderByClause
        End If
        ' With sFileId "7" and the default order, the SQL ends in " where FileId = '7' ORDER BY
        ' FileId" after the FROM and table name.
        strSQL += IIf(strWhere = "", "", " where") + strWhere + strOrderByClause
        Dim tblResults As ArrayList
        tblResults = Me.Search(strSQL)
        Return tblResults
    End Function


End Class
