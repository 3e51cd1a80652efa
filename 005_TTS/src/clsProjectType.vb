''' <summary>
''' Models project-type records and queries them. ProjectType carries one row's columns plus related
''' objects that are loaded on demand, and ProjectTypes builds SQL text against the same table. Both
''' query methods build a WHERE clause from whichever optional filters differ from their defaults,
''' joining them with and. By default they also exclude rows with one fixed StatusId, and they sort
''' by CreationDate, newest first. GetProjectTypeDataTable returns a DataTable and can pick columns
''' and add joins, while GetProjectTypes always selects every column and returns the ArrayList from
''' Search. The two IDCheck overloads look up the numeric ID within one account, skipping the same
''' fixed status.
''' </summary>
Public Class ProjectType
    Inherits BaseRecord
#Region "Local Variables"

    Private m_gudProjectTypeId As Guid

    ''' <summary>
    ''' ID is a number kept apart from the Guid key; 0 is also the value the query filters treat as
    ''' no ID filter.
    ''' </summary>
    Private m_intID As Integer = 0

    Private m_strName As String = ""

    Private m_gudStatusId As Guid

    ''' <summary>
    ''' #1/1/1900# serves as the unset value for every date here, and the query filters below skip
    ''' any date parameter that still equals it.
    ''' </summary>
    Private m_dtStatusChangeDate As DateTime = #1/1/1900#

    Private m_dtCreationDate As DateTime = #1/1/1900#

    Private m_gudCreatedById As Guid

    Private m_dtModificationDate As DateTime = #1/1/1900#

    Private m_gudModifyById As Guid

    Private m_gudAccountId As Guid

#End Region    'End of Local Variables

#Region "Properties"

    Public Property ProjectTypeId() As Guid
        Get
            Return m_gudProjectTypeId
        End Get
        Set(ByVal value As Guid)
            m_gudProjectTypeId = value
        End Set
    End Property

    Public Property ID() As Integer
        Get
            Return m_intID
        End Get
        Set(ByVal value As Integer)
            m_intID = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal value As String)
            m_strName = value
        End Set
    End Property

    Public Property StatusId() As Guid
        Get
            Return m_gudStatusId
        End Get
        Set(ByVal value As Guid)
            m_gudStatusId = value
        End Set
    End Property

    Public Property StatusChangeDate() As DateTime
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(ByVal value As DateTime)
            m_dtStatusChangeDate = value
        End Set
    End Property

    Public Property CreationDate() As DateTime
        Get
            Return m_dtCreationDate
        End Get
        Set(ByVal value As DateTime)
            m_dtCreationDate = value
        End Set
    End Property

    Public Property CreatedById() As Guid
        Get
            Return m_gudCreatedById
        End Get
        Set(ByVal value As Guid)
            m_gudCreatedById = value
        End Set
    End Property

    Public Property ModificationDate() As DateTime
        Get
            Return m_dtModificationDate
        End Get
        Set(ByVal value As DateTime)
            m_dtModificationDate = value
        End Set
    End Property

    Public Property ModifyById() As Guid
        Get
            Return m_gudModifyById
        End Get
        Set(ByVal value As Guid)
            m_gudModifyById = value
        End Set
    End Property

    Public Property AccountId() As Guid
        Get
            Return m_gudAccountId
        End Get
        Set(ByVal value As Guid)
            m_gudAccountId = value
        End Set
    End Property

