Imports System.Data.SqlClient

Public Class EmailNotificationTemplates
    Inherits BaseTable

    ''' <summary>
    ''' Hands the base class a new EmailNotificationTemplate. Both query methods below take their
    ''' table name from the inherited objBaseRecordObject through GetTableName, and that name also
    ''' prefixes every column in the WHERE clause.
    ''' </summary>
    Public Sub New()
        'constructor
        MyBase.New(New EmailNotificationTemplate)
    End Sub

    ''' <summary>
    ''' Doubles each single quote so a value stays inside the quoted SQL literal it is pasted into;
    ''' for example, O'Neil becomes O''Neil. Only quotes are changed, so the LIKE wildcards % and _
    ''' pass through as they are. strValue must not be Nothing.
    ''' </summary>
    Private Shared Function SqlEncode(ByVal strValue As String) As String
        Return strValue.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Builds one SELECT from the optional filters and returns the first table of the DataSet from
    ''' GetDataSet. An empty string or the date #1/1/1900# means no filter for that argument.
    ''' Because each string's Length is read, a string filter must be passed as "" rather than
    ''' Nothing, and rows cannot be matched on exactly 1/1/1900. strfield and strJoin go into the
    ''' SQL as written, without SqlEncode.
    ''' </summary>
    Public Function GetEmailNotificationTemplateDataTable(ByVal Optional bWithOutDelete As Boolean = True, _
                                      ByVal Optional gudEmailNotificationId As String = "", _
                                      ByVal Optional strSubject As String = "", _
                                      ByVal Optional strBody As String = "", _
                                      ByVal Optional gudRecipientTypeId As String = "", _
                                      ByVal Optional gudRecipientId As String = "", _
                                      ByVal Optional strDescription As String = "", _
                                      ByVal Optional gudStatusId As String = "", _
                                      ByVal Optional dtStatusChangeDate As Date = #1/1/1900#, _
                                      ByVal Optional dtCreationDate As Date = #1/1/1900#, _
                                      ByVal Optional gudCreatedById As String = "", _
                                      ByVal Optional dtModificationDate As Date = #1/1/1900#, _
                                      Optional ByVal gudModifyById As String = "", _
                                      Optional ByVal gudAccountId As String = "", _
                                      Optional ByVal strEmailNotification As String = "", _
                                      Optional ByVal strRecipientType As String = "", _
                                      Optional ByVal strRecipient As String = "", _
                                      Optional ByVal strStatus As String = "", _
                                      Optional ByVal strAccount As String = "", _
                                      Optional ByVal strfield() As String = Nothing, _
                                      Optional ByVal strJoin() As String = Nothing) As DataTable

        Dim dt As DataTable
        Dim strSQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName
        ' Collects the conditions without the WHERE keyword. It stays empty when no filter
        ' applies, and that later decides whether " where" is added at all.
        Dim strWhere As String = ""

        'select the requested fields
        If strfield Is Nothing Then
            ' With no field list, every column of the base table and of any joined tables is
            ' returned.
            strSQL += " * FROM " + objBaseRecordObject.GetTableName
        Else
            ' nIndex tracks position so that only the last field gets " FROM table" instead of a
            ' comma; for example, {"Subject","Body"} gives " SELECT Subject, Body FROM tbl". An
            ' empty array never reaches the last-item branch, so no FROM is written, which means
            ' strfield needs at least one item.
            Dim nIndex As Integer = 0
            For Each strItem As String In strfield
                If nIndex = strfield.Count - 1 Then
                    strSQL += strItem + " FROM " + objBaseRecordObject.GetTableName
                Else
                    strSQL += strItem + ", "
                End If
                nIndex += 1
            Next
        End If

        'add joins
        If strJoin IsNot Nothing Then
            ' Each join clause comes after FROM, separated by one space and before any WHERE, so
            ' it must be complete text, such as a JOIN with its ON part. Joined tables may share
            ' column names with the base table, which is why every filter qualifies its column
            ' with strTableName.
            For Each strJoinItem As String In strJoin
                strSQL += " " + strJoinItem
            Next
        End If

        ' Every filter follows the same pattern: add " and " only when an earlier condition
        ' exists, then append a condition qualified with the table name. With subject "ab" and
        ' status id "x", strWhere becomes " tbl.Subject like '%ab%' and  tbl.StatusId = 'x'". Id
        ' filters compare with = and so match the encoded value exactly.
        If gudEmailNotificationId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".EmailNotificationId = '" + SqlEncode(gudEmailNotificationId) + "'"
        End If

        ' Text columns use LIKE with % on both sides, so any substring matches. A % or _ inside
        ' the argument also acts as a wildcard.
        If strSubject.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".Subject like '%" + SqlEncode(strSubject) + "%'"
        End If

        If strBody.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".Body like '%" + SqlEncode(strBody) + "%'"
        End If

        If gudRecipientTypeId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".RecipientTypeId = '" + SqlEncode(gudRecipientTypeId) + "'"
        End If

        If gudRecipientId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".RecipientId = '" + SqlEncode(gudRecipientId) + "'"
        End If

        If strDescription.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".Description like '%" + SqlEncode(strDescription) + "%'"
        End If

        If gudStatusId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".StatusId = '" + SqlEncode(gudStatusId) + "'"
        End If

        ' The date is compared for equality against the text that Utilities.SqlDate produces, not
        ' as a range. Passing #1/1/1900# leaves the column unfiltered.
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".StatusChangeDate = '" + Utilities.SqlDate(dtStatusChangeDate) + "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".CreationDate = '" + Utilities.SqlDate(dtCreationDate) + "'"
        End If

        If gudCreatedById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".CreatedById = '" + SqlEncode(gudCreatedById) + "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".ModificationDate = '" + Utilities.SqlDate(dtModificationDate) + "'"
        End If

        If gudModifyById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".ModifyById = '" + SqlEncode(gudModifyById) + "'"
        End If

        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".AccountId = '" + SqlEncode(gudAccountId) + "'"
        End If

        ' Name filters match through a subquery: the id column must be among the ids of lookup
        ' rows whose Name contains the text. A text that fits several lookup rows therefore
        ' matches templates linked to any of them.
        If strEmailNotification.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".EmailNotificationId in (Select EmailNotificationId from tblEmailNotification where Name like '%" + SqlEncode(strEmailNotification) + "%')"
        End If

        If strRecipientType.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".RecipientTypeId in (Select RecipientTypeId from tblRecipientType where Name like '%" + SqlEncode(strRecipientType) + "%')"
        End If

        If strRecipient.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".RecipientId in (Select RecipientId from tblRecipient where Name like '%" + SqlEncode(strRecipient) + "%')"
        End If

        If strStatus.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".StatusId in (Select StatusId from tblStatus where Name like '%" + SqlEncode(strStatus) + "%')"
        End If

        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" + SqlEncode(strAccount) + "%')"
        End If

        ' When bWithOutDelete is True (the default), rows whose StatusId equals the fixed
        ' identifier in the literal are left out. This is added alongside any gudStatusId filter,
        ' so asking for that same identifier while bWithOutDelete is True returns no rows.
        If bWithOutDelete Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        'build sql statement
        strSQL += IIf(strWhere = "", "", " where") + strWhere
        ' Sorting is by CreationDate alone, ascending by default, so rows with equal dates come
        ' back in no fixed order.
        strSQL += " ORDER BY " + strTableName + ".CreationDate "

        'find records
        dt = GetDataSet(strSQL).Tables(0)
        ' Only the first table of the DataSet is read, matching the single SELECT built above.
        Return dt
    End Function

    ''' <summary>
    ''' Applies the same filters, defaults and status exclusion as
    ''' GetEmailNotificationTemplateDataTable. However, it always selects every column with no
    ''' joins, and it returns what Search gives for the SQL as an ArrayList instead of a DataTable.
    ''' The two methods repeat the filter code line for line, so a filter changed in one must be
    ''' changed in the other to keep their results alike.
    ''' </summary>
    Public Function GetEmailNotificationTemplates(ByVal Optional bWithOutDelete As Boolean = True, _
                                      ByVal Optional gudEmailNotificationId As String = "", _
                                      ByVal Optional strSubject As String = "", _
                                      ByVal Optional strBody As String = "", _
                                      ByVal Optional gudRecipientTypeId As String = "", _
                                      ByVal Optional gudRecipientId As String = "", _
                                      ByVal Optional strDescription As String = "", _
                                      ByVal Optional gudStatusId As String = "", _
                                      ByVal Optional dtStatusChangeDate As Date = #1/1/1900#, _
                                      ByVal Optional dtCreationDate As Date = #1/1/1900#, _
                                      ByVal Optional gudCreatedById As String = "", _
                                      ByVal Optional dtModificationDate As Date = #1/1/1900#, _
                                      Optional ByVal gudModifyById As String = "", _
                                      Optional ByVal gudAccountId As String = "", _
                                      Optional ByVal strEmailNotification As String = "", _
                                      Optional ByVal strRecipientType As String = "", _
                                      Optional ByVal strRecipient As String = "", _
                                      Optional ByVal strStatus As String = "", _
                                      Optional ByVal strAccount As String = "") As ArrayList

        ' Fixed to SELECT *, because this method has no strfield or strJoin arguments.
        Dim strSQL As String = " SELECT * FROM " + objBaseRecordObject.GetTableName
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""

        ' Conditions are built exactly as in GetEmailNotificationTemplateDataTable: " and " goes
        ' only before the second and later conditions, and id filters use = on the encoded value.
        If gudEmailNotificationId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".EmailNotificationId = '" + SqlEncode(gudEmailNotificationId) + "'"
        End If

        If strSubject.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".Subject like '%" + SqlEncode(strSubject) + "%'"
        End If

        If strBody.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".Body like '%" + SqlEncode(strBody) + "%'"
        End If

        If gudRecipientTypeId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".RecipientTypeId = '" + SqlEncode(gudRecipientTypeId) + "'"
        End If

        If gudRecipientId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".RecipientId = '" + SqlEncode(gudRecipientId) + "'"
        End If

        If strDescription.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".Description like '%" + SqlEncode(strDescription) + "%'"
        End If

        If gudStatusId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".StatusId = '" + SqlEncode(gudStatusId) + "'"
        End If

        ' As above, a date filter applies only when it differs from #1/1/1900# and then matches by
        ' equality on the Utilities.SqlDate text.
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".StatusChangeDate = '" + Utilities.SqlDate(dtStatusChangeDate) + "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".CreationDate = '" + Utilities.SqlDate(dtCreationDate) + "'"
        End If

        If gudCreatedById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".CreatedById = '" + SqlEncode(gudCreatedById) + "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".ModificationDate = '" + Utilities.SqlDate(dtModificationDate) + "'"
        End If

        If gudModifyById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".ModifyById = '" + SqlEncode(gudModifyById) + "'"
        End If

        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".AccountId = '" + SqlEncode(gudAccountId) + "'"
        End If

        ' Uses the same subquery match on the lookup table's Name as above. Every filter given
        ' narrows the result further, because all conditions are joined with and.
        If strEmailNotification.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".EmailNotificationId in (Select EmailNotificationId from tblEmailNotification where Name like '%" + SqlEncode(strEmailNotification) + "%')"
        End If

        If strRecipientType.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".RecipientTypeId in (Select RecipientTypeId from tblRecipientType where Name like '%" + SqlEncode(strRecipientType) + "%')"
        End If

        If strRecipient.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".RecipientId in (Select RecipientId from tblRecipient where Name like '%" + SqlEncode(strRecipient) + "%')"
        End If

        If strStatus.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".StatusId in (Select StatusId from tblStatus where Name like '%" + SqlEncode(strStatus) + "%')"
        End If

        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" + SqlEncode(strAccount) + "%')"
        End If

        ' Applies the same default exclusion of the fixed StatusId as the DataTable method, so
        ' both methods hide the same rows unless bWithOutDelete is False.
        If bWithOutDelete Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " + strTableName + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        'build sql statement
        strSQL += IIf(strWhere = "", "", " where") + strWhere
        ' Sorted the same way as the DataTable method, so both return the same rows, ordered by
        ' CreationDate, for the same filters.
        strSQL += " ORDER BY " + strTableName + ".CreationDate "

        'find record
        Return Search(strSQL)
    End Function

End Class
