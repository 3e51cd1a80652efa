''' <summary>
''' Pairs a table-level class that queries and deletes billing rate type rows with the record class
''' for one row. BillingRateTypes passes a new BillingRateType to BaseTable and reads table and key
''' names from objBaseRecordObject. Its query methods filter by id and by a Name substring and sort
''' by Name. BillingRateType holds the id and name, exposes its key to base code through SetId, and
''' names its collection class through GetTableLevelClassName.
''' </summary>
Public Class BillingRateTypes
    Inherits BaseTable

	Public Sub New()
            MyBase.New(New BillingRateType())
	End Sub

	''' <summary>
	''' Builds the same text as the other table classes. For a table named T with strfield {"Name"},
	''' no joins, empty id and name "Day", the result is " SELECT Name FROM T where  T.Name like
	''' '%Day%' ORDER BY T.Name ".
	''' </summary>
	Public Overloads Function GetBillingRateTypeDataTable(Optional ByVal gudBillingRateTypeId As String = "", Optional ByVal strName As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim strSQL As String = " SELECT "
        Dim strTableName As String = Me.objBaseRecordObject.GetTableName
        Dim strWhere As String = ""

        If strfield Is Nothing Then
            strSQL = strSQL & " * FROM " & Me.objBaseRecordObject.GetTableName
        Else
            Dim intCounter As Integer = 0, strFieldName As String
            For Each strFieldName In strfield
                If intCounter = strfield.Count - 1 Then
                    strSQL += strFieldName & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSQL += strFieldName & ", "
                End If
                intCounter += 1
            Next
        End If

        If strJoin IsNot Nothing Then
            For Each strJoinSQL As String In strJoin
                strSQL += " " & strJoinSQL
            Next
        End If

        If gudBillingRateTypeId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".BillingRateTypeId = '" & Replace(gudBillingRateTypeId, "'", "''") & "'"
        End If
        If strName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If

        ' With both filters, strWhere reads " T.BillingRateTypeId = 'x' and  T.Name like '%y%'".
        ' With neither, no where keyword is written at all.
        strSQL += IIf(strWhere = "", "", " where") & strWhere
        strSQL += " ORDER BY " & strTableName & ".Name "
        GetBillingRateTypeDataTable = GetDataSet(strSQL).Tables(0)
    End Function

	''' <summary>
	''' The same filters as the DataTable version, but always selecting every column and returning
	''' the ArrayList that Search produces.
	''' </summary>
	Public Function GetBillingRateTypes(Optional ByVal gudBillingRateTypeId As String = "", Optional ByVal strName As String = "") As ArrayList
        Dim strSQL As String
        Dim strTableName As String
        Dim strWhere As String

        strSQL = " SELECT * FROM " & Me.objBaseRecordObject.GetTableName
	    strTableName = Me.objBaseRecordObject.GetTableName
	    strWhere = ""

        If gudBillingRateTypeId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".BillingRateTypeId = '" & Replace(gudBillingRateTypeId, "'", "''") & "'"
        End If
        If strName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If

        strSQL += IIf(strWhere = "", "", " where") & strWhere
        strSQL += " ORDER BY " & strTableName & ".Name "

        GetBillingRateTypes = Search(strSQL)
    End Function

    ''' <summary>
    ''' The column in the WHERE comes from GetPrimaryFieldName, which is the key name set in the
    ''' record constructor below.
    ''' </summary>
    Public Function DeleteBillingRateType(ByVal gudBillingRateTypeId As String) As Boolean
        Dim strSQL As String
        strSQL = " Delete from " & objBaseRecordObject.GetTableName & _
            " where " & objBaseRecordObject.GetPrimaryFieldName & " = '" & Replace(gudBillingRateTypeId, "'", "''") & "'"
        DeleteBillingRateType = ExecuteSQL(strSQL)
    End Function
End Class

Public Class BillingRateType
    Inherits BaseRecord

	''' <summary>
	''' Guid defaults to Guid.Empty until SetId or the property assigns a value.
	''' </summary>
	Private m_gudBillingRateTypeId As Guid
	Private m_strName As String = ""

	Public Sub New()
		MyBase.New()

		' These names are set after MyBase.New, so they replace anything the base constructor
		' leaves.
		Me.m_strTableName = "tblBillingRateType"
		Me.m_strPrimaryFieldName = "BillingRateTypeId"
	End Sub

	Public Property BillingRateTypeId() As Guid
		Get
			BillingRateTypeId = Me.m_gudBillingRateTypeId
		End Get
		Set(value As Guid)
			Me.m_gudBillingRateTypeId = value
		End Set
	End Property

	Public Property Name() As String
		Get
			Name = Me.m_strName
		End Get
		Set(value As String)
			Me.m_strName = value
		End Set
	End Property

	''' <summary>
	''' Lets BaseRecord code assign the key without knowing this class's property name.
	''' </summary>
	Public Overrides Sub SetId(PKId As System.Guid)
		BillingRateTypeId = PKId
	End Sub


    ''' <summary>
    ''' With bClone False the result is a blank BillingRateType, not a copy of this record's values.
    ''' Only the True path runs the inherited Clone on it.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objNew As New BillingRateType

        If bClone Then
            ' Clone takes a BaseRecord, so the new object is passed as that type and cast back.
            ' DirectCast throws InvalidCastException if temp no longer holds a BillingRateType.
            Dim temp = CType(objNew, BaseRecord)
            Clone(temp)
            objNew = DirectCast(temp, BillingRateType)
        End If


        Return objNew
    End Function

    ''' <summary>
    ''' The literal must match the table-level class name declared earlier in this file, so renaming
    ''' that class means updating this string.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "BillingRateTypes"
    End Function
End Class
