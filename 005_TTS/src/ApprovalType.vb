Imports System.Data
''' <summary>
''' Queries the approval table; both methods build one SQL string from optional filters and hand it
''' to base-class helpers, reading the table name from objBaseRecordObject.
''' </summary>
Public Class Approvals
    Inherits BaseTable
    Sub New()
        ' Passes a new Approval record to BaseTable; every query below takes its table name from
        ' objBaseRecordObject.GetTableName.
        MyBase.New(New Approval)
    End Sub
    ''' <summary>
    ''' Returns the first table of the result for a SELECT built from the arguments: strfield picks
    ''' the columns (all when Nothing), strJoin adds clauses after FROM, each filter not left at its
    ''' default adds one condition, and rows come newest CreationDate first.
    ''' </summary>
    Function GetApprovalDataTable(Optional ByVal bWithOutDelete As Boolean = True, _
  Optional ByVal gudApprovalId As String = "", _
  Optional ByVal bIsTimeOff As Boolean = Nothing, _
  Optional ByVal strName As String = "", _
  Optional ByVal gudStatusId As String = "", _
  Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, _
  Optional ByVal dtCreationDate As Date = #1/1/1900#, _
  Optional ByVal gudCreatedById As String = "", _
  Optional ByVal dtModificationDate As Date = #1/1/1900#, _
  Optional gudModifyById As String = "", _
  Optional gudAccountId As String = "", _
    Optional strStatus As String = "", Optional strAccount As String = "", Optional strfield() As String = Nothing, _
    Optional strJoin() As String = Nothing) As DataTable

        Dim dt As DataTable
        Dim strSQL As String = " SELECT "
        Dim strTable As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
        ' Single quotes are doubled so a value such as a'b reaches SQL as a''b inside its quoted
        ' literal; each string argument must be non-Nothing, since Replace is called on it
        ' directly.
        gudApprovalId = gudApprovalId.Replace("'", "''")
        strName = strName.Replace("'", "''")
        gudStatusId = gudStatusId.Replace("'", "''")
        gudCreatedById = gudCreatedById.Replace("'", "''")
        gudModifyById = gudModifyById.Replace("'", "''")
        gudAccountId = gudAccountId.Replace("'", "''")
        strStatus = strStatus.Replace("'", "''")
        strAccount = strAccount.Replace("'", "''")
        If strfield Is Nothing Then
            strSQL += " * FROM " & objBaseRecordObject.GetTableName
        Else
            ' Columns are joined with commas and FROM follows the last one, so {"Name",
            ' "StatusId"} gives " SELECT Name, StatusId FROM " plus the table name.
            Dim Count As Integer = 0
            For Each strF As String In strfield
                If Count = strfield.Count - 1 Then
                    strSQL += strF & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSQL += strF & ", "
                End If
                Count += 1
            Next
        End If
        ' Join clauses go in verbatim, each after a space, so they sit between FROM and any WHERE
        ' and can supply the tables that strfield columns name.
        If strJoin IsNot Nothing Then
            For Each strJ As String In strJoin
                strSQL += " " & strJ
            Next
        End If

        ' A condition gets a leading and only when strWhere already holds one, and each is
        ' qualified with the table name so it stays unambiguous when strJoin brings in other
        ' tables.
        If gudApprovalId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ApprovalId = '" & gudApprovalId & "'"
        End If
        ' A Boolean compared with Nothing is compared with False, so this condition is added only
        ' for True; passing False gives the same query as leaving it out.
        If bIsTimeOff <> Nothing Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".IsTimeOff = " & If(bIsTimeOff, "1", "0") & ""
        End If
        ' Name matching is a substring search: strName "east" becomes Name like '%east%'.
        If strName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".Name like '%" & strName & "%'"
        End If
        If gudStatusId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusId = '" & gudStatusId & "'"
        End If

        ' The default 1/1/1900 adds no condition; any other date must equal the column exactly, in
        ' the text Utilities.SqlDate produces.
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".CreatedById = '" & gudCreatedById & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ModifyById = '" & gudModifyById & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AccountId = '" & gudAccountId & "'"
        End If
        ' Status and account can also be matched by name: the subquery collects every tblStatus or
        ' tblAccount id whose Name contains the text, and the row's id must be one of them.
        If strStatus.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & strStatus & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & strAccount & "%')"
        End If
        ' With bWithOutDelete True, the default, rows whose StatusId equals one fixed GUID are
        ' left out; this clause is added even when no other filter is given, so a default call
        ' still produces a WHERE.
        If bWithOutDelete Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' Conditions already start with a space, so " where" needs none after it; strName "x" with
        ' other defaults yields " where  T.Name like '%x%' and  T.StatusId  <> '...'" for table T.
        strSQL += IIf(strWhere = "", "", " where") + strWhere
        strSQL += " ORDER BY " & strTable & ".CreationDate  DESC"
        ' Only the first DataTable of the returned DataSet is used.
        dt = GetDataSet(strSQL).Tables(0)
        Return dt
    End Function

    ''' <summary>
    ''' Applies the same filters as GetApprovalDataTable but always selects every column with no
    ''' joins, and returns the ArrayList that Search builds from the SQL; a filter change in one
    ''' method has to be repeated in the other for the two lookups to agree.
    ''' </summary>
    Function GetApprovals(Optional ByVal bWithOutDelete As Boolean = True, _
     Optional ByVal gudApprovalId As String = "", _
     Optional ByVal bIsTimeOff As Boolean = Nothing, _
     Optional ByVal strName As String = "", _
     Optional ByVal gudStatusId As String = "", _
     Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, _
     Optional ByVal dtCreationDate As Date = #1/1/1900#, _
     Optional ByVal gudCreatedById As String = "", _
     Optional ByVal dtModificationDate As Date = #1/1/1900#, _
     Optional gudModifyById As String = "", _
     Optional gudAccountId As String = "", _
    Optional strStatus As String = "", Optional strAccount As String = "") As ArrayList
        Dim strSQL As String
        strSQL = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTable As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
        gudApprovalId = gudApprovalId.Replace("'", "''")
        strName = strName.Replace("'", "''")
        gudStatusId = gudStatusId.Replace("'", "''")
        gudCreatedById = gudCreatedById.Replace("'", "''")
        gudModifyById = gudModifyById.Replace("'", "''")
        gudAccountId = gudAccountId.Replace("'", "''")
        strStatus = strStatus.Replace("'", "''")
        strAccount = strAccount.Replace("'", "''")
        If gudApprovalId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ApprovalId = '" & gudApprovalId & "'"
        End If
        If bIsTimeOff <> Nothing Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".IsTimeOff = " & If(bIsTimeOff, "1", "0") & ""
        End If
        If strName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".Name like '%" & strName & "%'"
        End If
        If gudStatusId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusId = '" & gudStatusId & "'"
        End If

        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".CreatedById = '" & gudCreatedById & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ModifyById = '" & gudModifyById & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AccountId = '" & gudAccountId & "'"
        End If
        If strStatus.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & strStatus & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & strAccount & "%')"
        End If
        If bWithOutDelete Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        strSQL += IIf(strWhere = "", "", " where") + strWhere
        strSQL += " ORDER BY " & strTable & ".CreationDate  DESC"
        Return Search(strSQL)
    End Function
