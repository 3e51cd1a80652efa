' Maps database rows onto a record object's public properties by reflection, for subclasses that
' supply a table name and a primary field name. SetValues copies same-named columns from a
' SqlDataReader or DataRow into writable properties, and Clone, ToString and Equals walk the same
' TypeDescriptor property list. Validate loads per-column length and null rules through
' GetColumnCollection and checks each property against them. GetId, GetIdGuid, Validate and
' GetColumnCollection all read m_strTableName and m_strPrimaryFieldName, so a subclass must set
' both before calling them. Problems are reported as TSError items carried inside a TSException.
Imports TTS
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.ComponentModel


Namespace Global.TTS
Public MustInherit Class BaseRecord

	''' <summary>
	''' Must equal the name of a property on the subclass, because GetId and GetIdGuid look the
	''' value up by this name.
	''' </summary>
	Protected m_strPrimaryFieldName As String
	Protected m_strTableName As String
	''' <summary>
	''' DateTime.MinValue in the sortable "s" format; Validate treats a Date property with this
	''' value as blank.
	''' </summary>
	Private Const strDEFAULT_DATE As String = "0001-01-01T00:00:00"
	Private Const nZERO As Integer = 0

	Public MustOverride Function _
		GetTableLevelClassName() As String


	Public MustOverride Function _
		Copy(Optional ByVal bClone As Boolean = False) As Object

	Protected Sub New()
		
	End Sub


	Public Function GetTableName() As String
		Return Me.m_strTableName
	End Function


	Public Function GetPrimaryFieldName() As String

		Return Me.m_strPrimaryFieldName
	End Function

	''' <summary>
	''' The property value is converted to Long implicitly; if no property has the primary field
	''' name, the lookup yields no descriptor and the call fails.
	''' </summary>
	Public Overridable Function GetId() As Long
		Dim strPrimaryFieldName As String
		Dim objPropertyDescriptorCollection As PropertyDescriptorCollection
		Dim lngId As Long

		objPropertyDescriptorCollection = Me.GetProperties()
		strPrimaryFieldName = Me.m_strPrimaryFieldName
			lngId = objPropertyDescriptorCollection.Item(strPrimaryFieldName).GetValue(Me)

		Return lngId

	End Function

	''' <summary>
	''' Returning Nothing from a Guid function gives Guid.Empty, so a missing value comes back as an
	''' all-zero Guid rather than a null.
	''' </summary>
	Public Overridable Function GetIdGuid() As System.Guid
		Dim strPrimaryFieldName As String
		Dim objPropertyDescriptorCollection As PropertyDescriptorCollection
		Dim objId As Object

		objPropertyDescriptorCollection = Me.GetProperties()
		strPrimaryFieldName = Me.m_strPrimaryFieldName
		objId = objPropertyDescriptorCollection.Item(strPrimaryFieldName).GetValue(Me)

		If objId Is Nothing Then
			Return Nothing
		Else
			Return CType(objId, System.Guid)
		End If


	End Function

	''' <summary>
	''' The base version does nothing; a subclass overrides it to store the key in its own primary
	''' property.
	''' </summary>
	Public Overridable Sub SetId(ByVal Id As Long)

	End Sub

	Public Overridable Sub SetId(ByVal Id As System.Guid)

	End Sub

	''' <summary>
	''' Expects the reader to be positioned on a row. Each writable property is filled from the
	''' column of the same name, and a DBNull column leaves the property unchanged. A Nothing reader
	''' makes the loop do nothing.
	''' </summary>
	Public Sub SetValues(ByVal drDataReader As SqlDataReader)
		Dim i As Integer
		Dim aryErrors As New ArrayList
		Dim objPropertyDescriptorCollection As PropertyDescriptorCollection
		objPropertyDescriptorCollection = Me.GetProperties()
		For i = 0 To objPropertyDescriptorCollection.Count - 1
			Dim strPropertyName As String
			strPropertyName = objPropertyDescriptorCollection(i).Name

			' The first failing property throws at once, so the TSException holds exactly one
			' error; a column missing from the reader also lands in the general handler.
			Try
				If Not drDataReader Is Nothing Then
					If ((Not objPropertyDescriptorCollection(i).IsReadOnly) _
					  AndAlso Not (drDataReader(strPropertyName) Is System.DBNull.Value)) Then
						objPropertyDescriptorCollection(i).SetValue(Me, drDataReader(strPropertyName))
					End If
				End If
			Catch ex As InvalidCastException
				Dim objError As New TSError
				objError.ErrorId = 1
				objError.Title = "InvalidCastException"
				objError.ClassName = Me.GetType.ToString
				objError.FieldName = strPropertyName
				' Reports the property's current value, not the column value that failed to
				' convert.
				objError.ProvidedValue = CType(objPropertyDescriptorCollection(strPropertyName).GetValue(Me), String)
				objError.Description = "Method 'SetValues()'" & vbNewLine
				objError.Description = objError.Description & _
				  "The message returned from System is:" & vbNewLine
				objError.Description = objError.Description & ex.Message

				aryErrors.Add(objError)

				Throw New TSException(aryErrors)
			Catch ex As Exception
				Dim objError As New TSError
				objError.ErrorId = 1
				objError.Title = "Unknown Exception"
				objError.ClassName = Me.GetType.ToString
				objError.FieldName = strPropertyName
				objError.ProvidedValue = CType(objPropertyDescriptorCollection(strPropertyName).GetValue(Me), String)
				objError.Description = "Method 'SetValues()'" & vbNewLine
				objError.Description = objError.Description & _
				  "The message returned from System is:" & vbNewLine
				objError.Description = objError.Description & ex.Message

				aryErrors.Add(objError)

				Throw New TSException(aryErrors)
			End Try
		Next
	End Sub

	''' <summary>
	''' Same mapping as the reader overload, but the row is not checked for Nothing.
	''' </summary>
	Public Sub SetValues(ByVal row As DataRow)
		Dim i As Integer
		Dim aryErrors As New ArrayList
		Dim objPropertyDescriptorCollection As PropertyDescriptorCollection
		objPropertyDescriptorCollection = Me.GetProperties()
		For i = 0 To objPropertyDescriptorCollection.Count - 1
			Dim strPropertyName As String
			strPropertyName = objPropertyDescriptorCollection(i).Name
			Try
				If ((Not objPropertyDescriptorCollection(i).IsReadOnly) AndAlso Not (row(strPropertyName) Is System.DBNull.Value)) Then
					objPropertyDescriptorCollection(i).SetValue(Me, row(strPropertyName))
				End If
			Catch ex As InvalidCastException
				Dim objError As New TSError
				objError.ErrorId = 1
				objError.Title = "InvalidCastException"
				objError.ClassName = Me.GetType.ToString
				objError.FieldName = strPropertyName
				objError.ProvidedValue = CType(objPropertyDescriptorCollection(strPropertyName).GetValue(Me), String)
				objError.Description = "Method 'SetValues()'" & vbNewLine
				objError.Description = objError.Description & _
				  "The message returned from System is:" & vbNewLine
				objError.Description = objError.Description & ex.Message

				aryErrors.Add(objError)

				Throw New TSException(aryErrors)
			Catch ex As Exception
				Dim objError As New TSError
				objError.ErrorId = 1
				objError.Title = "Unknown Exception"
				objError.ClassName = Me.GetType.ToString
				objError.FieldName = strPropertyName
				objError.ProvidedValue = CType(objPropertyDescriptorCollection(strPropertyName).GetValue(Me), String)
				objError.Description = "Method 'SetValues()'" & vbNewLine
				objError.Description = objError.Description & _
				  "The message returned from System is:" & vbNewLine
				objError.Description = objError.Description & ex.Message

				aryErrors.Add(objError)

				Throw New TSException(aryErrors)
			End Try
		Next
	End Sub


	''' <summary>
	''' The indexes of this collection are what Clone and the loops in the other methods step
	''' through.
	''' </summary>
	Public Function GetProperties() As PropertyDescriptorCollection
		Return TypeDescriptor.GetProperties(Me)
	End Function

	''' <summary>
	''' Both descriptor collections come from Me, so objNew must be of the same runtime type for the
	''' setters to apply. Values are assigned as they are, so reference-typed properties end up
	''' shared between the two objects.
	''' </summary>
	Protected Sub Clone(ByRef objNew As BaseRecord)

		Dim i As Integer
		Dim strName As String
		Dim objPropertiesOld As PropertyDescriptorCollection
		Dim objPropertiesNew As PropertyDescriptorCollection
		objPropertiesOld = GetProperties()
		objPropertiesNew = GetProperties()
		For i = 0 To objPropertiesOld.Count - 1
			strName = objPropertiesOld.Item(i).Name
			If Not objPropertiesOld.Item(i).IsReadOnly Then
				objPropertiesNew(i).SetValue(objNew, _
					objPropertiesOld.Item(strName).GetValue(Me))
			End If
		Next

	End Sub

	''' <summary>
	''' Unlike SetValues, every failing property is collected before a single exception is thrown.
	''' </summary>
	Public Sub Validate()
		Dim aryErrors As New ArrayList

		Dim i As Integer
		Dim j As Integer
		Dim k As Integer
		Dim objPropertiesBO As PropertyDescriptorCollection
		objPropertiesBO = TypeDescriptor.GetProperties(Me)
		j = objPropertiesBO.Count
		Dim objColumnCollection As Hashtable
		objColumnCollection = Me.GetColumnCollection
		Dim objColumn As ColumnAttribute
		For i = 0 To j - 1
			Dim s As String
			s = objPropertiesBO(i).Name
			objColumn = New ColumnAttribute
			' Every property name is expected to have a row in the column mapping.
			objColumn = objColumnCollection.Item(s)
			If objPropertiesBO(s).PropertyType.ToString = "System.String" Then
				' Length is measured after trimming; with ColumnLength 10, "  abcdefghijk " trims
				' to 11 characters and gives error 2.
				If Len(Trim(objPropertiesBO(i).GetValue(Me))) > objColumn.ColumnLength Then
					Dim objError As New TSError
					objError.ErrorId = 2
					objError.Title = "Length Overflow"
					objError.ClassName = Me.GetType.ToString
					objError.FieldName = s
					objError.ProvidedValue = CType(objPropertiesBO(i).GetValue(Me), String)
					objError.Description = "Maximum " & objColumn.ColumnLength.ToString _
					  & " characters allowed."
					aryErrors.Add(objError)
				End If
			End If
			' A NullAllowed of 0 marks the column as required.
			If objColumn.NullAllowed = 0 Then
				Dim ds As New DataSet()
				Dim nRowsAffected As Integer
				' The table is loaded only so the column's ReadOnly flag can be read; read-only
				' columns are skipped by the required check.
				Dim sql As String = "Select * from " & m_strTableName & " where " & m_strPrimaryFieldName + "= 1"
				Dim dt As DataTable
				Dim adpt As New SqlDataAdapter(sql, New SqlConnection(Utilities.GetConnectionString))
				nRowsAffected = adpt.Fill(ds, m_strTableName)
				dt = ds.Tables(0)
				If Not dt.Columns.Item(s).ReadOnly Then
					' A value counts as blank if it is numeric and equals 0, is empty after
					' trimming, or matches the default date; an Integer of 0 or a Date of
					' DateTime.MinValue both give error 3.
					If (IsNumeric(objPropertiesBO(s).GetValue(Me)) AndAlso objPropertiesBO(s).GetValue(Me) = nZERO) _
					  OrElse (Len(Trim(objPropertiesBO(s).GetValue(Me))) = 0) _
					  OrElse (If(TypeOf objPropertiesBO(s).GetValue(Me) Is Date, CDate(objPropertiesBO(s).GetValue(Me)).ToString("s"), objPropertiesBO(s).GetValue(Me).ToString) = strDEFAULT_DATE) Then
						Dim objError As New TSError
						objError.ErrorId = 3
						objError.Title = "Value Required"
						objError.ClassName = Me.GetType.ToString
						objError.FieldName = s
						objError.ProvidedValue = "NULL"
						objError.Description = "Cannot insert blank for required field."
						aryErrors.Add(objError)
					End If
				End If
			End If
		Next

		If aryErrors.Count > 0 Then Throw New TSException(aryErrors)

	End Sub

	''' <summary>
	''' Returns a Hashtable from column name to ColumnAttribute for m_strTableName. A duplicate
	''' ColumnName in the mapping makes Hashtable.Add throw.
	''' </summary>
	Private Function GetColumnCollection() As Hashtable
		Dim objConnection As SqlConnection
		Dim objDataReader As SqlDataReader
		Dim sql As String
		Dim h As New Hashtable
		Dim da As SqlDataAdapter

		sql = "Select ColumnName, ColumnLength, NullAllowed From vueColumnTableMapping where TableName = @TableName"
		objConnection = New SqlConnection(Utilities.GetConnectionString)
		Try
			objConnection.Open()
		Catch ex As SqlException
			Throw ex
		End Try

		Dim objCommand As New SqlCommand(sql, objConnection)
		' A Nothing table name is sent as an empty string, which should match no mapping rows and
		' leave the table empty.
		objCommand.Parameters.AddWithValue("@TableName", If(m_strTableName, String.Empty))
		da = New SqlDataAdapter(sql, New SqlConnection(Utilities.GetConnectionString))
		' CloseConnection ties the connection to the reader, so closing the reader in the Finally
		' block also closes the connection.
		objDataReader = objCommand.ExecuteReader(CommandBehavior.CloseConnection)
		Try
		While objDataReader.Read()
			Dim columnAtt As New ColumnAttribute
			columnAtt.ColumnName = CType(objDataReader.Item("ColumnName"), String)
			columnAtt.ColumnLength = CType(objDataReader.Item("ColumnLength"), Integer)
			columnAtt.NullAllowed = CType(objDataReader.Item("NullAllowed"), Integer)
			h.Add(objDataReader.Item("ColumnName"), columnAtt)
			columnAtt = Nothing
		End While
		Finally
			objDataReader.Close()
		End Try
		Return h
	End Function

	''' <summary>
	''' Produces the type name followed by vbCr, then one "Name:value" line for each property.
	''' </summary>
	Public Overrides Function ToString() As String
		Dim i As Integer
		Dim j As Integer
		Dim strReturn As String
		strReturn = Me.GetType.ToString & vbCr
		Dim objPropertiesBO As PropertyDescriptorCollection
		objPropertiesBO = GetProperties()
		j = objPropertiesBO.Count
		For i = 0 To j - 1
			Dim s As String
			s = objPropertiesBO(i).Name
			' A property whose value is Nothing is shown as empty text.
			s = s & ":" & Convert.ToString(objPropertiesBO(i).GetValue(Me))
			strReturn = strReturn & s & vbNewLine
		Next
		Return strReturn
	End Function

	''' <summary>
	''' Compares each of Me's properties with the same-named property on objObject using VB
	''' equality. Properties that exist only on objObject are ignored.
	''' </summary>
	Public Overloads Function Equals(ByVal objObject As Object) As Boolean
		Dim objProperties1 As PropertyDescriptorCollection
		Dim objProperties2 As PropertyDescriptorCollection
		objProperties1 = TypeDescriptor.GetProperties(Me)
		objProperties2 = TypeDescriptor.GetProperties(objObject)
		Dim j As Integer = objProperties1.Count
		Dim i As Integer
		For i = 0 To j - 1
			Dim strName As String = objProperties1(i).Name
			Try
				If Not objProperties1(i).GetValue(Me) = objProperties2(strName).GetValue(objObject) Then
					Return False
				End If
			Catch
				Return False
			End Try
		Next
		Return True
	End Function


End Class
End Namespace
