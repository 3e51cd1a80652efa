Imports System.Data.SqlClient

Public Class BaseTable
    Const byENABLED As Byte = 1
    Const byDISABLED As Byte = 2
    Const byDELETED As Byte = 3
    Protected objBaseRecordObject As BaseRecord

    ''' <summary>
    ''' Constructor for BaseTable.
    ''' Sets the database object as per Current tableName  and ColumnVariables.
    ''' </summary>
    ''' <param name="pobjBaseRecordObject">Object that inherits the BaseRecord class.</param>
    Public Sub New(ByVal pobjBaseRecordObject As BaseRecord)
        objBaseRecordObject = pobjBaseRecordObject
    End Sub

    Public Function Search(ByVal strSQL As String) As ArrayList
        Return Search(strSQL, objBaseRecordObject)
    End Function

    ''' <summary>
    ''' Returns the DataSet corresponding to query specified.
    ''' </summary>
    ''' <param name="strSQL">The required SQL Query.</param>
    ''' <returns>The DataSet for the query specified.</returns>
    Public Shared Function GetDataSet(ByVal strSQL As String, ByVal strSql2 As String, ByVal strTableName As String, ByVal strTableName2 As String) As DataSet
        Dim objConnection As New SqlConnection(Utilities.GetConnectionString())
        Dim objCommand As New SqlCommand(strSQL, objConnection)
        Dim objDataAdapter As SqlDataAdapter
        Dim objDataAdapter2 As SqlDataAdapter
        Dim objDataSet As New DataSet()
        Dim objSqlCommandBuilder As SqlCommandBuilder
        Dim objSqlCommandBuilder2 As SqlCommandBuilder
        Dim objCommand2 As SqlCommand
        Try
            ' Create Data Adapter
            objDataAdapter = New SqlDataAdapter(strSQL, objConnection)
            ' Create the SQL Command Builder object.
            objSqlCommandBuilder = New SqlCommandBuilder(objDataAdapter)
            ' Open connection
            objConnection.Open()
            objDataAdapter.Fill(objDataSet, strTableName)

            objCommand2 = New SqlCommand(strSql2, objConnection)
            objDataAdapter2 = New SqlDataAdapter(strSql2, objConnection)
            objSqlCommandBuilder2 = New SqlCommandBuilder(objDataAdapter2)
            objDataAdapter2.Fill(objDataSet, strTableName2)

            ' Close connection
            objConnection.Close()
        Catch eGeneralException As Exception
            Throw eGeneralException
        Finally
            objConnection.Close()
        End Try
        Return objDataSet
    End Function

    ''' <summary>
    ''' Returns the DataSet corresponding to query specified.
    ''' </summary>
    ''' <param name="strSQL">The required SQL Query.</param>
    ''' <returns>The DataSet for the query specified.</returns>
    Public Shared Function GetDataSet(ByVal strSQL As String, ByVal strTableName As String) As DataSet
        Dim objConnection As New SqlConnection(Utilities.GetConnectionString())
        Dim objCommand As New SqlCommand(strSQL, objConnection)
        Dim objDataAdapter As SqlDataAdapter
        Dim objDataSet As New DataSet()
        Dim objSqlCommandBuilder As SqlCommandBuilder
        Try
            ' Create Data Adapter
            objDataAdapter = New SqlDataAdapter(strSQL, objConnection)
            ' Create the SQL Command Builder object.
            objSqlCommandBuilder = New SqlCommandBuilder(objDataAdapter)
            ' Open connection
            objConnection.Open()
            objDataAdapter.Fill(objDataSet, strTableName)
            ' Close connection
            objConnection.Close()
        Catch eGeneralException As Exception
            Throw eGeneralException
        Finally
            objConnection.Close()
        End Try
        Return objDataSet
    End Function

    ''' <summary>
    ''' Returns the DataSet corresponding to query specified.
    ''' </summary>
    ''' <param name="strSQL">The required SQL Query.</param>
    ''' <returns>The DataSet for the query specified.</returns>
    Public Shared Function GetDataSet(ByVal strSQL As String) As DataSet
        Dim objConnection As New SqlConnection(Utilities.GetConnectionString())
        Dim objCommand As New SqlCommand(strSQL, objConnection)
        Dim objDataAdapter As SqlDataAdapter
        Dim objDataSet As New DataSet()
        Dim objSqlCommandBuilder As SqlCommandBuilder
        Try
            ' Create Data Adapter
            objDataAdapter = New SqlDataAdapter(strSQL, objConnection)
            ' Create the SQL Command Builder object.
            objSqlCommandBuilder = New SqlCommandBuilder(objDataAdapter)
            ' Open connection
            objConnection.Open()
            objDataAdapter.Fill(objDataSet)
            ' Close connection
            objConnection.Close()
        Catch eGeneralException As Exception
            Throw eGeneralException
        Finally
            objConnection.Close()
        End Try
        Return objDataSet
    End Function

    Public Shared Function GetDataSet(ByVal strSQL As String, ByVal strSql2 As String, ByVal strSQL3 As String, ByVal strTableName As String, ByVal strTableName2 As String, ByVal strTableName3 As String) As DataSet
        Dim objConnection As New SqlConnection(Utilities.GetConnectionString())
        Dim objCommand As New SqlCommand(strSQL, objConnection)
        Dim objDataAdapter As SqlDataAdapter
        Dim objDataAdapter2 As SqlDataAdapter
        Dim objDataAdapter3 As SqlDataAdapter
        Dim objDataSet As New DataSet()
        Dim objSqlCommandBuilder As SqlCommandBuilder
        Dim objSqlCommandBuilder2 As SqlCommandBuilder
        Dim objSqlCommandBuilder3 As SqlCommandBuilder
        Dim objCommand2 As SqlCommand
        Dim objCommand3 As SqlCommand
        Try
            ' Create Data Adapter
            objDataAdapter = New SqlDataAdapter(strSQL, objConnection)
            ' Create the SQL Command Builder object.
            objSqlCommandBuilder = New SqlCommandBuilder(objDataAdapter)
            ' Open connection
            objConnection.Open()
            objDataAdapter.Fill(objDataSet, strTableName)

            objCommand2 = New SqlCommand(strSql2, objConnection)
            objDataAdapter2 = New SqlDataAdapter(strSql2, objConnection)
            objSqlCommandBuilder2 = New SqlCommandBuilder(objDataAdapter2)
            objDataAdapter2.Fill(objDataSet, strTableName2)

            objCommand3 = New SqlCommand(strSQL3, objConnection)
            objDataAdapter3 = New SqlDataAdapter(strSQL3, objConnection)
            objSqlCommandBuilder3 = New SqlCommandBuilder(objDataAdapter3)
            objDataAdapter3.Fill(objDataSet, strTableName3)
            ' Close connection
            objConnection.Close()
        Catch eGeneralException As Exception
            Throw eGeneralException
        Finally
            objConnection.Close()
        End Try
        Return objDataSet
    End Function

    Public Shared Function Search(ByVal strSQL As String, ByRef objTargetObject As BaseRecord) As ArrayList

        Dim objDataSet As New DataSet()
        Dim objArrayListSearch As New ArrayList()
        Dim objBaseRecord As BaseRecord
        Dim objConnection As New SqlConnection(Utilities.GetConnectionString())
        Dim objCommand As New SqlCommand(strSQL, objConnection)
        ' Open connection
        objConnection.Open()
        Try
            Dim objDataReader As SqlDataReader = objCommand.ExecuteReader(CommandBehavior.CloseConnection)
            While objDataReader.Read()
                objBaseRecord = objTargetObject.Copy(False)
                objBaseRecord.SetValues(objDataReader)
                objArrayListSearch.Add(objBaseRecord)
            End While
            objDataReader.Close()
            objConnection.Close()
        Catch eGeneralException As Exception
            Throw eGeneralException
        Finally
            objConnection.Close()
        End Try
        Return objArrayListSearch
    End Function

    Public Overridable Function Save(ByRef objSave As BaseRecord, Optional ByVal bIsReturnObjectRequired As Boolean = True, Optional ByVal bIsGuidPK As Boolean = True) As Object
        Dim objTargetObjectType As System.ComponentModel.PropertyDescriptorCollection
        Dim objDataSet As New DataSet()
        Dim objDataTable As New DataTable()
        Dim objDataRow As DataRow
        Dim intA As Integer
        Dim objSqlCommandBuilder As SqlCommandBuilder
        Dim objConnection As SqlConnection
        Dim objDataAdapter As SqlDataAdapter
        Dim objIdentityReturnedObject As Object
        Dim strFieldName As String
        Dim strSelectQuery As String
        Dim objConnectionIdentity As SqlConnection
        Dim objCommandIdentity As SqlCommand
        Dim strSQLIdentity As String
        Dim objDataReaderIdentity As SqlDataReader
        If bIsGuidPK Then
            strSelectQuery = "Select * from " & objSave.GetTableName() & " where " & objSave.GetPrimaryFieldName() & "= '" & objSave.GetIdGuid.ToString & "'"
        Else
            strSelectQuery = "Select * from " & objSave.GetTableName() & " where " & objSave.GetPrimaryFieldName() & "= " & objSave.GetId.ToString
        End If

        objTargetObjectType = System.ComponentModel.TypeDescriptor.GetProperties(objSave)
        Try
            ' Create connection
            objConnection = New SqlConnection(Utilities.GetConnectionString())
            ' Create Data Adapter
            objDataAdapter = New SqlDataAdapter(strSelectQuery, objConnection)
            ' Create the SQL Command Builder object.
            objSqlCommandBuilder = New SqlCommandBuilder(objDataAdapter)
            ' Open connection
            objConnection.Open()
            ' Fill the data set.
            objDataAdapter.Fill(objDataSet, objSave.GetTableName)
            objDataTable = objDataSet.Tables(0)

            If bIsGuidPK Then
                If objDataTable.Rows.Count() = 0 Then 'Insert Mode
                    objDataRow = objDataTable.NewRow()
                Else 'Update Mode
                    objDataRow = objDataTable.Rows(0)
                End If
            Else
                If objSave.GetId() = 0 Or objDataTable.Rows.Count() = 0 Then 'Insert Mode
                    objDataRow = objDataTable.NewRow()
                Else 'Update Mode
                    objDataRow = objDataTable.Rows(0)
                End If
            End If

            For intA = 0 To objTargetObjectType.Count - 1
                If objTargetObjectType.Item(intA).IsReadOnly = False Then
                    strFieldName = objTargetObjectType.Item(intA).Name

                    If objDataTable.Columns(strFieldName).ReadOnly = False Then
                        objDataRow.Item(strFieldName) = objTargetObjectType.Item(strFieldName).GetValue(objSave)
                    End If
                End If
            Next
            If bIsGuidPK Then
                If objDataTable.Rows.Count() = 0 Then 'Insert Mode
                    If objDataRow(objSave.GetPrimaryFieldName) = Nothing Then
                        objDataRow(objSave.GetPrimaryFieldName) = System.Guid.NewGuid
                    End If
                    objDataTable.Rows.Add(objDataRow)
                    objSave.SetId(objDataRow(objSave.GetPrimaryFieldName))
                End If

                objDataAdapter.Update(objDataSet, objSave.GetTableName())

                If objSave.GetIdGuid() = Guid.Empty Then
                    ' do nothing
                Else
                    objConnection.Close()
                    objIdentityReturnedObject = objSave
                    Return objIdentityReturnedObject
                End If
            Else
                If objSave.GetId() = 0 Or objDataTable.Rows.Count() = 0 Then 'Insert Mode
                    objDataTable.Rows.Add(objDataRow)
                End If
                objDataAdapter.Update(objDataSet, objSave.GetTableName())

                If objSave.GetId() > 0 Then
                    objConnection.Close()
                End If

                If objSave.GetId() > 0 Then
                    objIdentityReturnedObject = objSave
                    Return objIdentityReturnedObject
                End If

            End If
            If bIsReturnObjectRequired = True Then
                objConnectionIdentity = New SqlConnection(Utilities.GetConnectionString())
                ' Open connection
                objConnectionIdentity.Open()
                strSQLIdentity = "Select @@IDENTITY "
                objCommandIdentity = New SqlCommand(strSQLIdentity, objConnection)
                objDataReaderIdentity = objCommandIdentity.ExecuteReader(CommandBehavior.CloseConnection)
                objDataReaderIdentity.Read()
                objSave.SetId(objDataReaderIdentity.Item(0))
                objConnectionIdentity.Close()
                objConnection.Close()
            Else
                objConnection.Close()
            End If

        Catch eGeneralException As Exception
            Throw eGeneralException
        Finally
            If Not objConnection Is Nothing Then objConnection.Close()
            If Not objConnectionIdentity Is Nothing Then objConnectionIdentity.Close()
        End Try
        Return objSave
    End Function

    Public Function ExecuteSQL(ByVal Strsql As String) As Boolean
        Dim objConnection As SqlConnection
        Dim objCommand As SqlCommand
        objConnection = New SqlConnection(Utilities.GetConnectionString())
        ' Open connection
        objConnection.Open()
        objCommand = New SqlCommand(Strsql, objConnection)
        Try
            objCommand.ExecuteNonQuery()
        Finally
            objConnection.Close()
            objCommand.Dispose()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns the record object of given Id.
    ''' </summary>
    ''' <param name="nTableId">Id corresponding to which the record needs to be fetched.</param>
    ''' <returns>The record object containing the data.</returns>
    Public Function GetById(ByVal nTableId As Integer) As Object
        Dim strSQL As String
        Dim objArrayListSearch As New ArrayList()
        Dim objObject As New Object()
        strSQL = "Select * from " & objBaseRecordObject.GetTableName & " where " & objBaseRecordObject.GetPrimaryFieldName & " = " & nTableId
        objArrayListSearch = Search(strSQL)
        If objArrayListSearch.Count > 0 Then
            objObject = objArrayListSearch(0)
        Else
            objObject = objBaseRecordObject.Copy(False)
        End If
        Return objObject
    End Function

    ''' <summary>
    ''' Returns the record object of given Id.
    ''' </summary>
    ''' <param name="nTableId">Id corresponding to which the record needs to be fetched.</param>
    ''' <returns>The record object containing the data.</returns>
    Public Overridable Function GetById(ByVal nTableId As String) As Object
        Dim strSQL As String
        Dim objArrayListSearch As New ArrayList()
        Dim objObject As New Object()
        strSQL = "Select * from " & objBaseRecordObject.GetTableName & " where  " & objBaseRecordObject.GetPrimaryFieldName & " = '" & Replace(nTableId, "'", "''") & "'"
        objArrayListSearch = Search(strSQL)
        If objArrayListSearch.Count > 0 Then
            objObject = objArrayListSearch(0)
        Else
            objObject = objBaseRecordObject.Copy(False)
        End If
        Return objObject
    End Function

    ''' <summary>
    ''' Sets the Status for the Record of given Id and given Status.
    ''' </summary>
    ''' <param name="nId">Id of the record whose status needs to be set.</param>
    ''' <param name="Status">Status that needs to be set.</param>
    ''' <returns>The updated record object, or Nothing when the record was deleted.</returns>
    Public Overridable Function SetStatus(ByVal nId As Integer, ByVal Status As String) As BaseRecord
        Return Me.SetStatus(nId, Now, Status)
    End Function

    Public Overridable Function SetStatusGUID(ByVal nId As String, ByVal Status As String) As BaseRecord
        Return Me.SetStatusGUID(nId, Now, Status)
    End Function

    ''' <summary>
    ''' Sets the Status for the Record of given Id and given Status.
    ''' </summary>
    ''' <param name="nId">Id of the record whose status needs to be set.</param>
    ''' <param name="dtTimeStamp">System's date when the data was inserted or updated.</param>
    ''' <param name="Status">Status that needs to be set.</param>
    ''' <returns>The updated record object, or Nothing when the record was deleted.</returns>
    Public Overridable Function SetStatus(ByVal nId As Integer, ByVal dtTimeStamp As Date, ByVal Status As String) As BaseRecord
        'Object initialization reqd before Set Property
        Dim objRecordToBeDeleted As New Object()
        objRecordToBeDeleted = GetById(nId)
        If Not TypeOf (objRecordToBeDeleted) Is iDeletable Then
            objRecordToBeDeleted.StatusId = Status
            objRecordToBeDeleted.StatusChangeDate = dtTimeStamp
        Else
            DeletePhysically(nId)
            objRecordToBeDeleted = Nothing
        End If

        Return objRecordToBeDeleted
    End Function

    ''' <summary>
    ''' Sets the Status for the Record of given Id and given Status.
    ''' </summary>
    ''' <param name="nId">Id of the record whose status needs to be set.</param>
    ''' <param name="dtTimeStamp">System's date when the data was inserted or updated.</param>
    ''' <param name="Status">Status that needs to be set.</param>
    ''' <returns>The updated record object, or Nothing when the record was deleted.</returns>
    Public Overridable Function SetStatusGUID(ByVal nId As String, ByVal dtTimeStamp As Date, ByVal Status As String) As BaseRecord
        'Object initialization reqd before Set Property
        Dim objRecordToBeDeleted As New Object()
        Dim StatusGUID As Guid

        StatusGUID = New Guid(Status)

        objRecordToBeDeleted = GetById(nId)
        If Not TypeOf (objRecordToBeDeleted) Is iDeletable Then
            objRecordToBeDeleted.StatusId = StatusGUID
            objRecordToBeDeleted.StatusChangeDate = dtTimeStamp
        Else
            DeletePhysically(nId)
            objRecordToBeDeleted = Nothing
        End If

        Return objRecordToBeDeleted
    End Function

    ''' <summary>
    ''' Deletes the Record of given Id from the database.
    ''' </summary>
    ''' <param name="nId">Id of the record that needs to be deleted.</param>
    Private Sub DeletePhysically(ByVal nId As String)
        Dim objRecordToBeDeleted As New Object()
        Dim strSQL As String
        Dim objConnectionDeletePhysically As SqlConnection
        Dim objCommandDeletePhysically As SqlCommand
        Dim objDataReaderDeletePhysically As SqlDataReader
        Dim objTSExceptions As New ArrayList()
        Dim objTSError As TSError
        'Object initialization reqd before Set Property
        objRecordToBeDeleted = GetById(nId)
        If objRecordToBeDeleted Is Nothing Then
            objTSError = New TSError()
            objTSError.ErrorId = TSError.TSEnum.RECORD_NOT_FOUND
            objTSError.Title = "Record Not Found"
            objTSError.ClassName = Me.GetType.ToString
            objTSError.ProvidedValue = nId
            objTSError.Description = "Invalid Id"
            objTSExceptions.Add(objTSError)
            Throw New TSException(objTSExceptions)
        End If
        strSQL = "Delete from " & objRecordToBeDeleted.GetTableName & " where " & _
            objRecordToBeDeleted.GetPrimaryFieldName & " = '" & objRecordToBeDeleted.GetIdGuid.ToString & "'"
        Try
            ' Create connection
            objConnectionDeletePhysically = New SqlConnection(Utilities.GetConnectionString())
            ' Open connection
            objConnectionDeletePhysically.Open()
            ' Create a command object.
            objCommandDeletePhysically = New SqlCommand(strSQL, objConnectionDeletePhysically)
            ' Get the DataReader.
            objDataReaderDeletePhysically = objCommandDeletePhysically.ExecuteReader()
            ' Close the connection.
            objConnectionDeletePhysically.Close()
        Catch eGeneralException As Exception
            objTSError = New TSError()
            objTSError.ErrorId = TSError.TSEnum.UNKNOWN_ERROR
            objTSError.Title = "Database Error"
            objTSError.ClassName = Me.GetType.ToString
            objTSError.ProvidedValue = ""
            objTSError.Description = "Error raised from database level when trying to delete records." + vbCrLf + "Most probably this error is due to database relationship. Please delete the child records first." + vbCrLf
            objTSError.Description = objTSError.Description + "The message returned from System is:" + vbCrLf
            objTSError.Description = objTSError.Description + eGeneralException.Message
            objTSExceptions.Add(objTSError)
            Throw New TSException(objTSExceptions)
        Finally
            If Not objConnectionDeletePhysically Is Nothing Then objConnectionDeletePhysically.Close()
        End Try
    End Sub

    ''' <summary>
    '''  Executes the given query for the given table class.
    ''' </summary>
    ''' <param name="strSQL">The query to be executed.</param>
    ''' <param name="objBaseTable">Object of BaseTable for which the query needs to be carried out.</param>
    ''' <remarks>Interface iExecutionPermitted needs to be implemented for the passed object.</remarks>
    Public Shared Sub ExecuteQuery(ByVal strSQL As String, ByVal objBaseTable As BaseTable)
        Dim objConnectionDeleteQuery As SqlConnection
        Dim objCommandDeleteQuery As SqlCommand
        Dim objDataReaderDeleteQuery As SqlDataReader
        If TypeOf (objBaseTable) Is iExecutionPermitted Then
            Try
                ' Create connection
                objConnectionDeleteQuery = New SqlConnection(Utilities.GetConnectionString())
                ' Open connection
                objConnectionDeleteQuery.Open()
                ' Create a command object.
                objCommandDeleteQuery = New SqlCommand(strSQL, objConnectionDeleteQuery)
                objDataReaderDeleteQuery = objCommandDeleteQuery.ExecuteReader(CommandBehavior.CloseConnection)
                objDataReaderDeleteQuery.Close()
                ' Close the connection.
                objConnectionDeleteQuery.Close()
            Catch eGeneralException As Exception
                Throw eGeneralException
            Finally
                objConnectionDeleteQuery.Close()
            End Try
            Return
        End If
        Throw New Exception("Interface iExecutionPermitted not implemented")
    End Sub

    Public Function GetSentMailObjects(ByRef objOutgoingMessage As OutgoingMessage, ByRef objBaseRecord As BaseRecord) As ArrayList
        Dim strTemplate As String = ""
        Dim objEmailNotificationTemplate As New EmailNotificationTemplate()
        Dim objEmailNotificationTemplates As New EmailNotificationTemplates
        Dim objTagsList As New ArrayList

        objEmailNotificationTemplate = objEmailNotificationTemplates.GetById(objOutgoingMessage.EmailTemplateId.ToString)
        strTemplate = objEmailNotificationTemplate.Subject & objEmailNotificationTemplate.Body
        Dim strAllTagsAsString As String
        Dim objSentMail As SentMail
        Dim strTagsList As String
        Dim colMailObjects As ArrayList
        Dim objDataReader As SqlDataReader
        Dim iCounter As Integer

        Dim strTagname As String
        Dim strTagFieldValue As String


        strAllTagsAsString = eLib.GetAllTagsAsString(strTemplate, objOutgoingMessage)

        objTagsList = eLib.GetAllTags(strTemplate, objOutgoingMessage)

        Dim strRecipientId As String = objOutgoingMessage.RecipientId.ToString
        If strAllTagsAsString <> "" Then
            strAllTagsAsString = ", " & strAllTagsAsString
        Else
            strAllTagsAsString = " From " & objBaseRecord.GetTableName()
        End If
        strTagsList = " Select EmailAddress" & strAllTagsAsString

        strTagsList = strTagsList & " where " & _
            objBaseRecord.GetPrimaryFieldName & "= '" & strRecipientId.ToString & "'"

        Dim objCommand As New SqlCommand(strTagsList, New SqlConnection(Utilities.GetConnectionString()))
        Try
            objCommand.Connection.Open()
            objDataReader = objCommand.ExecuteReader(CommandBehavior.CloseConnection)
        Catch eGeneralException As Exception
            objCommand.Connection.Close()
            Throw eGeneralException
        End Try

        objSentMail = New SentMail()
        Dim strBody As String
        Dim strSubject As String
        Dim strReplaceBody As String
        Dim strReplaceSubject As String

        Try
        'Replace It with Actual Variables/Tags Names
        While objDataReader.Read()
            strSubject = objEmailNotificationTemplate.Subject
            strBody = objEmailNotificationTemplate.Body
            strReplaceSubject = strSubject
            strReplaceBody = strBody

            For iCounter = 0 To objTagsList.Count - 1
                strTagname = objTagsList(iCounter).Name
                If IsDBNull(objDataReader(strTagname)) OrElse CType(objDataReader(strTagname), String) = "" Then
                    strTagFieldValue = ""
                Else
                    strTagFieldValue = CType(objDataReader(strTagname), String)
                End If
                strSubject = Replace(strSubject, "/*" & strTagname & "*/", strTagFieldValue)
                strBody = Replace(strBody, "/*" & strTagname & "*/", strTagFieldValue)
            Next


            If Len(Trim(objOutgoingMessage.ParameterString)) Then
                strBody = eLib.ReplaceParameters(strBody, objOutgoingMessage.ParameterString)
                strSubject = eLib.ReplaceParameters(strSubject, objOutgoingMessage.ParameterString)
            End If


            objSentMail.Body = strBody
            objSentMail.Subject = strSubject

            objSentMail.RecipientId = New Guid(strRecipientId)
            If Len(objDataReader("EmailAddress")) = 0 Then
                objSentMail.EmailAddresses = "N/A"
            Else
                objSentMail.EmailAddresses = objDataReader("EmailAddress")
            End If
        End While

        Finally
            objCommand.Connection.Close()
        End Try
        colMailObjects = eLib.GetMultipleSentMailObjects(objSentMail)
        Return colMailObjects

    End Function

End Class
