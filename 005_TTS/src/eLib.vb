Imports System.Xml
Imports System.Net.Mail
Imports System.Data.SqlClient
Imports System.Net
Public Module eLib
#Region "Local Constant"

    Private Const strSTART_DELIMITER As String = "/*"
    Private Const strCLOSE_DELIMITER As String = "*/"

    Private Const strSTART_FDELIMITER As String = "/f*"
    Private Const strCLOSE_FDELIMITER As String = "*f/"
#End Region


#Region "Shared Procedures"

    ''' <summary>
    ''' Instantiates a class by its short name from the assembly loaded under the name TTS,
    ''' prefixing it with the namespace TTS. Process relies on this to turn stored class names into
    ''' live objects. Assembly.CreateInstance returns Nothing rather than throwing when no type of
    ''' that name exists, so callers can receive Nothing. Only exceptions such as a failed assembly
    ''' load or a throwing constructor reach the Catch.
    ''' </summary>
    Public Function CreateInstance(ByVal strClassName As String) As Object

        Dim aryErrors As New ArrayList
        Dim objInstance As Object = Nothing

        Try

            Dim ASM As Reflection.Assembly = Reflection.Assembly.Load("TTS")
            objInstance = ASM.CreateInstance("TTS." & strClassName)

        Catch ex As Exception

            ' Any exception is wrapped into a single TSError and rethrown as TSException, so
            ' callers see one error type, and the original exception survives only as its message
            ' text.
            Dim objError As New TSError

            objError.ErrorId = 1
            objError.Title = "Reflection Error"
            objError.ClassName = "Module eLib"
            objError.ProvidedValue = ""
            objError.Description = "Reflection Exception from eLib - CreateInstance()" & vbCrLf
            objError.Description = objError.Description & "The message returned from System is:" & vbCrLf
            objError.Description = objError.Description & ex.Message

            aryErrors.Add(objError)
            Throw New TSException(aryErrors)

        End Try

        Return objInstance

    End Function
    Public Function ParseEmailAddresses(ByVal strEmailAddressString As String, ByVal strCriteria As String) As ArrayList

        Dim aryReturn As New ArrayList
        Dim nDelimiterPosition As Integer
        Dim nLastDelimiterPosition As Integer = 1
        Dim strEmailAddress As String

        ' The counter is never read; it only bounds the loop, which normally ends through Exit For
        ' once no delimiter remains.
        For nIndex As Integer = 1 To Len(strEmailAddressString)

            nDelimiterPosition = InStr(nLastDelimiterPosition, strEmailAddressString, strCriteria)

            If nDelimiterPosition = 0 Then
                ' With no delimiter left, the length passed to Mid runs past the end, which Mid
                ' allows, so this takes the remainder of the string.
                strEmailAddress = Mid(strEmailAddressString, nLastDelimiterPosition, Len(strEmailAddressString))
            Else
                strEmailAddress = Mid(strEmailAddressString, nLastDelimiterPosition, nDelimiterPosition - nLastDelimiterPosition)
            End If

            ' When no delimiter was found this resets the start to 1, but the Exit For below ends
            ' the loop before that value is used.
            nLastDelimiterPosition = nDelimiterPosition + 1

            If Len(LTrim(RTrim(strEmailAddress))) <> 0 Then
                aryReturn.Add(LTrim(RTrim(strEmailAddress)))
            End If

            If nDelimiterPosition = 0 Then
                Exit For
            End If

        Next

        Return aryReturn

    End Function
    Public Function SendMail(ByRef objSentMail As SentMail, ByVal strAccountId As String, Optional ByVal nAllow As Boolean = False, Optional ByVal nIsDownloadVersion As Boolean = False) As Boolean

        'Sends the mail on this thread, so the result says whether the mail went out.
        Dim args(3) As Object
        args(0) = objSentMail
        args(1) = strAccountId
        args(2) = nAllow
        args(3) = nIsDownloadVersion
        ' The array order here must match the indexes SendMailUsingThread reads: mail, account,
        ' allow flag, download flag.
        ' False when AllowEmail is off (and nAllow not given) or the send failed, so callers stamp
        ' and save only mail that went out.
        Return SendMailUsingThread(args)

    End Function

    ''' <summary>
    ''' Sends one SentMail, taking its inputs from the object array SendMail builds. The result is
    ''' True only after Send returns without throwing. When neither the stored AllowEmail flag nor
    ''' nAllow is set, nothing is sent and the function's default of False is returned. Exceptions
    ''' while building or sending the message are traced and swallowed rather than rethrown.
    ''' </summary>
    Public Function SendMailUsingThread(ByVal args As Object) As Boolean

        Dim aryErrors As ArrayList

        Dim objMessage As New MailMessage
        Dim nAllow As Boolean
        Dim nIsDownloadVersion As Boolean
        Dim objEmailServerInfo As EmailServerInfo
        Dim objEmailServerInfos As EmailServerInfos
        Dim objSentMail As SentMail
        Dim objSmtpServer As New SmtpClient
        objEmailServerInfo = New EmailServerInfo
        objEmailServerInfos = New EmailServerInfos
        ' The server settings come from one fixed record id, so every send uses the same SMTP
        ' host, credentials and sender address.
        objEmailServerInfo = CType(objEmailServerInfos.GetById("ffb04aa6-be1b-4ab4-a320-a3ea2cb43566"), EmailServerInfo)
        Dim strAccountId As String
        nAllow = args(2)
        nIsDownloadVersion = args(3)
        objSentMail = args(0)
        strAccountId = args(1)
        aryErrors = New ArrayList


        ' Or evaluates both operands, and either being True enables sending, so nAllow lets a
        ' caller override a stored AllowEmail of False.
        If objEmailServerInfo.AllowEmail Or nAllow Then

            Try

                ' Only this branch applies the stored port and SSL setting. The other branch uses
                ' the client's default port and no SSL setting.
                If nIsDownloadVersion Then

                    ' To.Add with a string accepts a comma-separated list, so this branch can
                    ' address one message to several recipients at once, with UTF-8 applied to the
                    ' sender's display name, subject and body.
                    objMessage.From = New MailAddress(objEmailServerInfo.RequestMailTo, "BraveTra", System.Text.Encoding.UTF8)
                    objMessage.To.Add(objSentMail.EmailAddresses)
                    objMessage.Subject = objSentMail.Subject
                    objMessage.SubjectEncoding = System.Text.Encoding.UTF8
                    objMessage.Body = objSentMail.Body
                    objMessage.BodyEncoding = System.Text.Encoding.UTF8
                    objMessage.IsBodyHtml = True
                    objSmtpServer.Credentials = New NetworkCredential(objEmailServerInfo.SMTPUserName, objEmailServerInfo.SMTPUserPassword)
                    objSmtpServer.Port = objEmailServerInfo.SMTPPort
                    objSmtpServer.Host = objEmailServerInfo.SMTPServerName
                    objSmtpServer.EnableSsl = objEmailServerInfo.STMPSSL
                    objSmtpServer.Send(objMessage)

                Else

                    Dim strFromAddress As String
                    Dim strToAddress As String

                    strFromAddress = objEmailServerInfo.RequestMailTo
                    strToAddress = objSentMail.EmailAddresses

                    ' Here the whole EmailAddresses string must parse as one address. A
                    ' comma-separated list makes the MailAddress constructor throw, which the
                    ' outer Catch turns into a False result. GetMultipleSentMailObjects can split
                    ' such a list into one record per address.
                    Dim objNewMailMessage = New MailMessage(New System.Net.Mail.MailAddress(strFromAddress.Trim), New System.Net.Mail.MailAddress(strToAddress))

                    objNewMailMessage.BodyEncoding = System.Text.Encoding.UTF8
                    objNewMailMessage.Subject = objSentMail.Subject
                    objNewMailMessage.Body = objSentMail.Body
                    objNewMailMessage.Priority = MailPriority.Normal
                    objNewMailMessage.IsBodyHtml = True

                    Dim objMailClient As New SmtpClient

                    Dim objSMTPUserInfo = New System.Net.NetworkCredential(objEmailServerInfo.SMTPUserName, objEmailServerInfo.SMTPUserPassword)

                    objMailClient.Host = objEmailServerInfo.SMTPServerName
                    objMailClient.UseDefaultCredentials = False
                    objMailClient.Credentials = objSMTPUserInfo
                    ' The inner Try disposes the message and client even when Send throws, and the
                    ' exception still propagates to the outer Catch.
                    Try
                        objMailClient.Send(objNewMailMessage)
                    Finally
                        objNewMailMessage.Dispose()
                        objMailClient.Dispose()
                    End Try

                End If
                ' Assigning to the function name sets the return value, and this line is reached
                ' only if nothing above threw.
                SendMailUsingThread = True
            Catch ex As Exception

                ' The error is written to Trace and collected locally but never thrown, so the
                ' caller sees only the False return.
                Dim objError As New TSError

                objError.ErrorId = 1
                objError.Title = "Email Error"
                objError.ClassName = "Module eLib"
                objError.ProvidedValue = ""
                objError.Description = "Reflection Exception from eLib - Send Email()" & vbCrLf
                objError.Description = objError.Description & "The message returned from System is:" & vbCrLf
                objError.Description = objError.Description & ex.Message

                aryErrors.Add(objError)
                System.Diagnostics.Trace.TraceError(objError.Description)

            Finally
                ' Runs whether or not the send succeeded, releasing the message and client created
                ' before the If.
                objMessage.Dispose()
                objSmtpServer.Dispose()
            End Try

        End If

    End Function

    ''' <summary>
    ''' Expands one OutgoingMessage into SentMail records and sends them. The recipient type's Name
    ''' is the class to instantiate, and that object names a second, table-level class. The second
    ''' class loads the recipient by id and builds the SentMail list through GetSentMailObjects.
    ''' Both lookups go through CreateInstance, so recipient type names must match classes in TTS.
    ''' Only records for which SendMail returns True get SentDateTime set to Now and are saved, so a
    ''' failed send leaves no saved record.
    ''' </summary>
    Public Sub Process(ByVal objOutgoingMessage As OutgoingMessage, ByVal strAccountId As String, Optional ByVal nAllow As Boolean = False, Optional ByVal strRoster As String = "", Optional ByVal nIsDownloadVersion As Boolean = False)
        Dim nIndex As Integer
        Dim objSentMail As SentMail
        Dim objSentMails As New SentMails
        Dim objSentMailArray As New ArrayList
        Dim objClass As Object
        Dim objMultipleRecipient As New Object
        Dim strClassName As String
        Dim MLType As New RecipientType
        Dim MLTypes As New RecipientTypes


        MLType = CType(MLTypes.GetById(objOutgoingMessage.RecipientTypeId.ToString), RecipientType)
        strClassName = MLType.Name

        objClass = CreateInstance(strClassName)

        ' This is a late-bound call, so objClass must expose GetTableLevelClassName; if
        ' CreateInstance returned Nothing, the call raises an exception.
        Dim strClassName2 As String = objClass.GetTableLevelClassName

        objMultipleRecipient = CreateInstance(strClassName2)

        ' objClass is reused here to hold the loaded recipient instead of the recipient-type
        ' instance.
        objClass = objMultipleRecipient.GetById(objOutgoingMessage.RecipientId.ToString)

        objSentMailArray = objMultipleRecipient.GetSentMailObjects(objOutgoingMessage, objClass)

        ' For an empty list the loop runs zero times, and nothing is sent or saved.
        For nIndex = 0 To objSentMailArray.Count - 1

            objSentMail = objSentMailArray.Item(nIndex)

            If SendMail(objSentMail, strAccountId, nAllow, nIsDownloadVersion) Then
                objSentMail.SentDateTime = Now
                objSentMails.Save(objSentMail, True, True)
            End If

        Next

    End Sub

    Public Function GetMultipleSentMailObjects(ByRef objSentMail As SentMail) As ArrayList
        Dim nIndex As Integer
        Dim objSentMail2 As SentMail
        Dim objSentMails As New ArrayList
        Dim aryEmailAddress As ArrayList

        aryEmailAddress = New ArrayList

        aryEmailAddress = ParseEmailAddresses(objSentMail.EmailAddresses, ",")

        If aryEmailAddress.Count > 0 Then

            For nIndex = 0 To aryEmailAddress.Count - 1

                objSentMail2 = New SentMail
                objSentMail2 = CType(objSentMail.Copy(True), SentMail)

                objSentMail2.EmailAddresses = aryEmailAddress(nIndex)

                objSentMails.Add(objSentMail2)

            Next

        End If

        Return objSentMails

    End Function

    ''' <summary>
    ''' Fills /xml*Name*xml/ placeholders in the body from an XML parameter string, where an
    ''' element's name is the placeholder and its text is the value. With
    ''' "&lt;p&gt;&lt;Name&gt;Ann&lt;/Name&gt;&lt;/p&gt;", the reader stops on p, steps into Name,
    ''' reads "Ann" and replaces every "/xml*Name*xml/" in the body. VB's Replace with a start of 1
    ''' replaces all occurrences. Malformed or empty XML raises TSException before any replacement.
    ''' </summary>
    Public Function ReplaceParameters(ByVal strEmailBody As String, ByVal strParameterString As String) As String

        Dim aryErrors As New ArrayList
        Dim nIndex As Integer
        Dim strTagName As String
        Dim objXMLDoc As New XmlDocument
        Dim objXMLNodeReader As XmlNodeReader = Nothing
        Dim strTemp As String

        nIndex = 0
        strTagName = ""
        strTemp = ""

        Try
            'Now let's create document root node.
            objXMLDoc.XmlResolver = Nothing
            objXMLDoc.LoadXml(strParameterString)

            objXMLNodeReader = New XmlNodeReader(objXMLDoc)

        Catch ex As System.Xml.XmlException

            Dim objError As New TSError

            objError.ErrorId = 1
            objError.Title = "XML Error"
            objError.ClassName = "Module eLib"
            objError.ProvidedValue = ""
            objError.Description = "XML Exception from eLib - ParseParameters()" & vbCrLf
            objError.Description = objError.Description & "The message returned from System is:" & vbCrLf
            objError.Description = objError.Description & ex.Message

            aryErrors.Add(objError)
            Throw New TSException(aryErrors)

        End Try

        ' Reaching this loop means LoadXml succeeded, since any XmlException was rethrown above,
        ' so the reader is set.
        Do While objXMLNodeReader.Read

            If objXMLNodeReader.IsStartElement AndAlso (Not objXMLNodeReader.IsEmptyElement) Then

                strTagName = objXMLNodeReader.Name
                ' This steps to the first child. If that child is an element, its name replaces
                ' the parent's, so a wrapper's own name is not used as the placeholder.
                objXMLNodeReader.Read()

                If objXMLNodeReader.IsStartElement Then

                    strTagName = objXMLNodeReader.Name

                End If

                ' ReadString returns the text at the current position, so for a leaf element the
                ' value is its inner text.
                strTemp = objXMLNodeReader.ReadString

                strEmailBody = Replace(strEmailBody, "/xml*" & strTagName & "*xml/", strTemp, 1)


            End If

        Loop


        Return strEmailBody

    End Function

    Public Function GetAllTags(ByVal strSubjectnBody As String, ByRef objOutgoingMessage As OutgoingMessage) As ArrayList
        Dim aryTags As New ArrayList
        Dim nCloseDelimiterPosition As Integer

        Dim drArray As DataRow()
        Dim condition As String
        Dim queryString As String
        Dim objcmd As SqlCommand
        Dim objEmailTagDataSet As New DataSet

        Dim objEmailTagDataTable As DataTable
        Dim nIndex As Integer

        Dim strSQL As String = "Select * from tblEmailTag"
        Dim objDataAdapter As New SqlDataAdapter(strSQL, New SqlConnection(Utilities.GetConnectionString))
        Dim nCount As Integer = objDataAdapter.Fill(objEmailTagDataSet, "tblEmailTag")
        Dim objConnection As New System.Data.SqlClient.SqlConnection(Utilities.GetConnectionString)
        Dim objDataReader As SqlDataReader
        Dim objCommand As New SqlCommand(strSQL, objConnection)
        Dim strTagName As String = ""
        condition = ""

        objEmailTagDataTable = New DataTable
        objcmd = New SqlClient.SqlCommand
        objEmailTagDataTable = objEmailTagDataSet.Tables("tblEmailTag")
        objcmd.Connection = New System.Data.SqlClient.SqlConnection(Utilities.GetConnectionString)
        objcmd.Connection.Open()

        Dim nCountTagInSentence As Integer
        Dim strSentence As String
        nCountTagInSentence = 1
        strSentence = strSubjectnBody
        strTagName = ""

        For nIndex = 1 To Len(strSentence)

            nCountTagInSentence = InStr(nCountTagInSentence, strSentence, strSTART_DELIMITER)

            If nCountTagInSentence = 0 Then
                Exit For
            End If

            nCloseDelimiterPosition = InStr(nCountTagInSentence, strSentence, strCLOSE_DELIMITER)

            If nCloseDelimiterPosition = 0 Then
                Exit For
            End If

            strTagName = Mid(strSentence, nCountTagInSentence + 2, nCloseDelimiterPosition - nCountTagInSentence - 2)

            nCountTagInSentence = nCloseDelimiterPosition

            ' Doubling single quotes keeps a quote in the tag name from ending the string literal
            ' in the DataTable filter expression.
            condition = "Name = '" & Replace(strTagName, "'", "''") & "'  And TableName <>  'Function'"
            drArray = objEmailTagDataTable.Select(condition, Nothing, DataViewRowState.CurrentRows)
            Dim objEmailTag = New EmailTag

            If drArray.Length > 0 Then

                ' CommandBehavior.CloseConnection closed the connection when the previous reader
                ' closed, so it is reopened before each database read.
                If objcmd.Connection.State = ConnectionState.Closed Then
                    objcmd.Connection.Open()
                End If
                queryString = "Select * From tblEmailTag where Name = @Name  And TableName <>  'Function'"
                objcmd.CommandText = queryString
                objcmd.Parameters.Clear()
                objcmd.Parameters.AddWithValue("@Name", strTagName)
                objDataReader = objcmd.ExecuteReader(CommandBehavior.CloseConnection)
                ' Only the first returned row is read, and SetValues takes the tag's values from
                ' that row.
                objDataReader.Read()

                objEmailTag.SetValues(objDataReader)
                objEmailTag.Name = strTagName
                If Not objDataReader.IsClosed Then objDataReader.Close()

            Else

                condition = "Name = '" & Replace(strTagName, "'", "''") & "'  And TableName <> 'Function'"
                drArray = objEmailTagDataTable.Select(condition, Nothing, DataViewRowState.CurrentRows)

                If drArray.Length > 0 Then

                    queryString = "Select * From tblEmailTag where Name = @Name  And TableName <> 'Function'"
                    objcmd.CommandText = queryString
                    objcmd.Parameters.Clear()
                    objcmd.Parameters.AddWithValue("@Name", strTagName)

                    objDataReader = objcmd.ExecuteReader()


                    objEmailTag.SetValues(objDataReader)
                    objEmailTag.Name = strTagName

                Else

                    objEmailTag.Name = strTagName

                End If

            End If

            aryTags.Add(objEmailTag)
            objEmailTag = Nothing
        Next

        objcmd.Connection.Close()

        Return aryTags


    End Function

    ''' <summary>
    ''' Turns the tags found in the text into a string of "field As tag" items joined by commas,
    ''' followed by " From " and the distinct table names joined by ", ". For tags FirstName (field
    ''' fname, table tblUser) and City (field city, table tblUser), it returns "fname As
    ''' FirstName,city As City From tblUser". If reading Name or FieldName of any tag throws, a
    ''' TSException with ErrorId 6 is raised and no string is returned.
    ''' </summary>
    Public Function GetAllTagsAsString(ByVal strSubjectnBody As String, ByRef objOutgoingMessage As OutgoingMessage) As String
        Dim aryTags As ArrayList
        Dim nIndex As Integer
        Dim objTsError As TSError
        Dim strTagName As String
        Dim strFieldName As String
        Dim strTableName As String
        Dim strReturn As String = ""
        aryTags = New ArrayList


        aryTags = eLib.GetAllTags(strSubjectnBody, objOutgoingMessage)

        strFieldName = ""
        strTagName = ""
        strTableName = ""

        Dim aryErrors2 As New ArrayList
        objTsError = New TSError


        For nIndex = 0 To aryTags.Count - 1
            Try

                strTagName = aryTags(nIndex).Name.ToString

                strFieldName = aryTags(nIndex).FieldName.ToString


            Catch excp As Exception

                objTsError.ErrorId = 6
                objTsError.Title = "Unknown Tag or Field"
                objTsError.ClassName = "Module eLib"
                objTsError.FieldName = strTagName
                objTsError.Description = " Method GetAllTagsAsString() - Invalid Tag or Field Name"
                aryErrors2.Add(objTsError)
                Throw New TSException(aryErrors2)
            End Try


            ' Tags with an empty name add neither a field item nor a table.
            If strTagName <> "" Then
                If strReturn <> "" Then
                    strReturn = strReturn & ","
                End If
                strReturn = strReturn & strFieldName & " As " & strTagName

                ' The table list keeps a trailing ", ", and both sides are wrapped in ", " so only
                ' whole names match. Searching ", tblUser, " in ", tblUser, " finds the table
                ' already listed, while a name like "tblUse" would not match it.
                If InStr(", " & strTableName, ", " & aryTags(nIndex).TableName.ToString & ", ") = 0 Then
                    strTableName = strTableName & aryTags(nIndex).TableName.ToString & ", "
                End If
            End If
        Next


        If strTableName.Length > 0 Then
            ' Removes the final ", " left by the loop. With no tables the From clause is omitted
            ' and only the field list, possibly empty, is returned.
            strTableName = Mid(strTableName, 1, Len(strTableName) - 2)
            strReturn = strReturn & " From " & strTableName
        End If


        Return strReturn


    End Function

    ''' <summary>
    ''' Builds and sends the trial welcome email from the given name, login email, password,
    ''' activation key and expiry date. User-supplied values are HTML-encoded, so characters such as
    ''' &lt; in the name render as text in the HTML body. Sending passes nAllow as True, so the mail
    ''' goes out even when the stored AllowEmail flag is off. The result is SendMail's Boolean, and
    ''' the SentMail is not saved here.
    ''' </summary>
    Public Function SendRegistrationTrialInHouseMail(ByVal strName As String, ByVal strEmail As String, ByVal strPassword As String, ByVal strExpiry As DateTime, ByVal strAccountId As String, ByVal strActivationKey As String) As Boolean
        Dim objSentMail As SentMail
        Dim strEmailBody As String = ""
        Dim strSubjectnBody As String = ""
        objSentMail = New SentMail
        strSubjectnBody = strSubjectnBody & "BraveTra Free 30-day Trial - www.vendor.example"
        strEmailBody = strEmailBody & "<strong>Hi " & WebUtility.HtmlEncode(strName) & ",</strong><br/>"
        strEmailBody = strEmailBody & "Welcome to your BraveTra Free 30-day Trial In-House Service Account! <br/>"
        strEmailBody = strEmailBody & "Your Trial account is fully operational for 30 days from the date of this email, and will end on " & strExpiry.ToLongDateString & ". <br/>"
        strEmailBody = strEmailBody & " <br/>"
        strEmailBody = strEmailBody & "<strong>TRIAL LOGON DETAILS</strong>   <br/>"
        strEmailBody = strEmailBody & "Go to www.vendor.example/download.aspx and download the braveTra application, after the installation enter the following details into the Activation, Login & Password fields: <br/>"
        strEmailBody = strEmailBody & "Activation Key = " & WebUtility.HtmlEncode(strActivationKey) & " (First time only) <br/>"
        strEmailBody = strEmailBody & "Email Address = " & WebUtility.HtmlEncode(strEmail) & "<br/>"
        strEmailBody = strEmailBody & "Password = " & WebUtility.HtmlEncode(strPassword) & "<br/>"
        strEmailBody = strEmailBody & " <br/>"
        strEmailBody = strEmailBody & "<strong>GETTING STARTED</strong> <br/>"
        strEmailBody = strEmailBody & "To help you get started, please refer to the Start Up when you login into application. Follow step-by-step instructions on how to set up Today Timehsheet for your business. <br/>"
        strEmailBody = strEmailBody & " <br/>"
        strEmailBody = strEmailBody & "<strong>NEED MORE HELP?</strong>  <br/>"
        strEmailBody = strEmailBody & "Your BraveTra Trial Hosted Service Account is fully supported by the BraveTra Support Centre. If you need any assistance you can:  <br/>"
        strEmailBody = strEmailBody & "•" & vbTab & "Email: support@vendor.example  <br/>"
        strEmailBody = strEmailBody & " <br/>"
        strEmailBody = strEmailBody & "<strong>PURCHASING BRAVETRA</strong> <br/>"
        strEmailBody = strEmailBody & "BraveTra is available as: <br/>"
        strEmailBody = strEmailBody & "•" & vbTab & "A fully-hosted timesheet solution offered on a low cost monthly subscription.  <br/>"
        strEmailBody = strEmailBody & "(USD$ 4/- per month per user for a Standard Package)  <br/>"
        strEmailBody = strEmailBody & "•" & vbTab & "A downloadable licenced package that you deploy In-House.  <br/>"
        strEmailBody = strEmailBody & "(from USD$ 150/- per month for unlimited-users as Enterprise Package)  <br/>"
        strEmailBody = strEmailBody & "•" & vbTab & "A tailored custom solution for clients who have specific timesheet requirements.  <br/>"
        strEmailBody = strEmailBody & "(contact sales@vendor.example  for a quote)  <br/>"
        strEmailBody = strEmailBody & " <br/>"
        strEmailBody = strEmailBody & "For further information on pricing options and plans view our complete pricing online. <br/>"
        strEmailBody = strEmailBody & " <br/>"
        strEmailBody = strEmailBody & "Thank you for taking the time to evaluate BraveTra. If we can be of any further assistance during your evaluation process then please don't hesitate to email/contact us. <br/>"
        strEmailBody = strEmailBody & " <br/>"
        strEmailBody = strEmailBody & "Best regards, <br/>"
        strEmailBody = strEmailBody & " <br/>"
        strEmailBody = strEmailBody & "<strong>BraveTra Sales</strong> <br/>"
        strEmailBody = strEmailBody & "Email:      sales@vendor.example <br/>"

        ' New Guid throws FormatException for a malformed account id, before any send is
        ' attempted.
        objSentMail.AccountId = New Guid(strAccountId)
        objSentMail.EmailAddresses = strEmail
        objSentMail.Body = strEmailBody
        objSentMail.Subject = strSubjectnBody
        objSentMail.RecipientId = New Guid(strAccountId)
        ' SentDateTime is set before sending, so it holds the build time whether or not the send
        ' succeeds.
        objSentMail.SentDateTime = Now

        Return eLib.SendMail(objSentMail, strAccountId, True)

    End Function

#End Region

End Module
