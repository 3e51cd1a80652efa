' Builds SQL query text for a cost-center table from optional filter arguments and runs it through
' inherited data access: GetDataSet returns a DataTable and Search returns an ArrayList. The file
' also holds two account-scoped ID lookups and a Country record mapped to tblCountry. A filter is
' added only when its argument differs from its default (empty string, zero, or 1/1/1900), and
' filters are joined with " and ". Results are ordered by CreationDate descending. Option Strict
' Off lets the Object returned by IIf join strings and lets the ID cell convert to Integer on
' return.
Option Strict Off

Imports TTS
Namespace Global.TTS
#Region "Custom Code"


    Public Class CostCenters
        Inherits BaseTable

        Public Sub New()
            ' The CostCenter instance given to the base constructor supplies the table name that
            ' every query below gets through objBaseRecordObject.GetTableName().
            MyBase.New(New CostCenter())
        End Sub

        ''' <summary>
        ''' strfield picks the output columns and strJoin adds join clauses; the other arguments
        ''' become WHERE conditions qualified by the table name, so joined tables with the same
        ''' column names do not make them ambiguous.
        ''' </summary>
        Public Function GetCostCenterDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudCostCenterId As String = "", Optional ByVal intID As Int32 = 0, Optional ByVal strCode As String = "", Optional ByVal strName As String = "", Optional ByVal intSortOrder As Int32 = 0, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
            Dim dt As DataTable

            Dim strSQL As String = " SELECT "


            Dim strTableName As String = objBaseRecordObject.GetTableName()
            Dim strFilter As String = ""

            ' With no column list the query is SELECT *, which also returns the columns of any
            ' joined tables.
            If strfield Is Nothing Then
                strSQL += " * FROM " + objBaseRecordObject.GetTableName()
            Else
                Dim ifield As Integer = 0

                For Each str As String In strfield
                    ' FROM is attached only after the last column. For example, {"Code", "Name"}
                    ' gives " SELECT Code, Name FROM " followed by the table name.
                    If ifield = strfield.Count - 1 Then
                        strSQL += str & " FROM " & objBaseRecordObject.GetTableName()
                    Else
                        strSQL += str & ", "
                    End If


                    ifield += 1
                Next


            End If


            ' Each join string is appended as given after the FROM clause and before any WHERE, so
            ' it must be a complete clause such as an INNER JOIN ... ON ... text.
            If strJoin IsNot Nothing Then
                For Each strj As String In strJoin
                    strSQL += " " & strj
                Next
            End If

            ' IIf adds " and " only when a condition is already present. For example,
            ' gudCostCenterId "x" and intID 5 give " T.CostCenterId = 'x' and  T.ID = 5". Doubling
            ' single quotes keeps a value inside its string literal.
            If gudCostCenterId.Length > 0 Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".CostCenterId = '" + gudCostCenterId.Replace("'", "''") + "'"
            End If
            ' Zero or a negative value means no filter, so ID 0 can never be searched for.
            If intID > 0 Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".ID = " + CType(intID, String) + ""
            End If
            ' LIKE with % on both sides makes this a substring match, so "AB" matches "XABY".
            If strCode.Length > 0 Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".Code like '%" + strCode.Replace("'", "''") + "%'"
            End If
            If strName.Length > 0 Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".Name like '%" + strName.Replace("'", "''") + "%'"
            End If
            If intSortOrder > 0 Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".SortOrder = " + CType(intSortOrder, String) + ""
            End If
            If gudStatusId.Length > 0 Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".StatusId = '" + gudStatusId.Replace("'", "''") + "'"
            End If
            If dtStatusChangeDate <> #1/1/1900# Then
                ' This is an exact equality test, so the time part must match as well. The date
                ' text is ISO 8601 text in the invariant culture.
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".StatusChangeDate = '" + Utilities.SqlDate(dtStatusChangeDate) + "'"
            End If
            ' 1/1/1900 is the marker for "no filter", so a record whose date is exactly that
            ' midnight cannot be selected by date.
            If dtCreationDate <> #1/1/1900# Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".CreationDate = '" + Utilities.SqlDate(dtCreationDate) + "'"
            End If
            If gudCreatedById.Length > 0 Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".CreatedById = '" + gudCreatedById.Replace("'", "''") + "'"
            End If
            If dtModificationDate <> #1/1/1900# Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".ModificationDate = '" + Utilities.SqlDate(dtModificationDate) + "'"
            End If
            If gudModifyById.Length > 0 Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".ModifyById = '" + gudModifyById.Replace("'", "''") + "'"
            End If
            If gudAccountId.Length > 0 Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".AccountId = '" + gudAccountId.Replace("'", "''") + "'"
            End If
            ' The status is matched by name through a subquery on tblStatus, so a partial name can
            ' match several statuses at once.
            If strStatus.Length > 0 Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".StatusId in (Select StatusId from tblStatus where Name like '%" + strStatus.Replace("'", "''") + "%')"

            End If
            If strAccount.Length > 0 Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" + strAccount.Replace("'", "''") + "%')"

            End If
            ' By default, rows with this one fixed StatusId are left out; pass False to include
            ' them.
            If bWithOutDelete Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
            End If

            ' " where" has no trailing space because each condition starts with its own space.
            ' ORDER BY is added even when there are no filters.
            strSQL += IIf(strFilter = "", "", " where") + strFilter + " ORDER BY " + strTableName + ".CreationDate "

            strSQL += " DESC"

            ' Only the first table of the returned DataSet is used.
            dt = GetDataSet(strSQL).Tables(0)

            Return dt
        End Function


        ''' <summary>
        ''' Uses the same filters as GetCostCenterDataTable but always selects every column without
        ''' joins, and returns the Search result as an ArrayList. A change to one filter list needs
        ''' the same change in the other.
        ''' </summary>
        Public Function GetCostCenters(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudCostCenterId As String = "", Optional ByVal intID As Int32 = 0, Optional ByVal strCode As String = "", Optional ByVal strName As String = "", Optional ByVal intSortOrder As Int32 = 0, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList

            Dim strSQL As String = " SELECT * FROM " + objBaseRecordObject.GetTableName()

            Dim strTableName As String = objBaseRecordObject.GetTableName()
            Dim strFilter As String = ""
            If gudCostCenterId.Length > 0 Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".CostCenterId = '" + gudCostCenterId.Replace("'", "''") + "'"
            End If
            If intID > 0 Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".ID = " + CType(intID, String) + ""
            End If
            If strCode.Length > 0 Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".Code like '%" + strCode.Replace("'", "''") + "%'"
            End If
            If strName.Length > 0 Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".Name like '%" + strName.Replace("'", "''") + "%'"
            End If
            If intSortOrder > 0 Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".SortOrder = " + CType(intSortOrder, String) + ""
            End If
            If gudStatusId.Length > 0 Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".StatusId = '" + gudStatusId.Replace("'", "''") + "'"
            End If
            If dtStatusChangeDate <> #1/1/1900# Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".StatusChangeDate = '" + Utilities.SqlDate(dtStatusChangeDate) + "'"
            End If
            If dtCreationDate <> #1/1/1900# Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".CreationDate = '" + Utilities.SqlDate(dtCreationDate) + "'"
            End If
            If gudCreatedById.Length > 0 Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".CreatedById = '" + gudCreatedById.Replace("'", "''") + "'"
            End If
            If dtModificationDate <> #1/1/1900# Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".ModificationDate = '" + Utilities.SqlDate(dtModificationDate) + "'"
            End If
            If gudModifyById.Length > 0 Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".ModifyById = '" + gudModifyById.Replace("'", "''") + "'"
            End If
            If gudAccountId.Length > 0 Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".AccountId = '" + gudAccountId.Replace("'", "''") + "'"
            End If
            If strStatus.Length > 0 Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".StatusId in (Select StatusId from tblStatus where Name like '%" + strStatus.Replace("'", "''") + "%')"

            End If
            If strAccount.Length > 0 Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" + strAccount.Replace("'", "''") + "%')"

            End If
            If bWithOutDelete Then
                strFilter += IIf(strFilter = "", "", " and ") + " " + strTableName + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
            End If
            strSQL += IIf(strFilter = "", "", " where") + strFilter + " ORDER BY " + strTableName + ".CreationDate "
            strSQL += " DESC"

            ' Search gets the finished SQL with the filters and the descending CreationDate order
            ' already in place.
            Return Search(strSQL)
        End Function
        ''' <summary>
        ''' Returns True when at least one row has this ID in the given account and does not have
        ''' the excluded StatusId, and False otherwise.
        ''' </summary>
        Public Function IDCheck(ByVal nID As Integer, ByVal strAccountId As String) As Boolean
            Dim list As New ArrayList
            ' nID is an Integer, so it is inlined without quotes; only the account text needs
            ' quote doubling.
            Dim strSql As String = " Select * from " + objBaseRecordObject.GetTableName() + " where ID = " + nID.ToString + " and statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" + strAccountId.ToString.Replace("'", "''") + "'"

            list = Search(strSql)
            If list.Count > 0 Then
                Return True
            Else
                Return False
            End If

        End Function
        ''' <summary>
        ''' Returns the highest ID in the account among rows without the excluded StatusId. For
        ''' example, IDs 3 and 7 give 7. isnull turns the NULL from an empty set into 0.
        ''' </summary>
        Public Function IDCheck(ByVal strAccountId As String) As Integer
            Dim strSql As String = " Select isnull(MAX(ID),0) AS ID  from " + objBaseRecordObject.GetTableName() + " where statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" + strAccountId.ToString.Replace("'", "''") + "'"

            ' MAX always returns exactly one row, so Rows(0) exists even when no rows match.
            Return GetDataSet(strSql).Tables(0).Rows(0)("ID")
        End Function

    End Class
    ''' <summary>
    ''' Record type for tblCountry. The base class gets the table and key names from the fields set
    ''' in the constructor.
    ''' </summary>
    Public Class Country
        Inherits BaseRecord

        Private m_gudCountryId As Guid
        Private m_strName As String = ""
        ''' <summary>
        ''' ruName is a second name string stored next to Name; it starts empty like Name.
        ''' </summary>
        Private m_strruName As String = ""

        ''' <summary>
        ''' The table name and primary key field name are set here so that base-class operations
        ''' work on tblCountry keyed by CountryId.
        ''' </summary>
        Sub New()
            m_strTableName = "tblCountry"
            m_strPrimaryFieldName = "CountryId"
        End Sub

        Public Property CountryId As Guid
            Get
                Return m_gudCountryId
            End Get
            Set(ByVal value As Guid)
                m_gudCountryId = value
            End Set
        End Property
        Public Property Name As String
            Get
                Return m_strName
            End Get
            Set(ByVal value As String)
                m_strName = value
            End Set
        End Property
        Public Property ruName As String
            Get
                Return m_strruName
            End Get
            Set(ByVal value As String)
                m_strruName = value
            End Set
        End Property
#Region "Public Methods"
        ''' <summary>
        ''' Lets code that holds only a BaseRecord set the key without knowing that the property is
        ''' named CountryId.
        ''' </summary>
        Public Overrides Sub SetId(ByVal PKId As System.Guid)
            CountryId = PKId
        End Sub
#Region "Copy"
        ''' <summary>
        ''' Always returns a new Country. Only when bClone is True is the inherited Clone called
        ''' with it; otherwise the result keeps its default values (empty strings and an empty
        ''' Guid).
        ''' </summary>
        Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
            Dim CountryObj As New Country()
            If bClone Then
                Clone(CountryObj)
            End If
            Return CountryObj
        End Function
#End Region
        Public Overrides Function GetTableLevelClassName() As String
            ' The returned text is kept exactly as written, including the spelling "Countrys".
            Return "Countrys"
        End Function
#End Region
    End Class
#End Region

End Namespace