End Class

''' <summary>
''' Record for tblApprovalType keyed by ApprovalTypeId; the constructor stores the table and
''' primary-key field names in fields inherited from BaseRecord.
''' </summary>
Public Class ApprovalType
    Inherits BaseRecord
    Private m_gudApprovalTypeId As Guid
    Private m_strName As String = ""
    Sub New()
        m_strTableName = "tblApprovalType"
        m_strPrimaryFieldName = "ApprovalTypeId"
    End Sub
    Property ApprovalTypeId() As Guid
        Get
            Return m_gudApprovalTypeId
        End Get
        Set(ByVal Value As Guid)
            m_gudApprovalTypeId = Value
        End Set
    End Property

    Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal Value As String)
            m_strName = Value
        End Set
    End Property
    ''' <summary>
    ''' Writes the given key into ApprovalTypeId, so base-class code holding a Guid can set the key
    ''' without knowing the property name.
    ''' </summary>
    Overrides Sub SetId(ByVal PKId As System.Guid)
        ApprovalTypeId = PKId
    End Sub
    ''' <summary>
    ''' A new ApprovalType is returned in every case; Clone fills it from this record only when
    ''' bClone is True, otherwise it is blank apart from the constructor's settings.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim cloned As ApprovalType
        cloned = New ApprovalType
        If bClone Then
            Clone(cloned)
        End If
        Return cloned
    End Function
    ''' <summary>
    ''' Names the collection class paired with this record, the ApprovalTypes class defined below.
    ''' </summary>
    Overrides Function GetTableLevelClassName() As String
        Return "ApprovalTypes"
    End Function
