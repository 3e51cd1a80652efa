''' <summary>
''' Builds and runs filtered SELECT queries over the table named by the base record object, in two
''' forms. GetEmailTagDataTable lets the caller choose the column list and append join clauses, and
''' returns the first DataTable of the result. GetEmailTags always selects every column, passes its
''' SQL to the inherited Search and returns that as an ArrayList. Both build the same WHERE clause
''' in the same order, so a filter changed in one should be mirrored in the other.
''' </summary>
Public Class EmailTags
    Inherits BaseTable

    Sub New()
        ' Hands the base class a new EmailTag instance; both query methods read the table name
        ' through objBaseRecordObject.GetTableName.
        MyBase.New(New EmailTag)
    End Sub

    ''' <summary>
    ''' Each optional filter is skipped when left at its default, meaning an empty string or the
    ''' date #1/1/1900#. A date filter therefore cannot match that exact date. Filters are joined
    ''' with "and", and the rows are ordered by CreationDate.
    ''' </summary>
    Public Function GetEmailTagDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudEmailTagId As String = "", Optional ByVal strName As String = "", Optional ByVal gudRecipientTypeId As String = "", Optional ByVal strFieldName As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strRecipientType As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield As String() = Nothing, Optional ByVal strJoin As String() = Nothing) As DataTable


        Dim strSQL As String = " SELECT "
        Dim strTableName As String = Me.objBaseRecordObject.GetTableName

        Dim strW As String = ""

        ' When strfield is given, for example {"A", "B"}, the result is "SELECT A, B FROM T". The
        ' last element is detected by index, so it is the one followed by FROM. An empty array
        ' matches neither branch, so neither columns nor FROM are added.
        If strfield Is Nothing Then
            strSQL &= " * FROM " & Me.objBaseRecordObject.GetTableName
        Else
            Dim intC As Integer = 0

            For Each fie As String In strfield
                If intC = strfield.Count - 1 Then
                    strSQL &= fie & " FROM " & Me.objBaseRecordObject.GetTableName
                Else
                    strSQL &= fie & ", "

                End If
                intC += 1
            Next

        End If

        If Not strJoin Is Nothing Then
            ' Join clauses are appended verbatim, each after one space, between FROM and WHERE.
            ' Columns named in strfield or in the filters may therefore refer to the joined
            ' tables.
            For Each j As String In strJoin
                strSQL += " " & j
            Next
        End If


        ' The first condition gets no prefix and every later one is prefixed with " and ". For
        ' example, strName "ab" and gudStatusId "x" give " T.Name like '%ab%' and  T.StatusId =
        ' 'x'". Single quotes in the input are doubled before being wrapped in quotes.
        If gudEmailTagId.Length > 0 Then
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".EmailTagId = '" & Replace(gudEmailTagId, "'", "''") & "'"
        End If

        If strName.Length > 0 Then
            ' Name and FieldName filters are substring matches, because the value is wrapped in %
            ' on both sides.
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If

        If gudRecipientTypeId.Length > 0 Then
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".RecipientTypeId = '" & Replace(gudRecipientTypeId, "'", "''") & "'"
        End If

        If strFieldName.Length > 0 Then
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".FieldName like '%" & Replace(strFieldName, "'", "''") & "%'"
        End If

        If gudStatusId.Length > 0 Then
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If

        If dtStatusChangeDate <> #1/1/1900# Then
            ' Dates are formatted by Utilities.SqlDate and compared for equality, not as a range.
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".CreatedById = '" & Replace(gudCreatedById, "'", "''") & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".ModifyById = '" & Replace(gudModifyById, "'", "''") & "'"
        End If

        If gudAccountId.Length > 0 Then
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If

        If strRecipientType.Length > 0 Then
            ' The name-based filters match the id column against a subquery over the related
            ' lookup table. Any lookup row whose Name contains the text qualifies, so several ids
            ' can match.
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".RecipientTypeId in (Select RecipientTypeId from tblRecipientType where Name like '%" & Replace(strRecipientType, "'", "''") & "%')"
        End If
        If strStatus.Length > 0 Then
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If


        ' With the default bWithOutDelete True, rows whose StatusId equals this fixed identifier
        ' are excluded. This is added even when no other filter is set, so the default call always
        ' has a WHERE clause.
        If bWithOutDelete Then
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' " where" has no trailing space because strW always begins with one. When strW is empty,
        ' no WHERE keyword is emitted at all.
        strSQL &= IIf(strW = "", "", " where") & strW

        ' No direction is given, so the order is ascending by CreationDate.
        strSQL &= " ORDER BY " & strTableName & ".CreationDate "

        ' Only the first table of the returned DataSet is used.
        Dim objData As DataTable = BaseTable.GetDataSet(strSQL).Tables(0)
        Return objData
    End Function

    ''' <summary>
    ''' Applies the same filters, defaults and "and" joining as GetEmailTagDataTable, but always
    ''' uses SELECT * with no joins. The finished SQL goes to the inherited Search, and its
    ''' ArrayList is returned.
    ''' </summary>
    Public Function GetEmailTags(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudEmailTagId As String = "", Optional ByVal strName As String = "", Optional ByVal gudRecipientTypeId As String = "", Optional ByVal strFieldName As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strRecipientType As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList
        Dim strSQL As String = " SELECT * FROM " & Me.objBaseRecordObject.GetTableName
        Dim strTableName As String = Me.objBaseRecordObject.GetTableName
        Dim strW As String = ""

        If gudEmailTagId.Length > 0 Then
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".EmailTagId = '" & Replace(gudEmailTagId, "'", "''") & "'"
        End If

        If strName.Length > 0 Then
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If

        If gudRecipientTypeId.Length > 0 Then
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".RecipientTypeId = '" & Replace(gudRecipientTypeId, "'", "''") & "'"
        End If

        If strFieldName.Length > 0 Then
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".FieldName like '%" & Replace(strFieldName, "'", "''") & "%'"
        End If

        If gudStatusId.Length > 0 Then
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If

        If dtStatusChangeDate <> #1/1/1900# Then
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".CreatedById = '" & Replace(gudCreatedById, "'", "''") & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".ModifyById = '" & Replace(gudModifyById, "'", "''") & "'"
        End If

        If gudAccountId.Length > 0 Then
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If

        If strRecipientType.Length > 0 Then
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".RecipientTypeId in (Select RecipientTypeId from tblRecipientType where Name like '%" & Replace(strRecipientType, "'", "''") & "%')"
        End If
        If strStatus.Length > 0 Then
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If

        ' Like the DataTable version, this exclusion is on by default and is appended last.
        If bWithOutDelete Then
            strW &= IIf(strW = "", "", " and ") & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        strSQL &= IIf(strW = "", "", " where") & strW

        strSQL &= " ORDER BY " & strTableName & ".CreationDate "

        ' The SQL is complete here: filters, the optional exclusion and ORDER BY CreationDate have
        ' all been applied before Search receives it.
        Return Me.Search(strSQL)
    End Function


End Class