#End Region    'End of Properties

    ''' <summary>
    ''' Cache for Status(). It is filled by the first call that finds a match and is not cleared
    ''' when StatusId later changes, so a changed id keeps returning the earlier object.
    ''' </summary>
    Private m_objStatus As Status
    ''' <summary>
    ''' Looks the status up through Utilities.GetStatus, passing the Guid as text, and keeps the
    ''' first item of the returned list. With an empty list the cache stays Nothing, so Nothing is
    ''' returned and the lookup runs again on the next call.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim objStatusList As New ArrayList
            objStatusList = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If objStatusList.Count > 0 Then
                m_objStatus = objStatusList.Item(0)
            End If
        End If
        Return m_objStatus
    End Function

    Private m_objCreatedBy As Employee
    ''' <summary>
    ''' CreatedBy, ModifyBy and Account share one pattern. On first use each builds a new collection
    ''' object, fetches by the stored Guid's text and caches what GetById returns; a Nothing result
    ''' leaves the cache empty, so the next call tries again.
    ''' </summary>
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployee As New Employees()
            m_objCreatedBy = objEmployee.GetById(m_gudCreatedById.ToString)
        End If
        Return m_objCreatedBy
    End Function

    Private m_objModifyBy As Employee
    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployee As New Employees()
            m_objModifyBy = objEmployee.GetById(m_gudModifyById.ToString)
        End If
        Return m_objModifyBy
    End Function

    Private m_objAccount As Account
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccount As New Accounts()
            m_objAccount = objAccount.GetById(m_gudAccountId.ToString)
        End If
        Return m_objAccount
    End Function

    ''' <summary>
    ''' Lets base-class code assign a primary key without knowing this type's property name; the
    ''' value lands in ProjectTypeId.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        ProjectTypeId = PKId
    End Sub

    ''' <summary>
    ''' Always returns a new ProjectType. The instance is passed to the inherited Clone only when
    ''' bClone is True; otherwise the caller gets a blank record with the constructor defaults.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object

        Dim objProjectType As New ProjectType()

        If bClone = True Then
            Clone(objProjectType)
        End If

        Return objProjectType
    End Function

    ''' <summary>
    ''' Returns the name of the collection class defined below in this file.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "ProjectTypes"
    End Function

    ''' <summary>
    ''' The table and key-column names are stored in base-class fields, so every instance points at
    ''' tblProjectType keyed by ProjectTypeId before any base method runs.
    ''' </summary>
    Public Sub New()

        m_strTableName = "tblProjectType"
        m_strPrimaryFieldName = "ProjectTypeId"
    End Sub

End Class

Public Class ProjectTypes
    Inherits BaseTable

    Public Sub New()
        ' Hands a blank ProjectType to BaseTable; the queries below read their table name through
        ' objBaseRecordObject.
        MyBase.New(New ProjectType())

    End Sub

    ''' <summary>
    ''' Builds and runs a SELECT, returning the first table from GetDataSet. String filters apply
    ''' when non-empty, intID only when above 0, and dates only when not #1/1/1900#. Example with
    ''' strName "x", gudAccountId "A" and all else default: SELECT * FROM T where T.Name like '%x%'
    ''' and T.AccountId = 'A' and T.StatusId &lt;&gt; the fixed status, ORDER BY T.CreationDate
    ''' DESC.
    ''' </summary>
    Public Function GetProjectTypeDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudProjectTypeId As String = "", Optional ByVal intID As Integer = 0, Optional ByVal strName As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable

        Dim sSQL As String = " SELECT "
        Dim strTable As String = objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""
        Dim i As Integer
        Dim strFld As String
        Dim strJ As String

        ' Without a column list, every column is selected. Otherwise the columns are joined with
        ' commas and FROM follows the last one, so a strfield that is not Nothing needs at least
        ' one element for the statement to contain a FROM.
        If strfield Is Nothing Then
            sSQL = sSQL & " * FROM " & objBaseRecordObject.GetTableName
        Else
            i = 0
            For Each strFld In strfield
                If i = strfield.Count - 1 Then
                    sSQL = sSQL & strFld & " FROM " & objBaseRecordObject.GetTableName
                Else
                    sSQL = sSQL & strFld & ", "
                End If
                i = i + 1
            Next
        End If

        ' Join clauses are appended verbatim between the FROM table and the WHERE, so each must be
        ' a complete SQL fragment.
        If Not (strJoin Is Nothing) Then
            For Each strJ In strJoin
                sSQL = sSQL & " " & strJ
            Next
        End If
        If gudProjectTypeId.Length > 0 Then
            ' The IIf prefix adds and only once a condition already exists. Single quotes in the
            ' value are doubled so it stays inside its SQL string literal.
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ProjectTypeId = '" & gudProjectTypeId.Replace("'", "''") & "'"
        End If

        If intID > 0 Then
            ' The integer is concatenated directly, without quotes.
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ID = " & intID & ""
        End If

        If strName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".Name like '%" & strName.Replace("'", "''") & "%'"
        End If

        If gudStatusId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusId = '" & gudStatusId.Replace("'", "''") & "'"
        End If

        If dtStatusChangeDate <> #1/1/1900# Then
            ' Dates are formatted by Utilities.SqlDate and compared for exact equality, not as a
            ' range.
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".CreatedById = '" & gudCreatedById.Replace("'", "''") & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ModifyById = '" & gudModifyById.Replace("'", "''") & "'"
        End If

        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AccountId = '" & gudAccountId.Replace("'", "''") & "'"
        End If


        If strStatus.Length > 0 Then
            ' The Status and Account text filters match by name through a subquery on tblStatus or
            ' tblAccount, so a partial name can select several ids.
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & strStatus.Replace("'", "''") & "%')"
        End If


        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & strAccount.Replace("'", "''") & "%')"
        End If


        ' On by default and appended after every other filter, this excludes the one fixed
        ' StatusId; pass False to include those rows.
        If bWithOutDelete = True Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' where is added only when some condition exists; each condition in strWhere already
        ' starts with a space.
        sSQL += IIf(strWhere = "", "", " where") & strWhere
        sSQL = sSQL & " ORDER BY " & strTable & ".CreationDate  DESC"
        ' Assigning to the function name returns Tables(0) from the inherited GetDataSet.
        GetProjectTypeDataTable = GetDataSet(sSQL).Tables(0)

    End Function

    ''' <summary>
    ''' Uses the same filters and ordering as GetProjectTypeDataTable, but always selects every
    ''' column with no joins and returns whatever the inherited Search yields for the SQL.
    ''' </summary>
    Public Function GetProjectTypes(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudProjectTypeId As String = "", Optional ByVal intID As Integer = 0, Optional ByVal strName As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList

        Dim sSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTable As String = objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""

        If gudProjectTypeId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ProjectTypeId = '" & gudProjectTypeId.Replace("'", "''") & "'"
        End If

        If intID > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ID = " & intID & ""
        End If

        If strName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".Name like '%" & strName.Replace("'", "''") & "%'"
        End If

        If gudStatusId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusId = '" & gudStatusId.Replace("'", "''") & "'"
        End If

        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".CreatedById = '" & gudCreatedById.Replace("'", "''") & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ModifyById = '" & gudModifyById.Replace("'", "''") & "'"
        End If

        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AccountId = '" & gudAccountId.Replace("'", "''") & "'"
        End If


        If strStatus.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & strStatus.Replace("'", "''") & "%')"
        End If


        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & strAccount.Replace("'", "''") & "%')"
        End If


        If bWithOutDelete = True Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        sSQL += IIf(strWhere = "", "", " where") & strWhere
        sSQL = sSQL & " ORDER BY " & strTable & ".CreationDate  DESC"
        Return Search(sSQL)



    End Function


    ''' <summary>
    ''' Returns True when at least one row in the given account has this ID and a StatusId other
    ''' than the fixed one.
    ''' </summary>
    Function IDCheck(ByVal nID As Integer, ByVal strAccountId As String) As Boolean

        Dim arrProjectTypes As New ArrayList()
        Dim sSQL As String = " Select * from " & objBaseRecordObject.GetTableName() & _
                                " where ID = " & nID.ToString & _
                               " and statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' " & _
                               " and AccountId = '" & strAccountId.ToString.Replace("'", "''") & "'"

        arrProjectTypes = Search(sSQL)

        If arrProjectTypes.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the highest ID in the account, ignoring rows with the fixed status. isnull turns an
    ''' empty set into 0, so IDs 3 and 7 give 7, and no rows give 0.
    ''' </summary>
    Function IDCheck(ByVal strAccountId As String) As Integer

        Dim sSQL As String = " Select isnull(MAX(ID),0) AS ID  from " & objBaseRecordObject.GetTableName() & _
                               " where statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' " & _
                               " and AccountId = '" & strAccountId.ToString.Replace("'", "''") & "'"


        ' Reads the single aggregate row; the implicit return converts the value to Integer.
        IDCheck = GetDataSet(sSQL).Tables(0).Rows(0).Item("ID")

    End Function

End Class
