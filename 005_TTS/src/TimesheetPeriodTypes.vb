Imports System.Data.SqlClient

''' <summary>
''' Contains the SQL methods for the tblTimesheetPeriodType table
''' </summary>
Public Class TimesheetPeriodTypes
    Inherits BaseTable

    Public Sub New()
        MyBase.New(New TimesheetPeriodType)
    End Sub

    ''' <summary>
    ''' Each filter applies only when it is set (strings non-empty, dates other than 1/1/1900); the
    ''' values go in as parameters. strfield and strJoin are SQL text, as in the sibling tables.
    ''' </summary>
    Public Function GetTimesheetPeriodTypeDataTable(Optional ByVal bWithOutDelete As Boolean = True,
                                                    Optional ByVal gudTimesheetPeriodTypeId As String = "",
                                                    Optional ByVal strName As String = "",
                                                    Optional ByVal dtInitialDayPeriod As Date = #1/1/1900#,
                                                    Optional ByVal dtInitialDayMonth As Date = #1/1/1900#,
                                                    Optional ByVal gudStatusId As String = "",
                                                    Optional ByVal dtStatusChangeDate As Date = #1/1/1900#,
                                                    Optional ByVal dtCreationDate As Date = #1/1/1900#,
                                                    Optional ByVal gudCreatedById As String = "",
                                                    Optional ByVal dtModificationDate As Date = #1/1/1900#,
                                                    Optional ByVal gudModifyById As String = "",
                                                    Optional ByVal gudAccountId As String = "",
                                                    Optional ByVal strStatus As String = "",
                                                    Optional ByVal strAccount As String = "",
                                                    Optional ByVal strfield() As String = Nothing,
                                                    Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim strTable As String = objBaseRecordObject.GetTableName
        Dim strSql As String = " SELECT "
        Dim strWhere As String = ""
        Dim objCommand As New SqlCommand

        If strfield Is Nothing Then
            strSql = strSql & " * FROM " & strTable
        Else
            strSql = strSql & String.Join(", ", strfield) & " FROM " & strTable
        End If
        If Not strJoin Is Nothing Then
            For Each strJoinItem As String In strJoin
                strSql = strSql & " " & strJoinItem
            Next
        End If

        If gudTimesheetPeriodTypeId.Length > 0 Then AddFilter(objCommand, strWhere, strTable & ".TimesheetPeriodTypeId = @TimesheetPeriodTypeId", "@TimesheetPeriodTypeId", New Guid(gudTimesheetPeriodTypeId))
        If strName.Length > 0 Then AddFilter(objCommand, strWhere, strTable & ".Name like @Name", "@Name", "%" & strName & "%")
        If dtInitialDayPeriod <> #1/1/1900# Then AddFilter(objCommand, strWhere, strTable & ".InitialDayPeriod = @InitialDayPeriod", "@InitialDayPeriod", dtInitialDayPeriod)
        If dtInitialDayMonth <> #1/1/1900# Then AddFilter(objCommand, strWhere, strTable & ".InitialDayMonth = @InitialDayMonth", "@InitialDayMonth", dtInitialDayMonth)
        If gudStatusId.Length > 0 Then AddFilter(objCommand, strWhere, strTable & ".StatusId = @StatusId", "@StatusId", New Guid(gudStatusId))
        If dtStatusChangeDate <> #1/1/1900# Then AddFilter(objCommand, strWhere, strTable & ".StatusChangeDate = @StatusChangeDate", "@StatusChangeDate", dtStatusChangeDate)
        If dtCreationDate <> #1/1/1900# Then AddFilter(objCommand, strWhere, strTable & ".CreationDate = @CreationDate", "@CreationDate", dtCreationDate)
        If gudCreatedById.Length > 0 Then AddFilter(objCommand, strWhere, strTable & ".CreatedById = @CreatedById", "@CreatedById", New Guid(gudCreatedById))
        If dtModificationDate <> #1/1/1900# Then AddFilter(objCommand, strWhere, strTable & ".ModificationDate = @ModificationDate", "@ModificationDate", dtModificationDate)
        If gudModifyById.Length > 0 Then AddFilter(objCommand, strWhere, strTable & ".ModifyById = @ModifyById", "@ModifyById", New Guid(gudModifyById))
        If gudAccountId.Length > 0 Then AddFilter(objCommand, strWhere, strTable & ".AccountId = @AccountId", "@AccountId", New Guid(gudAccountId))
        If strStatus.Length > 0 Then AddFilter(objCommand, strWhere, strTable & ".StatusId in (Select StatusId from tblStatus where Name like @Status)", "@Status", "%" & strStatus & "%")
        If strAccount.Length > 0 Then AddFilter(objCommand, strWhere, strTable & ".AccountId in (Select AccountId from tblAccount where Name like @Account)", "@Account", "%" & strAccount & "%")
        ' Deleted rows carry this fixed StatusId.
        If bWithOutDelete = True Then AddFilter(objCommand, strWhere, strTable & ".StatusId <> @DeletedStatusId", "@DeletedStatusId", New Guid("30c0ecbb-ef4c-405f-96c1-e18f5be92439"))

        strSql = strSql & IIf(strWhere = "", "", " where") & strWhere & " ORDER BY " & strTable & ".CreationDate DESC"

        Dim objConnection As New SqlConnection(Utilities.GetConnectionString())
        Dim tblData As New DataTable
        objCommand.CommandText = strSql
        objCommand.Connection = objConnection
        Using objDataAdapter As New SqlDataAdapter(objCommand)
            objConnection.Open()
            objDataAdapter.Fill(tblData)
            objConnection.Close()
        End Using
        Return tblData
    End Function

    Private Sub AddFilter(ByVal objCommand As SqlCommand, ByRef strWhere As String, ByVal strCondition As String, ByVal strParameter As String, ByVal objValue As Object)
        strWhere += IIf(strWhere = "", "", " and ") & " " & strCondition
        objCommand.Parameters.AddWithValue(strParameter, objValue)
    End Sub

End Class
