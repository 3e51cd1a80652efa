''' <summary>
''' Builds SQL for the sent mail table and runs it through inherited helpers: GetSentMailDataTable
''' returns a DataTable and can take a column list and join clauses, GetSentMails returns the
''' ArrayList from Search, and DeleteSentMail removes one row by key. Both readers share one filter
''' scheme: an argument left at its default adds nothing, and each set argument adds one
''' table-qualified condition joined by and. Neither adds ORDER BY, so rows come back in whatever
''' order the database returns.
''' </summary>
Public Class SentMails
    Inherits BaseTable

    Public Sub New()
        MyBase.New(New SentMail)
    End Sub

    ''' <summary>
    ''' The defaults mean no filter: empty strings, the date 1/1/1900, False for bSentToAllUsers,
    ''' and 0 or less for intAccountId.
    ''' </summary>
    Public Function GetSentMailDataTable(Optional ByVal gudSentMailId As String = "", Optional ByVal gudRecipientId As String = "", Optional ByVal gudRecipientTypeId As String = "", Optional ByVal strSubject As String = "", Optional ByVal strBody As String = "", Optional ByVal dtSentDateTime As DateTime = #1/1/1900#, Optional ByVal bSentToAllUsers As Boolean = Nothing, Optional ByVal strEmailAddresses As String = "", Optional ByVal intAccountId As Integer = 0, Optional ByVal strRecipient As String = "", Optional ByVal strRecipientType As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable

        Dim strSQL As String = " SELECT "

        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strBlank As String = ""

        '--SELECT
        If strfield Is Nothing Then
            strSQL &= " * FROM " & objBaseRecordObject.GetTableName
        Else
            Dim count As Integer = 0
            For Each field As String In strfield
                ' The last field closes the list with FROM instead of a comma; for example,
                ' {"Subject", "Body"} gives " SELECT Subject, Body FROM <table>".
                If count = strfield.Count - 1 Then
                    strSQL &= field & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSQL &= field & ", "
                End If
                count += 1
            Next
        End If

        '--JOIN
        If Not strJoin Is Nothing Then
            ' Join text is inserted as given between FROM and WHERE, which is why every filter
            ' below prefixes its column with the table name.
            For Each join As String In strJoin
                strSQL &= " " & join
            Next
        End If

        '--WHERE

        If gudSentMailId.Length > 0 Then
            strBlank &= IIf(strBlank = "", "", " and ")
            strBlank &= " " & strTableName & ".SentMailId = '" & gudSentMailId.Replace("'", "''") & "'"
        End If

        ' Ids are compared as quoted strings with apostrophes doubled. For example, gudRecipientId
        ' "abc" plus strSubject "Weekly" give " where <table>.RecipientId = 'abc' and
        ' <table>.Subject like '%Weekly%'".
        If gudRecipientId.Length > 0 Then
            strBlank &= IIf(strBlank = "", "", " and ")
            strBlank &= " " & strTableName & ".RecipientId = '" & gudRecipientId.Replace("'", "''") & "'"
        End If

        If gudRecipientTypeId.Length > 0 Then
            strBlank &= IIf(strBlank = "", "", " and ")
            strBlank &= " " & strTableName & ".RecipientTypeId = '" & gudRecipientTypeId.Replace("'", "''") & "'"
        End If

        If strSubject.Length > 0 Then
            strBlank &= IIf(strBlank = "", "", " and ")
            ' Text fields match anywhere in the column, through LIKE with % on both sides.
            strBlank &= " " & strTableName & ".Subject like '%" & strSubject.Replace("'", "''") & "%'"
        End If

        If strBody.Length > 0 Then
            strBlank &= IIf(strBlank = "", "", " and ")
            strBlank &= " " & strTableName & ".Body like '%" & strBody.Replace("'", "''") & "%'"
        End If

        If dtSentDateTime <> #1/1/1900# Then
            strBlank &= IIf(strBlank = "", "", " and ")
            ' The date is formatted by Utilities.SqlDate and compared with = rather than a range,
            ' so only rows whose stored value equals that text match.
            strBlank &= " " & strTableName & ".SentDateTime = '" & Utilities.SqlDate(dtSentDateTime) & "'"
        End If

        ' Only True adds this condition, and the default is also False, so a search cannot be
        ' narrowed to mails that were not sent to all users.
        If bSentToAllUsers = True Then
            strBlank &= IIf(strBlank = "", "", " and ")
            strBlank &= " " & strTableName & ".SentToAllUsers =  1"
        End If

        If strEmailAddresses.Length > 0 Then
            strBlank &= IIf(strBlank = "", "", " and ")
            strBlank &= " " & strTableName & ".EmailAddresses like '%" & strEmailAddresses.Replace("'", "''") & "%'"
        End If

        If intAccountId > 0 Then
            strBlank &= IIf(strBlank = "", "", " and ")
            ' The account id is an Integer and goes into the SQL unquoted.
            strBlank &= " " & strTableName & ".AccountId = " & intAccountId & ""
        End If

        If strRecipient.Length > 0 Then
            strBlank &= IIf(strBlank = "", "", " and ")
            ' Recipient and recipient type names are matched through IN subqueries on tblRecipient
            ' and tblRecipientType, so one name can select several ids.
            strBlank &= " " & strTableName & ".RecipientId in (Select RecipientId from tblRecipient where Name like '%" & strRecipient.Replace("'", "''") & "%')"
        End If

        If strRecipientType.Length > 0 Then
            strBlank &= IIf(strBlank = "", "", " and ")
            strBlank &= " " & strTableName & ".RecipientTypeId in (Select RecipientTypeId from tblRecipientType where Name like '%" & strRecipientType.Replace("'", "''") & "%')"
        End If


        ' WHERE is added only when some condition was built, and each condition begins with its
        ' own space.
        strSQL &= IIf(strBlank = "", "", " where") & strBlank

        Return GetDataSet(strSQL).Tables(0)
    End Function


    ''' <summary>
    ''' Uses the same filters as GetSentMailDataTable but always selects every column with no joins,
    ''' and returns the ArrayList produced by the inherited Search.
    ''' </summary>
    Public Function GetSentMails(Optional ByVal gudSentMailId As String = "", Optional ByVal gudRecipientId As String = "", Optional ByVal gudRecipientTypeId As String = "", Optional ByVal strSubject As String = "", Optional ByVal strBody As String = "", Optional ByVal dtSentDateTime As DateTime = #1/1/1900#, Optional ByVal bSentToAllUsers As Boolean = Nothing, Optional ByVal strEmailAddresses As String = "", Optional ByVal intAccountId As Integer = 0, Optional ByVal strRecipient As String = "", Optional ByVal strRecipientType As String = "") As ArrayList

        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()

        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strBlank As String = ""

        '--WHERE
        If gudSentMailId.Length > 0 Then
            strBlank &= IIf(strBlank = "", "", " and ")
            strBlank &= " " & strTableName & ".SentMailId = '" & gudSentMailId.Replace("'", "''") & "'"
        End If

        If gudRecipientId.Length > 0 Then
            strBlank &= IIf(strBlank = "", "", " and ")
            strBlank &= " " & strTableName & ".RecipientId = '" & gudRecipientId.Replace("'", "''") & "'"
        End If

        If gudRecipientTypeId.Length > 0 Then
            strBlank &= IIf(strBlank = "", "", " and ")
            strBlank &= " " & strTableName & ".RecipientTypeId = '" & gudRecipientTypeId.Replace("'", "''") & "'"
        End If

        If strSubject.Length > 0 Then
            strBlank &= IIf(strBlank = "", "", " and ")
            strBlank &= " " & strTableName & ".Subject like '%" & strSubject.Replace("'", "''") & "%'"
        End If
        If strBody.Length > 0 Then
            strBlank &= IIf(strBlank = "", "", " and ")
            strBlank &= " " & strTableName & ".Body like '%" & strBody.Replace("'", "''") & "%'"
        End If
        If dtSentDateTime <> #1/1/1900# Then
            strBlank &= IIf(strBlank = "", "", " and ")
            strBlank &= " " & strTableName & ".SentDateTime = '" & Utilities.SqlDate(dtSentDateTime) & "'"
        End If
        ' This branch runs only when bSentToAllUsers is True, so the condition it adds is always
        ' SentToAllUsers = 1.
        If bSentToAllUsers <> False Then
            strBlank &= IIf(strBlank = "", "", " and ")
            strBlank &= " " & strTableName & ".SentToAllUsers = " & If(bSentToAllUsers, "1", "0") & ""
        End If
        If strEmailAddresses.Length > 0 Then
            strBlank &= IIf(strBlank = "", "", " and ")
            strBlank &= " " & strTableName & ".EmailAddresses like '%" & strEmailAddresses.Replace("'", "''") & "%'"
        End If
        If intAccountId > 0 Then
            strBlank &= IIf(strBlank = "", "", " and ")
            strBlank &= " " & strTableName & ".AccountId = " & intAccountId & ""
        End If
        If strRecipient.Length > 0 Then
            strBlank &= IIf(strBlank = "", "", " and ")
            strBlank &= " " & strTableName & ".RecipientId in (Select RecipientId from tblRecipient where Name like '%" & strRecipient.Replace("'", "''") & "%')"
        End If
        If strRecipientType.Length > 0 Then
            strBlank &= IIf(strBlank = "", "", " and ")
            strBlank &= " " & strTableName & ".RecipientTypeId in (Select RecipientTypeId from tblRecipientType where Name like '%" & strRecipientType.Replace("'", "''") & "%')"
        End If

        strSQL &= IIf(strBlank = "", "", " where") & strBlank


        Return Search(strSQL)
    End Function

    Public Function DeleteSentMail(ByVal intSentMailId As String) As Boolean

        ' The key is compared as a quoted string after its apostrophes are doubled, and the
        ' Boolean from ExecuteSQL is returned as is.
        Dim strSQL As String = " Delete from " & objBaseRecordObject.GetTableName() & " where " & objBaseRecordObject.GetPrimaryFieldName & " = '" & Replace(intSentMailId, "'", "''") & "'"

        Return ExecuteSQL(strSQL)
    End Function

End Class
