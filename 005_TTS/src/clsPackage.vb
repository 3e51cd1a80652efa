''' <summary>
''' Maps one row of tblPackage, holding a key, two name strings and a user count, and gives query
''' and delete helpers over that table. Packages builds its SQL from the table and key names on
''' objBaseRecordObject. GetPackageDataTable returns a DataTable and accepts an optional field list
''' and join fragments. GetPackages returns the Search result and adds filters for a fixed excluded
''' package and for account type. Both sort by Name.
''' </summary>
Public Class Package
    Inherits BaseRecord

    Private m_gudPackageId As Guid
    Private m_strName As String = ""
    Private m_intNumberOfUser As Integer = 0
    ''' <summary>
    ''' ruName is carried on the record, but none of the Packages filters test it.
    ''' </summary>
    Private m_strruName As String=""
    Sub New()
        MyBase.New()
        m_strTableName = "tblPackage"
        m_strPrimaryFieldName = "PackageId"
    End Sub

    Public Property PackageId() As Guid
        Get
            Return m_gudPackageId
        End Get
        Set(ByVal value As Guid)
            m_gudPackageId = value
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
    Public Property ruName() As String
        Get
            Return m_strruName
        End Get
        Set(ByVal value As String)
            m_strruName = value
        End Set
    End Property

    Public Property NumberOfUser() As Integer
        Get
            Return m_intNumberOfUser
        End Get
        Set(ByVal value As Integer)
            m_intNumberOfUser = value
        End Set
    End Property

    Public Overrides Sub SetId(PKId As Guid)
        PackageId = PKId
    End Sub

    Public Overrides Function Copy(Optional bClone As Boolean = False) As Object
        Dim objNewPackage As New Package
        If bClone Then Clone(objNewPackage)
        Return objNewPackage
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        Return "Packages"
    End Function

End Class

''' <summary>
''' The base is constructed with an empty Package, which sets tblPackage and PackageId as the table
''' and key names for these statements.
''' </summary>
Public Class Packages
    Inherits BaseTable

    Public Sub New()
        MyBase.New(New Package)

    End Sub

    ''' <summary>
    ''' Builds the select list, joins and where clause the same way as the other table classes. It
    ''' then appends ORDER BY Name and returns the first table of GetDataSet.
    ''' </summary>
    Public Function GetPackageDataTable( _
                Optional ByVal gudPackageId As String = "", _
                Optional ByVal strName As String = "", _
                Optional ByVal intNumberOfUser As Integer = 0, _
                Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable

        'the caller class for this function should create a new empty object
        'as target
        Dim strSQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhereClause As String = ""
        Dim Idx As Integer
        If strfield Is Nothing Then
            strSQL = strSQL & " * FROM " & objBaseRecordObject.GetTableName
        Else
            Idx = 0
            For Each field As String In strfield

                If Idx = strfield.Count - 1 Then
                    strSQL = strSQL & field & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSQL = strSQL & field & ", "

                End If
                Idx = Idx + 1
            Next

        End If
        Dim NewField As String
        If Not strJoin Is Nothing Then
            For Each NewField In strJoin

                strSQL = strSQL & " " & NewField
            Next
        End If


        If gudPackageId.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & strTableName & ".PackageId = '" & Replace(gudPackageId, "'", "''") & "'"
        End If

        If strName.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If

        ' Only positive values filter, so a search for packages with zero users cannot be
        ' expressed; 0 or a negative count adds no condition.
        If intNumberOfUser > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            ' The count goes in unquoted as a number, so it needs no quote doubling.
            strWhereClause = strWhereClause & " " & strTableName & ".NumberOfUser = " & intNumberOfUser & ""
        End If

        strSQL = strSQL & IIf(strWhereClause = "", "", " where") & strWhereClause
        ' ORDER BY is added after any where clause and is qualified with the base table name, so
        ' it stays valid when joined tables also have a Name column.
        strSQL = strSQL & " ORDER BY " & strTableName & ".Name "
        GetPackageDataTable = GetDataSet(strSQL).Tables(0)
    End Function

    ''' <summary>
    ''' Shares the PackageId, Name and NumberOfUser filters with GetPackageDataTable. It adds
    ''' BwithoutTrial and gudAccountTypeId, and it always selects * sorted by Name.
    ''' </summary>
    Public Function GetPackages( _
                Optional ByVal gudPackageId As String = "", _
                Optional ByVal strName As String = "", _
                Optional ByVal intNumberOfUser As Integer = 0, _
                Optional ByVal BwithoutTrial As Boolean = False, _
                Optional ByVal gudAccountTypeId As String = "") As ArrayList

        'the caller class for this function should create a new empty object
        'as target
        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhereClause As String = ""

        If gudPackageId.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & strTableName & ".PackageId = '" & Replace(gudPackageId, "'", "''") & "'"
        End If

        If strName.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If

        If intNumberOfUser > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & strTableName & ".NumberOfUser = " & intNumberOfUser & ""
        End If
        If BwithoutTrial Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            ' When BwithoutTrial is True, this excludes the single package whose id is written
            ' into the condition, whatever other filters apply.
            strWhereClause = strWhereClause & " " & strTableName & ".PackageId <> '334cc5cb-9a2e-4e37-8fd9-3611967fb94a'"

        End If
        If gudAccountTypeId.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            ' Filters on an AccountTypeId column of tblPackage that no Package property exposes.
            strWhereClause = strWhereClause & " " & strTableName & ".AccountTypeId = '" & Replace(gudAccountTypeId, "'", "''") & "'"
        End If

        strSQL = strSQL & IIf(strWhereClause = "", "", " where") & strWhereClause
        strSQL = strSQL & " ORDER BY " & strTableName & ".Name "

        Return Search(strSQL)
    End Function

    Public Function DeletePackage(ByVal gudPackageId As String) As Boolean
        Dim strSQLstring As String

        ' Deletes by the primary-key column, with the value quoted and its quotes doubled, and
        ' returns ExecuteSQL's Boolean.
        strSQLstring = " Delete from " & objBaseRecordObject.GetTableName & " where " & objBaseRecordObject.GetPrimaryFieldName & " = '" & Replace(gudPackageId, "'", "''") & "'"
        Return ExecuteSQL(strSQLstring)
    End Function

End Class
