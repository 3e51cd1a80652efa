''' <summary>
''' Builds SQL for the role type table and runs it through inherited helpers: GetRoleTypeDataTable
''' returns a DataTable and can take a column list and join clauses, GetRoleTypes returns the
''' ArrayList from Search, and DeleteRoleType removes one row by key. Both readers use the same
''' filter scheme: each non-empty argument adds one table-qualified condition, conditions are joined
''' by and, apostrophes are doubled, and rows are ordered by Name. The constructor passes a new
''' RoleType to the base, and the table and key names come from objBaseRecordObject.
''' </summary>
Public Class RoleTypes
    Inherits BaseTable

    Public Sub New()
        MyBase.New(New RoleType)
    End Sub


    ''' <summary>
    ''' Example: strfield = {"Name", "RoleTypeId"} and strName = "O'Neil" build " SELECT Name,
    ''' RoleTypeId FROM &lt;table&gt; where &lt;table&gt;.Name like '%O''Neil%' ORDER BY
    ''' &lt;table&gt;.Name ". When strfield is Nothing, the column list is *.
    ''' </summary>
    Public Function GetRoleTypeDataTable(Optional ByVal gudRoleTypeId As String = "", Optional ByVal strName As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable

        Dim strSQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strBlank As String = ""

        '--SELECT
        If strfield Is Nothing Then
            strSQL &= " * FROM " & objBaseRecordObject.GetTableName
        Else
            Dim count As Integer = 0
            For Each field As String In strfield
                ' The last field is followed by FROM instead of a comma, so no trailing comma has
                ' to be trimmed.
                If count = strfield.Count - 1 Then
                    strSQL &= field & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSQL &= field & ", "
                End If
                count += 1
            Next
        End If

        ' Join text goes in verbatim after FROM and before WHERE, so each entry must carry its own
        ' JOIN keyword and ON clause. The filters below qualify columns with the table name so
        ' they stay unambiguous once joined tables add columns.
        If Not strJoin Is Nothing Then
            For Each join As String In strJoin
                strSQL &= " " & join
            Next
        End If

        '--WHERE
        If gudRoleTypeId.Length > 0 Then
            strBlank &= IIf(strBlank = "", "", " and ")
            strBlank &= " " & strTableName & ".RoleTypeId = '" & gudRoleTypeId.Replace("'", "''") & "'"
        End If

        If strName.Length > 0 Then
            strBlank &= IIf(strBlank = "", "", " and ")
            strBlank &= " " & strTableName & ".Name like '%" & strName.Replace("'", "''") & "%'"
        End If

        ' The WHERE keyword is added only when some condition was built, and each condition
        ' already begins with a space.
        strSQL &= IIf(strBlank = "", "", " where") & strBlank
        strSQL &= " ORDER BY " & strTableName & ".Name "

        Return GetDataSet(strSQL).Tables(0)
    End Function


    Public Function GetRoleTypes(Optional ByVal gudRoleTypeId As String = "", Optional ByVal strName As String = "") As ArrayList

        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()

        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strBlank As String = ""

        '--WHERE
        If gudRoleTypeId.Length > 0 Then
            strBlank &= IIf(strBlank = "", "", " and ")
            strBlank &= " " & strTableName & ".RoleTypeId = '" & gudRoleTypeId.Replace("'", "''") & "'"
        End If

        If strName.Length > 0 Then
            strBlank &= IIf(strBlank = "", "", " and ")
            strBlank &= " " & strTableName & ".Name like '%" & strName.Replace("'", "''") & "%'"
        End If

        strSQL &= IIf(strBlank = "", "", " where") & strBlank
        strSQL &= " ORDER BY " & strTableName & ".Name "

        Return Search(strSQL)
    End Function

    Public Function DeleteRoleType(ByVal intRoleTypeId As String) As Boolean

        Dim strSQL As String = " Delete from " & objBaseRecordObject.GetTableName() & " where " & objBaseRecordObject.GetPrimaryFieldName & " = '" & Replace(intRoleTypeId, "'", "''") & "'"

        Return ExecuteSQL(strSQL)
    End Function

End Class
