''' <summary>
''' Builds and runs SQL SELECT queries against the department table, whose name comes from
''' objBaseRecordObject.GetTableName(). GetDepartmentDataTable and GetDepartments apply the same
''' optional filters, each added as an AND condition only when its argument differs from its
''' default. The first returns a DataTable and the second the ArrayList from the inherited Search.
''' The two IDCheck overloads look up IDs within one account while skipping rows with one fixed
''' StatusId. Every caller-supplied text value placed inside single quotes passes through EscapeSql
''' first.
''' </summary>
Public Class Departments
    Inherits BaseTable
    'This Class consists of methods that need to be implemented at more than one TTS Organisation level 
    'This is where the buisness logic can be implemented by overriding the corresponding method
    'Used for instantiating the appropriate Build class
    Sub New()
        ' The base class receives a new TTS.Department record, and each query below takes its
        ' table name from objBaseRecordObject.GetTableName().
        MyBase.New(New TTS.Department)
    End Sub

    ''' <summary>
    ''' Defaults mean "no filter": an empty string, an ID of 0 or the date 1/1/1900 adds no
    ''' condition. bWithOutDelete defaults to True, so the StatusId exclusion is added unless the
    ''' caller passes False. strfield and strJoin are appended to the SQL verbatim, without
    ''' escaping.
    ''' </summary>
    Function GetDepartmentDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudDepartmentId As String = "", Optional ByVal intID As Integer = 0, Optional ByVal strCode As String = "", Optional ByVal strName As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield As String() = Nothing, Optional ByVal strJoin As String() = Nothing) As DataTable
        Dim mDt As DataTable
        Dim mSql As String = " SELECT "
        Dim mTableName As String = objBaseRecordObject.GetTableName()
        Dim mParam As String = ""
 
        ' With no field list, every column is selected. Otherwise the fields are joined with
        ' commas and FROM follows the last one, so {"Code","Name"} gives " SELECT Code, Name FROM
        ' " followed by the table name.
        If strfield Is Nothing Then
            mSql = mSql + " * FROM " + objBaseRecordObject.GetTableName()
        Else
            Dim cnt As Integer = 0
            For Each str As String In strfield
                ' cnt counts iterations so that the last field can be detected, and that field
                ' gets FROM instead of a trailing comma.
                If cnt = strfield.Count - 1 Then
                    mSql = mSql + str + " FROM " + objBaseRecordObject.GetTableName()
                Else
                    mSql = mSql + str + ", "
                End If
                cnt += 1
            Next
        End If

        ' Join clauses go after FROM and before WHERE, each preceded by a space, so each must be a
        ' complete clause such as "LEFT JOIN ... ON ...".
        If Not strJoin Is Nothing Then
            For Each str As String In strJoin
                mSql = mSql + " " + str
            Next
        End If

        ' Each filter adds " and " only when mParam already holds a condition, so conditions chain
        ' in this fixed order with no leading "and". Columns are qualified with the table name so
        ' they stay unambiguous when strJoin brings in other tables.
        If gudDepartmentId.Length > 0 Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".DepartmentId = '" + EscapeSql(gudDepartmentId) + "'"
        End If

        If intID > 0 Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".ID = " + CStr(intID) + ""
        End If

        ' Code and Name use LIKE with % on both sides, so they match the text anywhere in the
        ' value, while the ID columns need exact equality.
        If strCode.Length > 0 Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".Code like '%" + EscapeSql(strCode) + "%'"
        End If

        If strName.Length > 0 Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".Name like '%" + EscapeSql(strName) + "%'"
        End If

        If gudStatusId.Length > 0 Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".StatusId = '" + EscapeSql(gudStatusId) + "'"
        End If

        ' 1/1/1900 serves as the "not given" value. Any other date is formatted by
        ' Utilities.SqlDate and compared for equality with the column.
        If dtStatusChangeDate <> #1/1/1900# Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".StatusChangeDate = '" + Utilities.SqlDate(dtStatusChangeDate) + "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".CreationDate = '" + Utilities.SqlDate(dtCreationDate) + "'"
        End If

        If gudCreatedById.Length > 0 Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".CreatedById = '" + EscapeSql(gudCreatedById) + "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".ModificationDate = '" + Utilities.SqlDate(dtModificationDate) + "'"
        End If

        If gudModifyById.Length > 0 Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".ModifyById = '" + EscapeSql(gudModifyById) + "'"
        End If

        If gudAccountId.Length > 0 Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".AccountId = '" + EscapeSql(gudAccountId) + "'"
        End If

        ' strStatus and strAccount filter by name through subqueries on tblStatus and tblAccount,
        ' matching any status or account whose Name contains the text.
        If strStatus.Length > 0 Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".StatusId in (Select StatusId from tblStatus where Name like '%" + EscapeSql(strStatus) + "%')"
        End If

        If strAccount.Length > 0 Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" + EscapeSql(strAccount) + "%')"
        End If

        ' When bWithOutDelete is True, rows whose StatusId equals this fixed value are left out.
        ' The same literal appears in GetDepartments and in both IDCheck overloads, so any change
        ' must be made in all of them.
        If bWithOutDelete Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If


        ' WHERE is added only when at least one filter was set. For example, strCode "A1" with the
        ' default bWithOutDelete gives " where <table>.Code like '%A1%' and  <table>.StatusId  <>
        ' '...'".
        mSql += IIf(mParam = "", "", " where") + mParam
        ' The newest rows come first because results are ordered by CreationDate descending.
        mSql = mSql + " ORDER BY " + mTableName + ".CreationDate  DESC"



        ' Only the first table of the returned DataSet is used.
        mDt = GetDataSet(mSql).Tables(0)

        Return mDt

    End Function

    ''' <summary>
    ''' Uses the same filters, defaults and order as GetDepartmentDataTable, but always selects
    ''' every column, takes no joins and returns the ArrayList produced by Search.
    ''' </summary>
    Function GetDepartments(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudDepartmentId As String = "", Optional ByVal intID As Integer = 0, Optional ByVal strCode As String = "", Optional ByVal strName As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList

        Dim mSql As String = " SELECT * FROM " + objBaseRecordObject.GetTableName()
        Dim mTableName As String = objBaseRecordObject.GetTableName()
        Dim mParam As String = ""

        If gudDepartmentId.Length > 0 Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".DepartmentId = '" + EscapeSql(gudDepartmentId) + "'"
        End If

        If intID > 0 Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".ID = " + CStr(intID) + ""
        End If

        If strCode.Length > 0 Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".Code like '%" + EscapeSql(strCode) + "%'"
        End If

        If strName.Length > 0 Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".Name like '%" + EscapeSql(strName) + "%'"
        End If

        If gudStatusId.Length > 0 Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".StatusId = '" + EscapeSql(gudStatusId) + "'"
        End If

        If dtStatusChangeDate <> #1/1/1900# Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".StatusChangeDate = '" + Utilities.SqlDate(dtStatusChangeDate) + "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".CreationDate = '" + Utilities.SqlDate(dtCreationDate) + "'"
        End If

        If gudCreatedById.Length > 0 Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".CreatedById = '" + EscapeSql(gudCreatedById) + "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".ModificationDate = '" + Utilities.SqlDate(dtModificationDate) + "'"
        End If

        If gudModifyById.Length > 0 Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".ModifyById = '" + EscapeSql(gudModifyById) + "'"
        End If

        If gudAccountId.Length > 0 Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".AccountId = '" + EscapeSql(gudAccountId) + "'"
        End If

        If strStatus.Length > 0 Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".StatusId in (Select StatusId from tblStatus where Name like '%" + EscapeSql(strStatus) + "%')"
        End If

        If strAccount.Length > 0 Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" + EscapeSql(strAccount) + "%')"
        End If

        If bWithOutDelete Then
            mParam += IIf(mParam = "", "", " and ") + " " + mTableName + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If


        mSql += IIf(mParam = "", "", " where") + mParam
        mSql = mSql + " ORDER BY " + mTableName + ".CreationDate  DESC"

        Return Me.Search(mSql)

    End Function


    ''' <summary>
    ''' Returns True when at least one row in the given account has this ID and a StatusId other
    ''' than the fixed value excluded elsewhere. Otherwise it returns False.
    ''' </summary>
    Function IDCheck(ByVal nID As Integer, ByVal strAccountId As String) As Boolean
        Dim arrList As New ArrayList
        Dim strSql As String
        strSql = " Select * from " + Me.objBaseRecordObject.GetTableName() + " where ID = " + nID.ToString + " and statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" + EscapeSql(strAccountId.ToString) + "'"
        arrList = Me.Search(strSql)
        If arrList.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns the highest ID among the account's rows that lack the fixed StatusId, or 0 when
    ''' there are none, because ISNULL replaces the NULL that MAX yields on an empty set. The
    ''' aggregate always returns exactly one row, so Rows(0) exists.
    ''' </summary>
    Function IDCheck(ByVal strAccountId As String) As Integer

        Dim strSql As String
        Dim intResult As Integer
        strSql = " Select isnull(MAX(ID),0) AS ID  from " + Me.objBaseRecordObject.GetTableName() + " where statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" + EscapeSql(strAccountId.ToString) + "'"
        intResult = CType(GetDataSet(strSql).Tables(0).Rows(0)("ID"), Integer)
        Return intResult
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value stays inside its quoted SQL literal, turning it's
    ''' into it''s. Nothing is returned unchanged.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal strValue As String) As String
        If strValue Is Nothing Then
            Return strValue
        End If
        Return strValue.Replace("'", "''")
    End Function
End Class
