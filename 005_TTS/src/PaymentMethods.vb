' Searches and checks payment method rows by building SQL text from optional filters, using the
' table name from the PaymentMethod record passed to BaseTable. A filter is added only when its
' argument differs from its default, and filters are joined with and. By default, rows with one
' fixed StatusId are left out. GetPaymentMethodDataTable returns a DataTable, oldest first, and
' can take columns and joins. GetPaymentMethods returns the Search result as an ArrayList, newest
' first. The two IDCheck overloads test whether a numeric ID is taken within an account and report
' the highest ID in use.
Imports TTS
Namespace Global.TTS
Public Class PaymentMethods
    Inherits BaseTable

    Public Sub New()
        MyBase.New(New PaymentMethod())
    End Sub

#Region "Fetch Records"
    ''' <summary>
    ''' Defaults mean no filter: empty strings, an intID of 0 or less, and dates equal to 1/1/1900
    ''' add nothing. Because bWithOutDelete defaults to True, the query has a WHERE clause unless
    ''' the caller passes False and sets no other filter. For example, gudAccountId "x" alone gives
    ''' SELECT * FROM table where table.AccountId = 'x' and table.StatusId &lt;&gt; the fixed id,
    ''' ordered by CreationDate.
    ''' </summary>
    Function GetPaymentMethodDataTable(Optional ByVal bWithOutDelete As Boolean = True, _
                            Optional ByVal gudPaymentMethodId As String = "", _
                            Optional ByVal intID As Integer = 0, _
                            Optional ByVal strName As String = "", _
                            Optional ByVal gudStatusId As String = "", _
                            Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, _
                            Optional ByVal dtCreationDate As DateTime = #1/1/1900#, _
                            Optional ByVal gudCreatedById As String = "", _
                            Optional ByVal dtModificationDate As DateTime = #1/1/1900#, _
                            Optional ByVal gudModifyById As String = "", _
                            Optional ByVal gudAccountId As String = "", _
                Optional ByVal strStatus As String = "", _
        Optional ByVal strAccount As String = "", _
                Optional ByVal strfield() As String = Nothing, _
                Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim strsqlsearch As String
        strsqlsearch = " SELECT "
        Dim strTableName As String
        strTableName = objBaseRecordObject.GetTableName
        Dim strSearch As String
        strSearch = ""
        If strfield Is Nothing Then

            strsqlsearch = strsqlsearch & " * FROM " & objBaseRecordObject.GetTableName()
        Else
            Dim i As Integer
            i = 0
            Dim strFieldName As String
            For Each strFieldName In strfield

                ' The last field is found by position, so FROM and the table name follow it
                ' instead of a comma.
                If i = strfield.Count - 1 Then
                    strsqlsearch = strsqlsearch & strFieldName & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strsqlsearch = strsqlsearch & strFieldName & ", "
                End If
                i = i + 1
            Next

        End If

        If strJoin IsNot Nothing Then
            Dim strJoinStatement As String
            For Each strJoinStatement In strJoin
                ' Join clauses go after FROM and before the WHERE built below.
                strsqlsearch = strsqlsearch & " " & strJoinStatement
            Next
        End If

        If gudPaymentMethodId.Length > 0 Then
            strSearch += IIf(strSearch = "", "", " and ")
            ' Each condition is prefixed with the table name, so it stays unambiguous when joins
            ' add tables that have columns of the same name.
            strSearch += " " & strTableName & ".PaymentMethodId = " & "'" & Replace(gudPaymentMethodId, "'", "''") & "'"
        End If

        If intID > 0 Then
            strSearch += IIf(strSearch = "", "", " and ")
            ' The numeric ID is written unquoted, and only positive values filter.
            strSearch += " " & strTableName & ".ID = " & intID & ""
        End If

        If strName.Length > 0 Then
            strSearch += IIf(strSearch = "", "", " and ")
            ' Name matches as a substring: "ca" becomes like '%ca%'. Quotes are doubled, so O'Neil
            ' becomes '%O''Neil%'. The % and _ characters in the input keep their LIKE meaning.
            strSearch += " " & strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If

        If gudStatusId.Length > 0 Then
            strSearch += IIf(strSearch = "", "", " and ")
            ' The status id is compared as quoted text, so it must be in the form the column
            ' compares against.
            strSearch += " " & strTableName & ".StatusId = " & "'" & Replace(gudStatusId, "'", "''") & "'"
        End If

        ' The date is embedded as ISO 8601 text in the invariant culture and compared for
        ' equality, so the time part must match as well.
        If dtStatusChangeDate <> #1/1/1900# Then
            strSearch += IIf(strSearch = "", "", " and ")
            strSearch += " " & strTableName & ".StatusChangeDate = " & "'" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        ' As with StatusChangeDate, the 1/1/1900 default disables this filter, so that exact date
        ' cannot be searched for.
        If dtCreationDate <> #1/1/1900# Then
            strSearch += IIf(strSearch = "", "", " and ")
            strSearch += " " & strTableName & ".CreationDate = " & "'" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            strSearch += IIf(strSearch = "", "", " and ")
            strSearch += " " & strTableName & ".CreatedById = " & "'" & Replace(gudCreatedById, "'", "''") & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strSearch += IIf(strSearch = "", "", " and ")
            strSearch += " " & strTableName & ".ModificationDate = " & "'" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            strSearch += IIf(strSearch = "", "", " and ")
            strSearch += " " & strTableName & ".ModifyById = " & "'" & Replace(gudModifyById, "'", "''") & "'"
        End If

        If gudAccountId.Length > 0 Then
            strSearch += IIf(strSearch = "", "", " and ")
            strSearch += " " & strTableName & ".AccountId = " & "'" & Replace(gudAccountId, "'", "''") & "'"
        End If

        If strStatus.Length > 0 Then
            strSearch += IIf(strSearch = "", "", " and ")
            ' Status is matched by name through a subquery on tblStatus, so every status whose
            ' name contains the text qualifies.
            strSearch += " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If

        If strAccount.Length > 0 Then
            strSearch += IIf(strSearch = "", "", " and ")
            ' Account is matched by name through a subquery on tblAccount, so any account whose
            ' name contains the text qualifies.
            strSearch += " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If

        If bWithOutDelete Then
            strSearch += IIf(strSearch = "", "", " and ")
            ' Excludes rows carrying this fixed StatusId whenever bWithOutDelete is True. It is
            ' added last, so it follows any other condition with and.
            strSearch += " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"

        End If
        ' " where" relies on the leading space of the first condition for separation.
        strsqlsearch = strsqlsearch & IIf(strSearch = "", "", " where") & strSearch
        ' No direction is given, so rows come oldest first, unlike GetPaymentMethods.
        strsqlsearch = strsqlsearch & " ORDER BY " & strTableName & ".CreationDate"
        Dim dscList As DataSet
        dscList = GetDataSet(strsqlsearch)
        ' Only the first table of the DataSet is returned.
        Return dscList.Tables(0)
    End Function

    ''' <summary>
    ''' Uses the same filters as GetPaymentMethodDataTable but has no column or join options, so
    ''' SELECT * always reads the table alone.
    ''' </summary>
    Function GetPaymentMethods(Optional ByVal bWithOutDelete As Boolean = True, _
                            Optional ByVal gudPaymentMethodId As String = "", _
                            Optional ByVal intID As Integer = 0, _
                            Optional ByVal strName As String = "", _
                            Optional ByVal gudStatusId As String = "", _
                            Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, _
                            Optional ByVal dtCreationDate As DateTime = #1/1/1900#, _
                            Optional ByVal gudCreatedById As String = "", _
                            Optional ByVal dtModificationDate As DateTime = #1/1/1900#, _
                            Optional ByVal gudModifyById As String = "", _
                            Optional ByVal gudAccountId As String = "", _
                            Optional ByVal strStatus As String = "", _
        Optional ByVal strAccount As String = "") As ArrayList
        Dim strsqlsearch As String
        strsqlsearch = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        Dim strTableName As String
        strTableName = objBaseRecordObject.GetTableName
        Dim strSearch As String
        strSearch = ""

        If gudPaymentMethodId.Length > 0 Then
            strSearch += IIf(strSearch = "", "", " and ")
            strSearch += " " & strTableName & ".PaymentMethodId = " & "'" & Replace(gudPaymentMethodId, "'", "''") & "'"
        End If

        If intID > 0 Then
            strSearch += IIf(strSearch = "", "", " and ")
            strSearch += " " & strTableName & ".ID = " & intID & ""
        End If

        If strName.Length > 0 Then
            strSearch += IIf(strSearch = "", "", " and ")
            strSearch += " " & strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If

        If gudStatusId.Length > 0 Then
            strSearch += IIf(strSearch = "", "", " and ")
            strSearch += " " & strTableName & ".StatusId = " & "'" & Replace(gudStatusId, "'", "''") & "'"
        End If

        If dtStatusChangeDate <> #1/1/1900# Then
            strSearch += IIf(strSearch = "", "", " and ")
            strSearch += " " & strTableName & ".StatusChangeDate = " & "'" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strSearch += IIf(strSearch = "", "", " and ")
            strSearch += " " & strTableName & ".CreationDate = " & "'" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            strSearch += IIf(strSearch = "", "", " and ")
            strSearch += " " & strTableName & ".CreatedById = " & "'" & Replace(gudCreatedById, "'", "''") & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strSearch += IIf(strSearch = "", "", " and ")
            strSearch += " " & strTableName & ".ModificationDate = " & "'" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            strSearch += IIf(strSearch = "", "", " and ")
            strSearch += " " & strTableName & ".ModifyById = " & "'" & Replace(gudModifyById, "'", "''") & "'"
        End If

        If gudAccountId.Length > 0 Then
            strSearch += IIf(strSearch = "", "", " and ")
            strSearch += " " & strTableName & ".AccountId = " & "'" & Replace(gudAccountId, "'", "''") & "'"
        End If

        If strStatus.Length > 0 Then
            strSearch += IIf(strSearch = "", "", " and ")
            strSearch += " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If

        If strAccount.Length > 0 Then
            strSearch += IIf(strSearch = "", "", " and ")
            strSearch += " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If

        If bWithOutDelete Then
            strSearch += IIf(strSearch = "", "", " and ")
            strSearch += " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"

        End If
        strsqlsearch = strsqlsearch & IIf(strSearch = "", "", " where") & strSearch
        ' DESC puts the newest creation dates first.
        strsqlsearch = strsqlsearch & " ORDER BY " & strTableName & ".CreationDate" & "  DESC"
        Return Search(strsqlsearch)
    End Function
#End Region

#Region "Validation Records"
    ''' <summary>
    ''' Returns True when at least one row for the account already uses nID, ignoring rows with the
    ''' excluded StatusId. An ID held only by such rows counts as free.
    ''' </summary>
    Function IDCheck(ByVal nID As Integer, ByVal strAccountId As String) As Boolean
        Dim objAl As New ArrayList
        Dim strSQL As String
        ' The account id is quoted with doubled single quotes, and nID is written as a plain
        ' number.
        strSQL = " Select * from " & objBaseRecordObject.GetTableName & " where ID = " & nID.ToString & " and statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' " & " and AccountId = '" & Replace(strAccountId, "'", "''") & "'"
        objAl = Search(strSQL)
        If objAl.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the largest ID used by the account's rows outside the excluded status. For example,
    ''' IDs 3 and 7 give 7. If the account has no such rows, MAX yields null and isnull turns it
    ''' into 0.
    ''' </summary>
    Function IDCheck(ByVal strAccountId As String) As Integer
        Dim strSQL As String
        strSQL = " Select isnull(MAX(ID),0) AS ID  from " & objBaseRecordObject.GetTableName & " where statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' " & " and AccountId = '" & Replace(strAccountId, "'", "''") & "'"
        ' An aggregate query always yields exactly one row, so Rows(0) exists; the ID column value
        ' is converted to Integer implicitly.
        Dim n As Integer = GetDataSet(strSQL).Tables(0).Rows(0)("ID")
        Return n
    End Function

#End Region

End Class
End Namespace
