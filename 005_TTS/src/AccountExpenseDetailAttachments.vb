Imports System.Data.SqlClient
Imports TTSL
''' <summary>
''' Query helper for the attachment table: it builds SQL text from optional filter arguments and
''' runs it through the BaseTable helpers. The result comes back either as a DataTable or as the
''' ArrayList produced by the inherited Search. It also has a maximum-ID lookup per account and
''' expense detail.
''' </summary>
Public Class AccountExpenseDetailAttachments
    Inherits BaseTable
    Public Sub New()
        ' The record object passed to the base constructor is the only one this class supplies.
        ' Every query below takes its table name from objBaseRecordObject.GetTableName.
        MyBase.New(New AccountExpenseDetailAttachment())
    End Sub
    ''' <summary>
    ''' Doubles each single quote so that a value such as O'Neil becomes O''Neil and stays inside
    ''' the quoted T-SQL literal it is pasted into. Nothing is returned unchanged.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Builds and runs a SELECT with an optional column list and optional join text. It adds one
    ''' AND-joined condition for each filter argument that differs from its default. Empty strings,
    ''' zero or negative numbers and the 1/1/1900 date all mean "no filter". A string argument
    ''' passed as Nothing throws, because each one is tested with .Length.
    ''' </summary>
    Public Overloads Function GetAccountExpenseDetailAttachmentDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudAccountExpenseDetailAttachmentId As String = "", Optional ByVal gudAccountExpenseDetailId As String = "", Optional ByVal strFileName As String = "", Optional ByVal strContentType As String = "", Optional ByVal n64Size As Long = 0, Optional ByVal intID As Integer = 0, Optional ByVal strComments As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strAccountExpenseDetail As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim SQLStr As String
        Dim _SQLStr As String
        Dim strWhereClause As String
        SQLStr = " SELECT "
        ' Every condition is qualified with the table name, so a column with the same name in a
        ' joined table does not make the reference ambiguous.
        Dim c_strTableName As String = objBaseRecordObject.GetTableName
        _SQLStr = ""
        strWhereClause = ""
        Dim inti As Integer
        ' With no column list the query selects every column with *.
        If strfield Is Nothing Then
            SQLStr = SQLStr & " * FROM " & objBaseRecordObject.GetTableName
        Else
            inti = 0
            ' Each field except the last is followed by ", " and the last one by " FROM table".
            ' For example, {"FileName", "Size"} gives " SELECT FileName, Size FROM " plus the
            ' table name.
            For Each fld In strfield
                If inti = strfield.Count - 1 Then
                    SQLStr = SQLStr & fld & " FROM " & objBaseRecordObject.GetTableName
                Else
                    SQLStr = SQLStr & fld & ", "
                End If
                inti += 1
            Next
        End If
        ' Join fragments are appended as given, each after one space, between the FROM clause and
        ' the WHERE clause. Each fragment must therefore carry its own JOIN and ON keywords.
        If Not strJoin Is Nothing Then
            For i = 0 To strJoin.Length - 1
                SQLStr = SQLStr & " " & strJoin(i)
            Next
        End If
        ' Each block prefixes " and " only when the clause already holds a condition. Each
        ' condition starts with a space, so the clause joins cleanly to the " where" added later.
        If gudAccountExpenseDetailAttachmentId.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".AccountExpenseDetailAttachmentId = '" & SqlText(gudAccountExpenseDetailAttachmentId) & "'"
        End If
        If gudAccountExpenseDetailId.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".AccountExpenseDetailId = '" & SqlText(gudAccountExpenseDetailId) & "'"
        End If
        ' Text filters such as FileName, ContentType and Comments match as substrings through LIKE
        ' '%value%'. SqlText only doubles quotes, so a % or _ in the value still acts as a LIKE
        ' wildcard.
        If strFileName.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".FileName like '%" & SqlText(strFileName) & "%'"
        End If
        If strContentType.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".ContentType like '%" & SqlText(strContentType) & "%'"
        End If
        ' Numeric filters are written without quotes and apply only when they are above zero, so a
        ' search for Size 0 or ID 0 cannot be expressed.
        If n64Size > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".Size = " & n64Size & ""
        End If
        If intID > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".ID = " & intID & ""
        End If
        If strComments.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".Comments like '%" & SqlText(strComments) & "%'"
        End If
        If gudStatusId.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".StatusId = '" & SqlText(gudStatusId) & "'"
        End If
        ' The 1/1/1900 default marks an unused date filter. A used date is compared for exact
        ' equality with the text that Utilities.SqlDate produces, not as a range.
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".CreatedById = '" & SqlText(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".ModifyById = '" & SqlText(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".AccountId = '" & SqlText(gudAccountId) & "'"
        End If
        ' The name filters match related rows by name in tblAccountExpenseDetail, tblStatus or
        ' tblAccount through an IN subquery. They can be combined with the id filters, and all the
        ' conditions must then hold.
        If strAccountExpenseDetail.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".AccountExpenseDetailId in (Select AccountExpenseDetailId from tblAccountExpenseDetail where Name like '%" & SqlText(strAccountExpenseDetail) & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlText(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlText(strAccount) & "%')"
        End If
        ' When bWithOutDelete is True, which is the default, rows whose StatusId equals this fixed
        ' id are left out. The condition is added last, so with gudAccountId "x" the clause reads
        ' " where tbl.AccountId = 'x' and tbl.StatusId <> '…'".
        If bWithOutDelete Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & c_strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' " where" is added only when at least one condition exists. With bWithOutDelete False and
        ' no filters, every row of the table is returned.
        SQLStr = SQLStr + IIf(strWhereClause = "", "", " where") + strWhereClause
        ' Rows come back in ascending CreationDate order, because no direction is given.
        SQLStr = SQLStr + " ORDER BY " & c_strTableName & ".CreationDate "
        ' Only the first table of the DataSet returned by GetDataSet is used.
        Return BaseTable.GetDataSet(SQLStr).Tables(0)
    End Function
    ''' <summary>
    ''' Applies the same filter rules as GetAccountExpenseDetailAttachmentDataTable, but always
    ''' selects every column, takes no join text, and returns the ArrayList from Search instead of a
    ''' DataTable. The two methods build their WHERE clauses separately, so a filter added to one
    ''' does not reach the other.
    ''' </summary>
    Public Overloads Function GetAccountExpenseDetailAttachments(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudAccountExpenseDetailAttachmentId As String = "", Optional ByVal gudAccountExpenseDetailId As String = "", Optional ByVal strFileName As String = "", Optional ByVal strContentType As String = "", Optional ByVal n64Size As Long = 0, Optional ByVal intID As Integer = 0, Optional ByVal strComments As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strAccountExpenseDetail As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList
        Dim SQLStr As String
        Dim _SQLStr As String
        Dim al As ArrayList
        Dim strWhereClause As String
        ' This method has no column or join arguments, so the statement always starts as SELECT *
        ' from the table alone.
        SQLStr = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim c_strTableName As String = objBaseRecordObject.GetTableName
        _SQLStr = ""
        strWhereClause = ""
        If gudAccountExpenseDetailAttachmentId.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".AccountExpenseDetailAttachmentId = '" & SqlText(gudAccountExpenseDetailAttachmentId) & "'"
        End If
        If gudAccountExpenseDetailId.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".AccountExpenseDetailId = '" & SqlText(gudAccountExpenseDetailId) & "'"
        End If
        If strFileName.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".FileName like '%" & SqlText(strFileName) & "%'"
        End If
        If strContentType.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".ContentType like '%" & SqlText(strContentType) & "%'"
        End If
        ' The blocks below repeat the conditions of the DataTable method in the same order, with
        ' the same default values meaning "skip".
        If n64Size > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".Size = " & n64Size & ""
        End If
        If intID > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".ID = " & intID & ""
        End If
        If strComments.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".Comments like '%" & SqlText(strComments) & "%'"
        End If
        If gudStatusId.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".StatusId = '" & SqlText(gudStatusId) & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".CreatedById = '" & SqlText(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".ModifyById = '" & SqlText(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".AccountId = '" & SqlText(gudAccountId) & "'"
        End If
        If strAccountExpenseDetail.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".AccountExpenseDetailId in (Select AccountExpenseDetailId from tblAccountExpenseDetail where Name like '%" & SqlText(strAccountExpenseDetail) & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlText(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & c_strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlText(strAccount) & "%')"
        End If
        ' The same fixed-StatusId exclusion is applied here by default.
        If bWithOutDelete Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " & c_strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        SQLStr = SQLStr + IIf(strWhereClause = "", "", " where") + strWhereClause
        SQLStr = SQLStr + " ORDER BY " & c_strTableName & ".CreationDate "

        ' The finished SQL goes to the inherited Search, which produces the returned list.
        al = Search(SQLStr)
        Return al
    End Function
    ''' <summary>
    ''' Returns the highest ID among rows for the given account and expense detail, ignoring rows
    ''' that carry the excluded StatusId. For example, matching IDs 1, 2 and 5 give 5, and no
    ''' matching rows give 0.
    ''' </summary>
    Public Function IDCheck(ByVal strAccountId As String, ByVal strAccountExpenseDetailId As String) As Integer

        Dim strSQL As String

        ' MAX without GROUP BY always yields exactly one row. isnull turns the NULL from an empty
        ' match into 0, so reading Rows(0) below does not fail on an empty result.
        strSQL = " Select isnull(MAX(ID),0) AS ID " & _
                 " from " & objBaseRecordObject.GetTableName & _
                 " where statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' " & _
                 " and  AccountExpenseDetailId = '" & SqlText(strAccountExpenseDetailId) & "' and AccountId = '" & SqlText(strAccountId.ToString) & "'"

        ' The single ID value is converted with CInt. A maximum outside the Integer range would
        ' make the conversion throw.
        Return CInt(BaseTable.GetDataSet(strSQL).Tables(0).Rows(0)("ID"))
    End Function

End Class
