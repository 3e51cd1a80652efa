' Maps one row of tblCompanyOwnLogo, an image byte array tied to an account, and provides a table
' class that reads and deletes such rows with SQL text. CompanyOwnLogo holds the column values and
' loads its Account on demand. CompanyOwnLogos builds SELECT statements from optional filters and
' passes them to GetDataSet or Search. It also builds a DELETE keyed on the primary field name.
' The string filters must not be Nothing, because the code reads each one's Length.
Imports System.Security.Cryptography
Imports TTSL
Public Class CompanyOwnLogo
    Inherits BaseRecord
    Dim m_gudCompanyOwnLogoId As Guid
    Dim m_Picture As Byte()
    Dim m_gudAccountId As Guid
    ''' <summary>
    ''' Cache for Account(); it stays Nothing until the first call.
    ''' </summary>
    Dim m_objAccount As Account

    Public Sub New()
        ' Sets the table and primary key column for this record type.
        m_strTableName = "tblCompanyOwnLogo"
        m_strPrimaryFieldName = "CompanyOwnLogoId"
    End Sub

    Public Property CompanyOwnLogoId() As System.Guid
        Get
            Return m_gudCompanyOwnLogoId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudCompanyOwnLogoId = Value
        End Set
    End Property

    Public Property Picture() As Byte()
        Get
            Return m_Picture
        End Get
        Set(ByVal Value As Byte())
            m_Picture = Value
        End Set
    End Property

    Public Property AccountId() As System.Guid
        Get
            Return m_gudAccountId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudAccountId = Value
        End Set
    End Property

    ''' <summary>
    ''' Loads the owning account by AccountId on the first call and caches it, so setting AccountId
    ''' afterwards does not change what this returns.
    ''' </summary>
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
        End If
        Return m_objAccount
    End Function

    ''' <summary>
    ''' Routes the generic key assignment to CompanyOwnLogoId.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        CompanyOwnLogoId = PKId
    End Sub

    ''' <summary>
    ''' Returns a fresh CompanyOwnLogo; Clone is called on it only when bClone is True, otherwise
    ''' the new object keeps its constructor defaults.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objCompanyOwnLogo As New CompanyOwnLogo
        If bClone = True Then
            Clone(objCompanyOwnLogo)
        End If
        Return objCompanyOwnLogo
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        Return "CompanyOwnLogos"
    End Function
End Class

Public Class CompanyOwnLogos
    Inherits BaseTable

    Sub New()
        MyBase.New(New CompanyOwnLogo)
    End Sub

    Public Function GetCompanyOwnLogoDataTable(Optional ByVal gudCompanyOwnLogoId As String = "", Optional ByVal gudAccountId As String = "",
                                         Optional ByVal strAccount As String = "",
                                         Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As System.Data.DataTable
        Dim strSql = " SELECT "
        Dim strTableName = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
        Dim intCounter As Integer
        Dim strFieldItem As String
        Dim strJoinStatement As String
        ' With no field list, every column is selected; otherwise the fields are joined with
        ' commas and FROM follows the last one, e.g. {"Picture","AccountId"} gives " SELECT
        ' Picture, AccountId FROM <table>".
        If strfield Is Nothing Then
            strSql += " * FROM " & objBaseRecordObject.GetTableName
        Else
            intCounter = 0
            For Each strFieldItem In strfield
                If intCounter = strfield.Count - 1 Then
                    strSql += strFieldItem & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSql += strFieldItem & ", "
                End If
                intCounter += 1
            Next
        End If
        ' Join clauses are appended verbatim after FROM and before WHERE, so the fields and
        ' filters can refer to the joined tables.
        If strJoin IsNot Nothing Then
            For Each strJoinStatement In strJoin
                strSql += " " & strJoinStatement
            Next
        End If
        ' Each non-empty filter adds one condition, joined to the others by "and", with single
        ' quotes doubled inside the literal.
        If gudCompanyOwnLogoId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".CompanyOwnLogoId = '" & gudCompanyOwnLogoId.Replace("'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId = '" & gudAccountId.Replace("'", "''") & "'"
        End If
        ' Matches logos whose account name contains the given text anywhere.
        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & strAccount.Replace("'", "''") & "%')"
        End If
        ' Example: passing only gudAccountId = "x" yields "... FROM <table> where
        ' <table>.AccountId = 'x'"; with no filters, no where clause is added and all rows are
        ' returned.
        strSql += IIf(strWhere = "", "", " where") & strWhere
        ' Only the first table of the returned DataSet is used.
        GetCompanyOwnLogoDataTable = GetDataSet(strSql).Tables(0)
        Return GetCompanyOwnLogoDataTable
    End Function

    ''' <summary>
    ''' Uses the same filters as GetCompanyOwnLogoDataTable but always selects all columns with no
    ''' joins, and returns the rows through Search as an ArrayList.
    ''' </summary>
    Public Function GetCompanyOwnLogos(Optional ByVal gudCompanyOwnLogoId As String = "",
                                 Optional ByVal gudAccountId As String = "", Optional ByVal strAccount As String = "") As System.Collections.ArrayList
        Dim strSql = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTableName = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
        If gudCompanyOwnLogoId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".CompanyOwnLogoId = '" & gudCompanyOwnLogoId.Replace("'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId = '" & gudAccountId.Replace("'", "''") & "'"
        End If
        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & strAccount.Replace("'", "''") & "%')"
        End If
        strSql += IIf(strWhere = "", "", " where") & strWhere
        Return Search(strSql)
    End Function

    ''' <summary>
    ''' Deletes by the primary key column; the Boolean is whatever ExecuteSQL reports.
    ''' </summary>
    Public Function DeleteCompanyOwnLogo(ByVal gudCompanyOwnLogoId As String) As Boolean
        Dim strSql As String
        strSql = " Delete from " & objBaseRecordObject.GetTableName _
        & " where " & objBaseRecordObject.GetPrimaryFieldName & " = '" & gudCompanyOwnLogoId.Replace("'", "''") & "'"
        Return ExecuteSQL(strSql)
    End Function
End Class
