Imports System.Data.SqlClient
Imports System.Xml
Imports System.Reflection

Public Class elibEmail

    Const strSTART_DELIMITER As String = "/*"
    Const strCLOSE_DELIMITER As String = "*/"
    Const strSTART_FDELIMITER As String = "/f*"
    Const strCLOSE_FDELIMITER As String = "*f/"

    ''' <summary>
    ''' Creates a Instance of  an objects.
    ''' </summary>
    ''' <param name="strClassName">Classname return a System.object </param>
    ''' <returns>It returns System.Object objects. Based on the provided Class Name</returns>
    ''' <remarks></remarks>

    '-=- You can safely alter the body of this function but do not change its signature -=-

    Public Function CreateInstance(ByVal strClassName As String) As Object

        ' Assembly.CreateInstance returns Nothing, not an error, when the assembly has no such
        ' type; only load or construction failures reach the Catch.
        Dim objObject As Object
        Dim arlError As New ArrayList
        Try
            'Tell the CLR to create an instance of an object
            'wit the plied Full Class Name
            Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.Load("TTS")
            ' The class name is qualified with the "TTS." namespace, so callers pass the bare
            ' class name, such as a recipient type's Name.
            objObject = objAssembly.CreateInstance("TTS." + strClassName)

        Catch ex As Exception

            ' Return the error in an TSException Collection
            Dim objError As New TSError
            objError.ErrorId = 1
            objError.Title = "Reflection Error"
            objError.ClassName = "Module eLib"
            objError.ProvidedValue = ""
            objError.Description = "Reflection Exception from eLib - CreateInstance()" & vbCrLf
            objError.Description &= "The message returned from System is:" & vbCrLf
            objError.Description &= ex.Message

            arlError.Add(objError)

            Throw New TSException(arlError)

        End Try
        Return objObject
    End Function


    Public Function ParseEmailAddresses(ByVal strEmailAddressString As String, _
                                        ByVal strCriteria As String) As ArrayList
        ' The string is split on strCriteria, each piece is trimmed and empty pieces are dropped;
        ' an empty input skips the loop and returns an empty list.
        Dim arlEmailAddresses As New ArrayList
        Dim nPosA, nPosB, cntA, cntB As Integer
        Dim strEmailAddress As String

        cntB = 1
        nPosB = 1

        ' The For bound only caps the passes; each pass takes one piece and the loop exits once no
        ' further separator is found.
        For cntA = 1 To Len(strEmailAddressString)

            ' Find Start of "Tag"
            nPosA = InStr(cntB, strEmailAddressString, strCriteria, vbBinaryCompare)
            If nPosA = 0 Then
                strEmailAddress = Mid(strEmailAddressString, cntB, _
                Len(strEmailAddressString))
                Else
                strEmailAddress = Mid(strEmailAddressString, cntB, _
                nPosA - cntB)
            End If

            ' Scanning resumes one character after the separator, which fits the one-character ","
            ' callers pass; e.g. "a, b,,c" yields "a", "b", a skipped empty piece, then "c".
            cntB = nPosA + 1

            If Len(LTrim(RTrim(strEmailAddress))) <> 0 Then
                arlEmailAddresses.Add(LTrim(RTrim(strEmailAddress)))
            End If

            If nPosA = 0 Then Exit For

        Next

        Return arlEmailAddresses

    End Function

    ''' <summary>
    ''' Send a Mail object throguh the In-House SMTP server
    ''' </summary>
    ''' <param name="objSentMail">The instantiated object</param>
    ''' <returns></returns>Boolean
    ''' <remarks></remarks>

    Public Function SendMail(ByRef objSentMail As SentMail, ByVal strAccountId As String, _
                             Optional ByVal nAllow As Boolean = False) As Boolean

        Dim hasBeenSent As Boolean
        Dim arlError As ArrayList
        Dim mymessage As New System.Net.Mail.MailMessage
        Dim objServer As EmailServerInfo
        Dim objServers As EmailServerInfos
        Dim mailobj As New System.Net.Mail.SmtpClient

        ' The flag stays False when sending is switched off, so Process then skips recording the
        ' mail.
        hasBeenSent = False
        objServer = New EmailServerInfo()
        objServers = New EmailServerInfos()
        ' Server settings come from one fixed EmailServerInfo record, not from strAccountId.
        objServer = objServers.GetById("ffb04aa6-be1b-4ab4-a320-a3ea2cb43566")
        arlError = New ArrayList

        ' nAllow overrides the server's AllowEmail switch, and SendRegistrationTrialInHouseMail
        ' passes True so its mail goes out regardless.
        If objServer.AllowEmail = True Or nAllow Then
            Try
                ' set message properties
                mymessage.From = New System.Net.Mail.MailAddress(objServer.RequestMailTo, "BraveTra", System.Text.Encoding.UTF8)
                ' MailAddressCollection.Add accepts a comma-separated list, so one SentMail can
                ' address several recipients in a single message.
                mymessage.To.Add(objSentMail.EmailAddresses)
                mymessage.Subject = objSentMail.Subject
                mymessage.SubjectEncoding = System.Text.Encoding.UTF8
                mymessage.Body = objSentMail.Body
                mymessage.BodyEncoding = System.Text.Encoding.UTF8
                ' Bodies are sent as HTML, which is why template text here uses tags such as
                ' <br/>.
                mymessage.IsBodyHtml = True

                mailobj.Credentials = New System.Net.NetworkCredential(objServer.SMTPUserName, objServer.SMTPUserPassword)
                mailobj.Port = objServer.SMTPPort
                mailobj.Host = objServer.SMTPServerName
                mailobj.EnableSsl = objServer.STMPSSL
                mailobj.Send(mymessage)

                'set response value
                hasBeenSent = True

            Catch ex As Exception
                Dim objError As New TSError
                objError.ErrorId = 1
                objError.Title = "Email Error"
                objError.ClassName = "Module eLib"
                objError.ProvidedValue = ""
                objError.Description = "Reflection Exception from eLib - Send Email()" & vbCrLf
                objError.Description &= "The message returned from System is:" & vbCrLf
                objError.Description &= ex.Message

                arlError.Add(objError)

                ' A send failure surfaces as a TSException, and the Finally block still disposes
                ' the message and client first.
                Throw New TSException(arlError)
            Finally
                mymessage.Dispose()
                mailobj.Dispose()
            End Try

        Else
            ' On the disabled path nothing is sent, both objects are released and False is
            ' returned.
            mymessage.Dispose()
            mailobj.Dispose()
        End If

        Return hasBeenSent

    End Function

    Public Sub Process(ByVal objOutgoingMessage As OutgoingMessage, ByVal strAccountId As String, Optional ByVal nAllow As Boolean = False, _
                       Optional ByVal strRoster As String = "")

        Dim strTableName As String
        Dim strClassName As String
        Dim I As Integer
        Dim arlSentMails As ArrayList
        Dim objSentMail As SentMail
        Dim objSentMails As New SentMails
        Dim objEntity As Object
        Dim objObject As New Object
        Dim objRecipientType As New RecipientType
        Dim objRecipientTypes As New RecipientTypes

        arlSentMails = New ArrayList

        ' The recipient type's Name is used as a record class name; e.g. a Name of
        ' "EmailNotification" creates an EmailNotification, whose GetTableLevelClassName gives
        ' "EmailNotifications".
        objRecipientType = objRecipientTypes.GetById(objOutgoingMessage.RecipientTypeId.ToString)
        strTableName = objRecipientType.Name
        objEntity = eLib.CreateInstance(strTableName)
        strClassName = objEntity.GetTableLevelClassName

        ' get actual recipient related to current recipient type
        objObject = eLib.CreateInstance(strClassName)
        ' Methods on objObject are called late-bound through Object, so the table class must
        ' expose GetById and GetSentMailObjects with matching parameters.
        objEntity = objObject.GetById(objOutgoingMessage.RecipientId.ToString)

        ' get list of recipients for this alert
        arlSentMails = objObject.GetSentMailObjects(objOutgoingMessage, objEntity)

        ' loop through outputs from the searches
        For I = 0 To arlSentMails.Count - 1
            objSentMail = arlSentMails(I)
            ' Only mails that SendMail reports as sent get a timestamp and are saved; a thrown
            ' send error leaves the loop, so later mails are not sent.
            If SendMail(objSentMail, strAccountId, nAllow) Then
                objSentMail.SentDateTime = Now()
                objSentMails.Save(objSentMail)
            End If
        Next

    End Sub
    Public Function GetMultipleSentMailObjects(ByRef objSentMail As SentMail) As ArrayList
        Dim arlSentMails As New ArrayList
        Dim arlEmailAddresses As New ArrayList
        Dim I As Integer
        Dim objSentMail2 As SentMail

        ' One SentMail fans out into a copy per comma-separated address, e.g. "a@x, b@y" gives two
        ' objects, each carrying one address; a string with no non-blank address gives an empty
        ' list.
        arlEmailAddresses = ParseEmailAddresses(objSentMail.EmailAddresses, ",")
        If arlEmailAddresses.Count > 0 Then
            For I = 0 To arlEmailAddresses.Count - 1
                objSentMail2 = New SentMail
                ' Copy(True) asks the source for a clone, so each copy starts from the source's
                ' other fields.
                objSentMail2 = objSentMail.Copy(True)
                objSentMail2.EmailAddresses = arlEmailAddresses(I)
                arlSentMails.Add(objSentMail2)
            Next
        End If

        Return arlSentMails

    End Function
    Function ReplaceParameters(ByVal strEmailBody As String, ByVal strParameterString As String) As String
        Dim m_arlError As New ArrayList
        Dim objXmlDocument As XmlDocument
        Dim objXmlNodeReader As XmlNodeReader
        Dim nLoopA As Integer

        objXmlDocument = New XmlDocument
        ' With no resolver set, loading the document does not fetch external resources.
        objXmlDocument.XmlResolver = Nothing
        Try
            ' load xml document
            objXmlDocument.LoadXml(strParameterString)

            ' create node reader
            objXmlNodeReader = New XmlNodeReader(objXmlDocument)
        Catch xx As XmlException
            Dim objError As New TSError
            objError.ErrorId = 1
            objError.Title = "XML Error"
            objError.ClassName = "Module eLib"
            objError.ProvidedValue = ""
            objError.Description = "XML Exception from eLib - ParseParameters()" & vbCrLf
            objError.Description &= "The message returned from System is:" & vbCrLf
            objError.Description &= xx.Message

            m_arlError.Add(objError)

            Throw New TSException(m_arlError)
        End Try

        ' nested variables
        Dim strTagName = ""
        Dim strTagValue = ""


        ' snapshot defaults to
        nLoopA = 0

        ' For a parameter string such as <Params><Name>Ann</Name></Params>, the reader visits
        ' Params, steps to Name, reads "Ann" and substitutes it.
        Do While objXmlNodeReader.Read

            With objXmlNodeReader

                ' Empty elements such as <Name/> carry no value and are skipped.
                If .IsStartElement AndAlso Not .IsEmptyElement Then

                    ' get name of new tag
                    strTagName = .Name

                    ' move to value part of tag
                    .Read()

                    ' check whether read is actually moving to start of another tag
                    If .IsStartElement Then
                        strTagName = .Name
                    End If

                    ' read tag value
                    strTagValue = .ReadString
                    ' Every occurrence of the marker is replaced, e.g. "Dear /xml*Name*xml/"
                    ' becomes "Dear Ann".
                    strEmailBody = Replace(strEmailBody, "/xml*" & strTagName & "*xml/", strTagValue)

                End If

            End With

        Loop

        ReplaceParameters = strEmailBody

    End Function

    Public Function GetAllTags(ByVal strSubjectnBody As String, ByRef objOutgoingMessage As OutgoingMessage) As ArrayList
        Dim arlEmailTag As New ArrayList
        Dim command, CommandThing As SqlCommand
        Dim strSQL As String
        Dim rowCount As Integer

        Dim SqlDA As SqlDataAdapter
        Dim Connection As SqlConnection
        Dim DesiredRow As DataRow()
        Dim intStartPos As Integer
        Dim intEndPos As Integer
        Dim cntA As Integer
        Dim ds As New System.Data.DataSet
        Dim strEmailCriteria As String
        Dim myrdr2 As SqlDataReader
        Dim strSQL2, strEmailTitle, strEmailBody As String
        Dim dtView As DataTable
        Dim EmailSubjectnBody As String

        strSQL = "Select * from tblEmailTag"
        ' The whole tag table is loaded once into memory, so each name is checked with
        ' DataTable.Select before the database is queried.
        SqlDA = New SqlDataAdapter(strSQL, New SqlConnection(Utilities.GetConnectionString))
        rowCount = SqlDA.Fill(ds, "tblEmailTag")
        Connection = New SqlConnection(Utilities.GetConnectionString)
        CommandThing = New SqlCommand(strSQL, Connection)

        Dim strTemp, strFinal As String
        strEmailTitle = "" : strEmailBody = ""

        dtView = New DataTable
        command = New SqlCommand
        dtView = ds.Tables("tblEmailTag")
        command.Connection = New SqlConnection(Utilities.GetConnectionString)
        command.Connection.Open()

        intEndPos = 1
        EmailSubjectnBody = strSubjectnBody
        strFinal = ""
        ' Each pass extracts one tag; the loop ends at the first missing opening or closing
        ' delimiter, and the For bound only caps the passes.
        For cntA = 1 To Len(EmailSubjectnBody)
            intStartPos = InStr(intEndPos, EmailSubjectnBody, strSTART_DELIMITER, vbBinaryCompare)
            If intStartPos = 0 Then Exit For

            ' Find End
            intEndPos = InStr(intStartPos, EmailSubjectnBody, strCLOSE_DELIMITER, vbBinaryCompare)
            If intEndPos = 0 Then Exit For

            ' get Seach criteria
            strTemp = Mid(EmailSubjectnBody, intStartPos + 2, intEndPos - intStartPos - 2)
            ' added last as its end of current tag we have read
            intStartPos = intEndPos
            ' get tag key criteria
            ' 1 way of getting table that we reading from
            ' find the row with designated Name
            strEmailCriteria = "Name = '" & Replace(strTemp, "'", "''") & "'  And TableName <>  'Function'"
            DesiredRow = dtView.Select(strEmailCriteria, Nothing, DataViewRowState.CurrentRows)
            Dim objEmailTag As New EmailTag

            If DesiredRow.Length > 0 Then
                ' Because CloseConnection makes closing the reader also close the connection, the
                ' connection is reopened before each query.
                If command.Connection.State = ConnectionState.Closed Then command.Connection.Open()

                strSQL2 = "Select * From tblEmailTag where Name = @Name  And TableName <>  'Function'"
                command.CommandText = strSQL2
                command.Parameters.Clear()
                ' The database query uses a parameter, so the tag name needs no quoting here.
                command.Parameters.AddWithValue("@Name", strTemp)
                myrdr2 = command.ExecuteReader(CommandBehavior.CloseConnection)
                myrdr2.Read()
                ' Only the first matching row is read into the EmailTag, and Name is then set to
                ' the text found in the template.
                objEmailTag.SetValues(myrdr2)
                objEmailTag.Name = strTemp
                If Not myrdr2.IsClosed Then myrdr2.Close()
            Else
                strEmailCriteria = "Name = '" & Replace(strTemp, "'", "''") & "'  And TableName <> 'Function'"
                DesiredRow = dtView.Select(strEmailCriteria, Nothing, DataViewRowState.CurrentRows)

                ' search for mythology criteria
                If DesiredRow.Length > 0 Then
                    ' get table key
                    strSQL2 = "Select * From tblEmailTag where Name = @Name  And TableName <> 'Function'"
                    command.CommandText = strSQL2
                    command.Parameters.Clear()
                    command.Parameters.AddWithValue("@Name", strTemp)
                    myrdr2 = command.ExecuteReader()
                    objEmailTag.SetValues(myrdr2)
                    objEmailTag.Name = strTemp
                Else
                    ' A name with no matching row still yields an EmailTag holding only the name,
                    ' so the list has one entry per tag found, in template order.
                    objEmailTag.Name = strTemp
                End If
            End If

            arlEmailTag.Add(objEmailTag)
            objEmailTag = Nothing
        Next
        command.Connection.Close()
        Return arlEmailTag
    End Function
    Public Function GetAllTagsAsString(ByVal strSubjectnBody As String, ByRef objOutgoingMessage As OutgoingMessage) As String
        Dim arlEmailTag As New ArrayList
        Dim EmailSubjectnBody, strPart2, strName, strTables As String
        Dim I As Integer
        Dim objTSError As TSError
        Dim arlTSException As ArrayList

        EmailSubjectnBody = ""
        arlEmailTag = GetAllTags(strSubjectnBody, objOutgoingMessage)
        strPart2 = ""
        strName = ""
        strTables = ""
        arlTSException = New ArrayList
        objTSError = New TSError

        ' This builds "Field As Name,... From Table1, Table2"; e.g. tags FirstName (field FName)
        ' and Company (field CName), both in tblUser, give "FName As FirstName,CName As Company
        ' From tblUser".
        For I = 0 To arlEmailTag.Count - 1

            Try
                strPart2 = arlEmailTag(I).Name.ToString
                strName = arlEmailTag(I).FieldName.ToString
            Catch exp As Exception
                ' Any failure reading Name or FieldName aborts the whole call with TSError 6,
                ' carrying the last name read.
                objTSError.ErrorId = 6
                objTSError.Title = "Unknown Tag or Field"
                objTSError.ClassName = "Module eLib"
                objTSError.FieldName = strPart2
                objTSError.Description = " Method GetAllTagsAsString() - Invalid Tag or Field Name"
                arlTSException.Add(objTSError)
                Throw New TSException(arlTSException)
            End Try

            ' Tags with an empty name add nothing to the list or the tables.
            If strPart2 <> "" Then
                If EmailSubjectnBody <> "" Then EmailSubjectnBody = EmailSubjectnBody & ","
                EmailSubjectnBody = EmailSubjectnBody & strName & " As " & strPart2
                ' The duplicate check looks for the whole table name in the list built so far.
                If InStr(", " & strTables, ", " & arlEmailTag(I).TableName.ToString & ", ") = 0 Then
                    strTables = strTables & arlEmailTag(I).TableName.ToString & ", "
                End If
            End If

        Next

        If strTables.Length > 0 Then
            ' The trailing ", " left by the last table is dropped, and with no tables no From
            ' clause is added.
            strTables = Mid(strTables, 1, Len(strTables) - 2)
            EmailSubjectnBody = EmailSubjectnBody & " From " & strTables
        End If

        GetAllTagsAsString = EmailSubjectnBody
    End Function
    Public Function SendRegistrationTrialInHouseMail(ByVal strName As String, ByVal strEmail As String, _
                                            ByVal strPassword As String, ByVal strExpiry As Date,
                                            ByVal strAccountId As String, ByVal strActivationKey As String) As Boolean
        Dim strEmailBody As String = ""
        Dim strEmailTitle As String = ""
        Dim objSentMail As New SentMail

        ' The message is built as fixed HTML from the account details, with the expiry shown
        ' through ToLongDateString.
        strEmailTitle &= "BraveTra Free 30-day Trial - www.vendor.example"

        strEmailBody &= "<strong>Hi " & strName & ",</strong><br/>"
        strEmailBody &= "Welcome to your BraveTra Free 30-day Trial In-House Service Account! <br/>"
        strEmailBody &= "Your Trial account is fully operational for 30 days from the date of this email, and will end on " & strExpiry.ToLongDateString & ". <br/>"
        strEmailBody &= " <br/>"
        strEmailBody &= "<strong>TRIAL LOGON DETAILS</strong>   <br/>"
        strEmailBody &= "Go to www.vendor.example/download.aspx and download the braveTra application, after the installation enter the following details into the Activation, Login & Password fields: <br/>"
        strEmailBody &= "Activation Key = " & strActivationKey & " (First time only) <br/>"
        strEmailBody &= "Email Address = " & strEmail & "<br/>"
        strEmailBody &= "Password = " & strPassword & "<br/>"
        strEmailBody &= " <br/>"
        strEmailBody &= "<strong>GETTING STARTED</strong> <br/>"
        strEmailBody &= "To help you get started, please refer to the Start Up when you login into application. Follow step-by-step instructions on how to set up Today Timehsheet for your business. <br/>"
        strEmailBody &= " <br/>"
        strEmailBody &= "<strong>NEED MORE HELP?</strong>  <br/>"
        strEmailBody &= "Your BraveTra Trial Hosted Service Account is fully supported by the BraveTra Support Centre. If you need any assistance you can:  <br/>"
        strEmailBody &= "•" & vbTab & "Email: support@vendor.example  <br/>"
        strEmailBody &= " <br/>"
        strEmailBody &= "<strong>PURCHASING BRAVETRA</strong> <br/>"
        strEmailBody &= "BraveTra is available as: <br/>"
        strEmailBody &= "•" & vbTab & "A fully-hosted timesheet solution offered on a low cost monthly subscription.  <br/>"
        strEmailBody &= "(USD$ 4/- per month per user for a Standard Package)  <br/>"
        strEmailBody &= "•" & vbTab & "A downloadable licenced package that you deploy In-House.  <br/>"
        strEmailBody &= "(from USD$ 150/- per month for unlimited-users as Enterprise Package)  <br/>"
        strEmailBody &= "•" & vbTab & "A tailored custom solution for clients who have specific timesheet requirements.  <br/>"
        strEmailBody &= "(contact sales@vendor.example  for a quote)  <br/>"
        strEmailBody &= " <br/>"
        strEmailBody &= "For further information on pricing options and plans view our complete pricing online. <br/>"
        strEmailBody &= " <br/>"
        strEmailBody &= "Thank you for taking the time to evaluate BraveTra. If we can be of any further assistance during your evaluation process then please don't hesitate to email/contact us. <br/>"
        strEmailBody &= " <br/>"
        strEmailBody &= "Best regards, <br/>"
        strEmailBody &= " <br/>"
        strEmailBody &= "<strong>BraveTra Sales</strong> <br/>"
        strEmailBody &= "Email:      sales@vendor.example <br/>"

        ' New Guid throws on text that is not a Guid, before any mail is attempted.
        objSentMail.AccountId = New Guid(strAccountId)
        objSentMail.EmailAddresses = strEmail
        objSentMail.Body = strEmailBody
        objSentMail.Subject = strEmailTitle
        objSentMail.RecipientId = New Guid(strAccountId)
        ' SentDateTime is set before sending, and this method does not save the SentMail.
        objSentMail.SentDateTime = Now()

        ' With nAllow True, this mail is sent even when the server record disables email, and
        ' SendMail's result is returned.
        SendRegistrationTrialInHouseMail = SendMail(objSentMail, strAccountId, True)

    End Function
End Class
