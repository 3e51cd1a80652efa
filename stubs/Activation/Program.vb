' Stand-in for the licence server: the Activation SOAP web service (http://tempuri.org/) that
' 004_DalmeNex calls through Activation.activationSoapClient (Login.aspx, Account.aspx).
' It always refuses: GetAccount answers a DataSet with the tables tblAccount and tblLicense and
' no rows (no account), GetFinalActivationKey answers no key. Plain SOAP 1.1 over HTTP on
' 127.0.0.1 (port from the first argument, default 8091).
Module Program

    Private Const strSoapNs As String = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Const strServiceNs As String = "http://tempuri.org/"

    Sub Main(ByVal args As String())
        Dim strPort As String = If(args.Length > 0, args(0), "8091")
        Dim objListener As New HttpListener
        objListener.Prefixes.Add("http://127.0.0.1:" & strPort & "/")
        objListener.Start()
        Console.WriteLine("Activation stand-in (always refuses) on http://127.0.0.1:" & strPort & "/activation.asmx")
        Do
            Dim objContext As HttpListenerContext = objListener.GetContext()
            Try
                Answer(objContext)
            Catch ex As Exception
                Console.Error.WriteLine(ex.ToString())
            End Try
        Loop
    End Sub

    Private Sub Answer(ByVal objContext As HttpListenerContext)
        Dim strRequest As String
        Using objReader As New StreamReader(objContext.Request.InputStream, Encoding.UTF8)
            strRequest = objReader.ReadToEnd()
        End Using
        ' The operation is named by the SOAPAction header, else by the body's first element.
        Dim strOperation As String = (If(objContext.Request.Headers("SOAPAction"), "")).Trim(""""c)
        strOperation = strOperation.Substring(strOperation.LastIndexOf("/"c) + 1)
        If strOperation = "" AndAlso strRequest <> "" Then
            Dim objRequest As New XmlDocument
            objRequest.LoadXml(strRequest)
            Dim objBody As XmlNode = objRequest.GetElementsByTagName("Body", strSoapNs)(0)
            If objBody IsNot Nothing AndAlso objBody.FirstChild IsNot Nothing Then strOperation = objBody.FirstChild.LocalName
        End If
        Console.WriteLine(Now.ToString("s") & " " & objContext.Request.HttpMethod & " " & strOperation & ": refused")

        Dim strResult As String
        Select Case strOperation
            Case "GetAccount"
                strResult = "<GetAccountResult>" & EmptyAccountDataSet() & "</GetAccountResult>"
            Case "GetFinalActivationKey"
                strResult = ""
            Case Else
                Reply(objContext, 500, "<soap:Fault><faultcode>soap:Client</faultcode><faultstring>Unknown operation '" & SecurityElementEscape(strOperation) & "'</faultstring></soap:Fault>")
                Return
        End Select
        Reply(objContext, 200, "<" & strOperation & "Response xmlns=""" & strServiceNs & """>" & strResult & "</" & strOperation & "Response>")
    End Sub

    ' tblAccount and tblLicense with the columns Login reads, and no rows.
    Private Function EmptyAccountDataSet() As String
        Dim objDataSet As New DataSet("NewDataSet")
        Dim tblAccount As DataTable = objDataSet.Tables.Add("tblAccount")
        For Each strColumn As String In ("AccountId StatusId StatusChangeDate LoginId AccountTypeId StartDate ExpiryDate NumberOfUser PaymentCode Organization Password InitialKey PackageId CreationDate OrganizationInformation Address1 Address2 StateProvince City CountryId Telephone Fax CompanyURL CurrencyId UserInterfaceLanguageId TimeZoneId EmailAddress FirstName MiddleName LastName ZipCode").Split(" "c)
            tblAccount.Columns.Add(strColumn)
        Next
        Dim tblLicense As DataTable = objDataSet.Tables.Add("tblLicense")
        For Each strColumn As String In ("LicenseId AccountId CreationDate License_ProductId License_ProductKey License_ProductName License_VersionMajor License_VersionMinner StatusId").Split(" "c)
            tblLicense.Columns.Add(strColumn)
        Next
        Dim objSettings As New XmlWriterSettings With {.OmitXmlDeclaration = True}
        Dim objSchema As New StringBuilder
        Using objWriter As XmlWriter = XmlWriter.Create(objSchema, objSettings)
            objDataSet.WriteXmlSchema(objWriter)
        End Using
        Dim objDiffGram As New StringBuilder
        Using objWriter As XmlWriter = XmlWriter.Create(objDiffGram, objSettings)
            objDataSet.WriteXml(objWriter, XmlWriteMode.DiffGram)
        End Using
        Return objSchema.ToString() & objDiffGram.ToString()
    End Function

    Private Sub Reply(ByVal objContext As HttpListenerContext, ByVal intStatus As Integer, ByVal strBody As String)
        Dim strEnvelope As String = "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""" & strSoapNs & """ xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema""><soap:Body>" & strBody & "</soap:Body></soap:Envelope>"
        Dim bytBody As Byte() = New UTF8Encoding(False).GetBytes(strEnvelope)
        objContext.Response.StatusCode = intStatus
        objContext.Response.ContentType = "text/xml; charset=utf-8"
        objContext.Response.ContentLength64 = bytBody.Length
        objContext.Response.OutputStream.Write(bytBody, 0, bytBody.Length)
        objContext.Response.Close()
    End Sub

    Private Function SecurityElementEscape(ByVal strText As String) As String
        Return System.Security.SecurityElement.Escape(strText)
    End Function
End Module
