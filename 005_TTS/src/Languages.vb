Imports TTS
Imports Encryption
Imports System.Data.SqlClient

Namespace Global.TTS
''' <summary>
''' Record class for one row of tblLanguage. The constructor sets the table name and the primary-key
''' column name in the BaseRecord fields. Languages reads those names back through GetTableName and
''' GetPrimaryFieldName to build its SQL.
''' </summary>
Public Class Language
    Inherits BaseRecord

    #Region "Attributes"
    Private m_gudLanguageId As System.Guid
    Private m_strName As String = ""
    Private m_strCulture As String = ""

    #End Region

    #Region "Properties"
    Public Property LanguageId() As System.Guid
        Get
            Return m_gudLanguageId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudLanguageId = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal Value As String)
            m_strName = Value
        End Set
    End Property

    Public Property Culture() As String
        Get
            Return m_strCulture
        End Get
        Set(ByVal Value As String)
            m_strCulture = Value
        End Set
    End Property

    #End Region

    #Region "Methods"

    ''' <summary>
    ''' Stores the supplied key in LanguageId, so BaseRecord code that assigns a primary key through
    ''' SetId fills this property.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        LanguageId = PKId
    End Sub

    '************************************************************************
    '* Purpose: Return a copy of the object.
    '************************************************************************
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        ' Always returns a new Language. Clone is called only when bClone is True; otherwise the
        ' result keeps the defaults: an empty Guid and empty Name and Culture.
        Dim objLanguage As TTS.Language = New TTS.Language()
        If (bClone) Then
            Me.Clone(objLanguage)
        End If
        Return objLanguage
    End Function

    #End Region

    #Region "Select"

    Public Overrides Function GetTableLevelClassName() As String
        Return "Languages"
    End Function

    Public Sub New()
        MyBase.New()

        ' Assigned after MyBase.New, so these values replace anything the base constructor set.
        m_strTableName = "tblLanguage"
        m_strPrimaryFieldName = "LanguageId"
    End Sub


    #End Region

End Class

''' <summary>
''' Table-level class. The Language passed to BaseTable becomes objBaseRecordObject, the source of
''' the table and key names used below.
''' </summary>
Public Class Languages
    Inherits BaseTable

    Public Sub New()
        MyBase.New(New TTS.Language())
    End Sub

    '******************************************************************************
    '* Purpose: Return all the LanguageRecords
    '******************************************************************************
    Public Function GetLanguageDataTable(Optional ByVal gudLanguageId As String = "", Optional ByVal strName As String = "", Optional ByVal strfield As String() = Nothing, Optional ByVal strJoin As String() = Nothing, Optional ByVal strCulture As String = "") As DataTable
        Dim strSQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""

        ' With no field list the query selects *. Otherwise the names are joined with ", " and
        ' FROM is added after the last one, so {"Name","Culture"} gives " SELECT Name, Culture
        ' FROM tblLanguage".
        If strfield Is Nothing Then
            strSQL = strSQL & " * FROM " & objBaseRecordObject.GetTableName()
        Else
            Dim strField1 As String
            Dim intCount As Integer = 0
            For Each strField1 In strfield
                If intCount = strfield.Count - 1 Then
                    strSQL = strSQL & strField1 & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSQL = strSQL & strField1 & ", "
                End If
                intCount = intCount + 1
            Next
        End If

        ' Join clauses are appended verbatim, each after a space, between FROM and WHERE.
        If Not strJoin Is Nothing Then
            Dim strJoin1 As String
            For Each strJoin1 In strJoin
                strSQL = strSQL & " " & strJoin1
            Next
        End If

        ' An empty argument adds no filter. Filters are joined with " and ", and single quotes are
        ' doubled. The id must match exactly, while Name and Culture match any value containing
        ' the text.
        If gudLanguageId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".LanguageId = '" & gudLanguageId.Replace("'", "''") & "'"
        End If


        If strName.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".Name like '%" & strName.Replace("'", "''") & "%'"
        End If

        If strCulture.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".Culture like '%" & strCulture.Replace("'", "''") & "%'"
        End If

        ' " where" is added only if some filter was set, and rows are always ordered by Name.
        ' Example: strName "Eng" with no other arguments gives " SELECT * FROM tblLanguage where
        ' tblLanguage.Name like '%Eng%' ORDER BY tblLanguage.Name ".
        strSQL = strSQL & IIf(strWhere = "", "", " where") & strWhere
        strSQL = strSQL & " ORDER BY " & strTableName & ".Name "

        Dim sdtDataTable As DataTable

        ' Only the first table of the returned DataSet is used.
        sdtDataTable = GetDataSet(strSQL).Tables(0)

        Return sdtDataTable

    End Function

    ''' <summary>
    ''' Uses the same filters and ordering as GetLanguageDataTable, but always selects * with no
    ''' joins and returns the ArrayList from BaseTable.Search instead of a DataTable.
    ''' </summary>
    Public Function GetLanguages(Optional ByVal gudLanguageId As String = "", Optional ByVal strName As String = "", Optional ByVal strCulture As String = "") As ArrayList
        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""

        If gudLanguageId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".LanguageId = '" & gudLanguageId.Replace("'", "''") & "'"
        End If


        If strName.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".Name like '%" & strName.Replace("'", "''") & "%'"
        End If

        If strCulture.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".Culture like '%" & strCulture.Replace("'", "''") & "%'"
        End If

        strSQL = strSQL & IIf(strWhere = "", "", " where") & strWhere
        strSQL = strSQL & " ORDER BY " & strTableName & ".Name "

        Dim arlLanguages As Collections.ArrayList = Search(strSQL)

        Return arlLanguages

    End Function

    Public Function DeleteLanguage(ByVal gudLanguageId As String) As Boolean
        ' Deletes by primary key, doubling single quotes in the id, and returns the Boolean from
        ' ExecuteSQL.
        Dim strSQL As String = " Delete from " & objBaseRecordObject.GetTableName() & " where " & objBaseRecordObject.GetPrimaryFieldName() & " = '" & gudLanguageId.Replace("'", "''") & "'"
        Return ExecuteSQL(strSQL)
    End Function

End Class
End Namespace
