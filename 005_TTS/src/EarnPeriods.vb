''' <summary>
''' Queries and deletes rows in the earn period table, whose name comes from objBaseRecordObject.
''' GetEarnPeriodDataTable and GetEarnPeriods share the same two optional filters and the same
''' SortOrder ordering. The first returns a DataTable and the second the ArrayList from Search.
''' DeleteEarnPeriod removes one row by primary key. There is no StatusId filter in this class, so
''' every matching row is returned.
''' </summary>
Public Class EarnPeriods
    Inherits BaseTable
    'This Class consists of methods that need to be implemented at more than one TTS Organisation level 
    'This is where the buisness logic can be implemented by overriding the corresponding method
    'Used for instantiating the appropriate Build class
    Sub New()
        MyBase.New(New TTS.EarnPeriod)
    End Sub

    ''' <summary>
    ''' Fields and joins are built as in the department query: fields are separated by commas with
    ''' FROM after the last one, and joins are appended verbatim. An empty filter argument adds no
    ''' condition.
    ''' </summary>
    Function GetEarnPeriodDataTable(Optional ByVal gudEarnPeriodId As String = "", Optional ByVal strName As String = "", Optional ByVal strfield As String() = Nothing, Optional ByVal strJoin As String() = Nothing) As DataTable
        Dim mDt As DataTable
        Dim mSql As String = " SELECT "
        Dim mTableName As String = objBaseRecordObject.GetTableName()
        Dim mParam As String = ""

        If strfield Is Nothing Then
            mSql = mSql + " * FROM " + objBaseRecordObject.GetTableName()
        Else
            Dim cnt As Integer = 0
            For Each str As String In strfield
                If cnt = strfield.Count - 1 Then
                    mSql = mSql + str + " FROM " + objBaseRecordObject.GetTableName()
                Else
                    mSql = mSql + str + ", "
                End If
                cnt += 1
            Next
        End If

        If Not strJoin Is Nothing Then
            For Each str As String In strJoin
                mSql = mSql + " " + str
            Next
        End If

        If gudEarnPeriodId.Length > 0 Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".EarnPeriodId = '" + EscapeSql(gudEarnPeriodId) + "'"
        End If

        If strName.Length > 0 Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".Name like '%" + EscapeSql(strName) + "%'"
        End If


        mSql += IIf(mParam = "", "", " where") + mParam
        ' Rows are returned in SortOrder, which SQL sorts ascending by default.
        mSql = mSql + " ORDER BY " + mTableName + ".SortOrder"



        ' Only the first table of the DataSet is returned.
        mDt = GetDataSet(mSql).Tables(0)

        Return mDt

    End Function

    ''' <summary>
    ''' Uses the same filters and order as GetEarnPeriodDataTable, but always selects every column,
    ''' takes no joins and returns the ArrayList from Search.
    ''' </summary>
    Function GetEarnPeriods(Optional ByVal gudEarnPeriodId As String = "", Optional ByVal strName As String = "") As ArrayList

        Dim mSql As String = " SELECT * FROM " + objBaseRecordObject.GetTableName()
        Dim mTableName As String = objBaseRecordObject.GetTableName()
        Dim mParam As String = ""

        If gudEarnPeriodId.Length > 0 Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".EarnPeriodId = '" + EscapeSql(gudEarnPeriodId) + "'"
        End If

        If strName.Length > 0 Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".Name like '%" + EscapeSql(strName) + "%'"
        End If


        mSql += IIf(mParam = "", "", " where") + mParam
        mSql = mSql + " ORDER BY " + mTableName + ".SortOrder"

        Return Me.Search(mSql)

    End Function
    Function DeleteEarnPeriod(ByVal strId As String) As Boolean
        Dim mSql As String

        ' The key column name comes from GetPrimaryFieldName, and the value is quoted, so the key
        ' is compared as text. The row is removed outright rather than having its status changed.
        mSql = " Delete from " + objBaseRecordObject.GetTableName() + " where " + objBaseRecordObject.GetPrimaryFieldName() + " = '" + EscapeSql(strId) + "'"

        ' The Boolean result comes directly from the inherited ExecuteSQL.
        Return ExecuteSQL(mSql)
    End Function

    ''' <summary>
    ''' Doubles single quotes in the same way as the copy in Departments, and returns Nothing
    ''' unchanged.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal strValue As String) As String
        If strValue Is Nothing Then
            Return strValue
        End If
        Return strValue.Replace("'", "''")
    End Function

End Class