End Class
''' <summary>
''' Query helpers for tblApprovalType, built on a blank ApprovalType handed to BaseTable.
''' </summary>
Public Class ApprovalTypes
    Inherits BaseTable

    Sub New()
        MyBase.New(New ApprovalType)
    End Sub

    ''' <summary>
    ''' Follows the pattern of GetApprovalDataTable with only an id filter and a substring Name
    ''' filter, no fixed StatusId exclusion, and rows sorted by Name; with no filters the SQL has no
    ''' WHERE at all.
    ''' </summary>
    Function GetApprovalTypeDataTable(Optional ByVal gudApprovalTypeId As String = "", _
        Optional ByVal strName As String = "", _
            Optional strfield() As String = Nothing, _
    Optional strJoin() As String = Nothing) As DataTable
        Dim dt As DataTable
        Dim strSQL As String = " SELECT "
        Dim strTable As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
        gudApprovalTypeId = gudApprovalTypeId.Replace("'", "''")
        strName = strName.Replace("'", "''")
        If strfield Is Nothing Then
            strSQL += " * FROM " & objBaseRecordObject.GetTableName
        Else
            Dim Count As Integer = 0
            For Each strF As String In strfield
                If Count = strfield.Count - 1 Then
                    strSQL += strF & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSQL += strF & ", "
                End If
                Count += 1
            Next
        End If
        If strJoin IsNot Nothing Then
            For Each strJ As String In strJoin
                strSQL += " " & strJ
            Next
        End If

        If gudApprovalTypeId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ApprovalTypeId = '" & gudApprovalTypeId & "'"
        End If
        If strName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".Name like '%" & strName & "%'"
        End If
        strSQL += IIf(strWhere = "", "", " where") + strWhere
        strSQL += " ORDER BY " & strTable & ".Name "
        dt = GetDataSet(strSQL).Tables(0)
        Return dt
    End Function

    ''' <summary>
    ''' ArrayList counterpart of GetApprovalTypeDataTable: every column, no joins, same filters and
    ''' Name order, passed to Search.
    ''' </summary>
    Function GetApprovalTypes(Optional ByVal gudApprovalTypeId As String = "", _
   Optional ByVal strName As String = "") As ArrayList
        Dim strSQL As String
        strSQL = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTable As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
        gudApprovalTypeId = gudApprovalTypeId.Replace("'", "''")
        strName = strName.Replace("'", "''")
        If gudApprovalTypeId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ApprovalTypeId = '" & gudApprovalTypeId & "'"
        End If
        If strName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".Name like '%" & strName & "%'"
        End If


        strSQL += IIf(strWhere = "", "", " where") + strWhere
        strSQL += " ORDER BY " & strTable & ".Name "
        Return Search(strSQL)
    End Function

    ''' <summary>
    ''' Deletes by primary key and returns what ExecuteSQL reports; a Nothing id skips quote
    ''' doubling and concatenates as an empty string, so the condition becomes the key field = ''.
    ''' </summary>
    Function DeleteApprovalType(ByVal strId As String) As Boolean
        Dim strSQL As String
        If strId IsNot Nothing Then
            strId = strId.Replace("'", "''")
        End If
        strSQL = " Delete from " & objBaseRecordObject.GetTableName & " where " & objBaseRecordObject.GetPrimaryFieldName & " = '" & strId & "'"
        Return ExecuteSQL(strSQL)
    End Function

End Class
