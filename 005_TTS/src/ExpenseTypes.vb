' Builds and runs filtered SELECT queries on the expense type table, on top of BaseTable. Both
' lookup methods turn each optional argument that is not at its default into a condition joined by
' AND, escape text values with SqlText, and exclude one fixed StatusId unless bWithOutDelete is
' False. GetExpenseTypeDataTable returns a DataTable from GetDataSet and can also narrow the
' column list and add join clauses. GetExpenseTypes returns the ArrayList from Search, newest
' first. The two IDCheck overloads answer per-account questions about the numeric ID column under
' the same status exclusion.
Imports TTS
Namespace Global.TTS
Public Class ExpenseTypes
    Inherits BaseTable

    ''' <summary>
    ''' Hands the base class an ExpenseType record; every query below reads the table name from
    ''' objBaseRecordObject.GetTableName().
    ''' </summary>
    Public Sub New()
        MyBase.New(New ExpenseType)
    End Sub

    ''' <summary>
    ''' Doubles every single quote so the value can sit between quotes in the SQL text, e.g. O'Brien
    ''' becomes O''Brien; other characters pass through unchanged.
    ''' </summary>
    Private Shared Function SqlText(ByVal strValue As String) As String
        Return Replace(strValue, "'", "''")
    End Function

    ''' <summary>
    ''' An argument left at its default adds no condition: empty strings, intID of 0 or less,
    ''' bIsShowQuantity False and dates equal to 1/1/1900 are all skipped, so False never filters
    ''' for IsShowQuantity = 0. Name, QuantityCaption and the three related-name arguments match
    ''' anywhere through LIKE '%...%', while the Id arguments match exactly. Example: strName "Fuel"
    ''' with the other defaults gives SELECT * FROM &lt;table&gt; where &lt;table&gt;.Name like
    ''' '%Fuel%' and &lt;table&gt;.StatusId &lt;&gt; '&lt;fixed id&gt;' ORDER BY
    ''' &lt;table&gt;.CreationDate.
    ''' </summary>
    Public Overloads Function GetExpenseTypeDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudExpenseTypeId As String = "", Optional ByVal intID As Integer = 0, Optional ByVal strName As String = "", Optional ByVal gudTaxCodeId As String = "", Optional ByVal bIsShowQuantity As Boolean = False, Optional ByVal strQuantityCaption As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strTaxCode As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim objDataTable As DataTable
        Dim strSQL As String
        Dim strWhere As String
        Dim strTable As String
        Dim i As Integer

        strSQL = " SELECT "
        strTable = objBaseRecordObject.GetTableName()
        strWhere = ""

        ' When strfield is given, its entries become a comma-separated column list, and the FROM
        ' clause follows the last entry; {"Name","ID"} yields SELECT Name, ID FROM <table>.
        ' Entries are inserted as written, so they may carry table prefixes.
        If strfield Is Nothing Then
            strSQL = strSQL + " * FROM " & objBaseRecordObject.GetTableName
        Else
            i = 0
            For Each strf As String In strfield
                If i = strfield.Count - 1 Then
                    strSQL = strSQL + strf + " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSQL = strSQL + strf + ", "
                End If
                i = i + 1
            Next

        End If

        ' Join texts are appended in order after FROM and before WHERE, so each must be a whole
        ' clause with its own ON condition; the conditions below are qualified with the table name
        ' so they stay unambiguous once other tables are joined.
        If strJoin IsNot Nothing Then
            For Each strn As String In strJoin
                strSQL = strSQL + " " + strn
            Next
        End If

        If gudExpenseTypeId.Length > 0 Then
            ' Each condition adds " and " only when strWhere already holds a condition, so the
            ' first one starts without a connector.
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ExpenseTypeId = '" & SqlText(gudExpenseTypeId) & "'"
        End If

        If intID > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ID = " & intID & ""
        End If

        If strName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".Name like '%" & SqlText(strName) & "%'"
        End If

        If gudTaxCodeId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".TaxCodeId = '" & SqlText(gudTaxCodeId) & "'"
        End If

        If bIsShowQuantity = True Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".IsShowQuantity = " & If(bIsShowQuantity, "1", "0") & ""
        End If

        If strQuantityCaption.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".QuantityCaption like '%" & SqlText(strQuantityCaption) & "%'"
        End If

        If gudStatusId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusId = '" & SqlText(gudStatusId) & "'"
        End If

        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".CreatedById = '" & SqlText(gudCreatedById) & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ModifyById = '" & SqlText(gudModifyById) & "'"
        End If

        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AccountId = '" & SqlText(gudAccountId) & "'"
        End If

        If strTaxCode.Length > 0 Then
            ' These three arguments filter by the name of a related row: matching Ids come from
            ' tblTaxCode, tblStatus or tblAccount through a LIKE on Name, so one argument can
            ' match several related rows.
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".TaxCodeId in (Select TaxCodeId from tblTaxCode where Name like '%" & SqlText(strTaxCode) & "%')"
        End If

        If strStatus.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlText(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlText(strAccount) & "%')"
        End If
        ' This condition is added last, after any other filters, and drops rows whose StatusId
        ' equals this fixed GUID.
        If bWithOutDelete = True Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' " where" is added only when at least one condition exists; with bWithOutDelete True
        ' there is always one.
        strSQL += IIf(strWhere = "", "", " where") & strWhere
        strSQL += " ORDER BY " & strTable & ".CreationDate "
        ' Only the first table of the returned DataSet is used, with rows in ascending
        ' CreationDate order.
        objDataTable = GetDataSet(strSQL).Tables(0)
        Return objDataTable

    End Function


    ''' <summary>
    ''' Takes the same filters as GetExpenseTypeDataTable, without the column list and joins, and
    ''' builds the same WHERE text; the result is whatever Search returns for it, ordered newest
    ''' CreationDate first.
    ''' </summary>
    Public Function GetExpenseTypes(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudExpenseTypeId As String = "", Optional ByVal intID As Integer = 0, Optional ByVal strName As String = "", Optional ByVal gudTaxCodeId As String = "", Optional ByVal bIsShowQuantity As Boolean = False, Optional ByVal strQuantityCaption As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strTaxCode As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList
        Dim strSQL As String
        Dim strWhere As String
        Dim strTable As String
        strSQL = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        strTable = objBaseRecordObject.GetTableName()
        strWhere = ""

        If gudExpenseTypeId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ExpenseTypeId = '" & SqlText(gudExpenseTypeId) & "'"
        End If

        If intID > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ID = " & intID & ""
        End If

        If strName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".Name like '%" & SqlText(strName) & "%'"
        End If

        If gudTaxCodeId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".TaxCodeId = '" & SqlText(gudTaxCodeId) & "'"
        End If

        If bIsShowQuantity = True Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".IsShowQuantity = " & If(bIsShowQuantity, "1", "0") & ""
        End If

        If strQuantityCaption.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".QuantityCaption like '%" & SqlText(strQuantityCaption) & "%'"
        End If

        If gudStatusId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusId = '" & SqlText(gudStatusId) & "'"
        End If

        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".CreatedById = '" & SqlText(gudCreatedById) & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ModifyById = '" & SqlText(gudModifyById) & "'"
        End If

        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AccountId = '" & SqlText(gudAccountId) & "'"
        End If

        If strTaxCode.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".TaxCodeId in (Select TaxCodeId from tblTaxCode where Name like '%" & SqlText(strTaxCode) & "%')"
        End If

        If strStatus.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlText(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlText(strAccount) & "%')"
        End If
        If bWithOutDelete = True Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        strSQL += IIf(strWhere = "", "", " where") & strWhere
        strSQL += " ORDER BY " & strTable & ".CreationDate  DESC"

        Return Search(strSQL)
    End Function

    ''' <summary>
    ''' Returns True when a row with this ID exists for the account and its StatusId is not the
    ''' fixed excluded GUID.
    ''' </summary>
    Public Function IDCheck(ByVal nID As Integer, ByVal strAccountId As String) As Boolean
        Dim objArr As ArrayList = New ArrayList
        Dim sSQL As String
        sSQL = " Select * from " & objBaseRecordObject.GetTableName() & " where ID = " & nID.ToString & " and statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" & SqlText(strAccountId.ToString) & "'"
        objArr = Me.Search(sSQL)
        If objArr.Count > 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the highest ID among the account's rows outside the excluded status, or 0 when there
    ''' are none, because isnull turns the NULL from MAX over no rows into 0; for IDs 3 and 7 the
    ''' result is 7.
    ''' </summary>
    Public Function IDCheck(ByVal strAccountId As String) As Integer
        Dim sSQL As String
        sSQL = " Select isnull(MAX(ID),0) AS ID  from " & objBaseRecordObject.GetTableName() & " where statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" & SqlText(strAccountId.ToString) & "'"
        ' The aggregate query always yields one row, so Rows(0) exists; its ID value is converted
        ' to Integer on return.
        Return GetDataSet(sSQL).Tables(0).Rows(0)("ID")

    End Function

End Class
End Namespace
