' Drives pages as a browser does: GET, then POST back with the page's hidden fields; keeps cookies
' (the ASP.NET session) and follows redirects.
Public Class Browser
    Private ReadOnly objCookies As New CookieContainer
    Public strPage As String = ""
    Public strLastUrl As String = ""

    Public Function [Get](ByVal strUrl As String) As String
        Dim objRequest As HttpWebRequest = CType(WebRequest.Create(SiteFixture.strBase & strUrl), HttpWebRequest)
        objRequest.CookieContainer = objCookies
        Return Read(objRequest)
    End Function

    ' Posts the form of the last page back to strUrl with its hidden fields and the given fields.
    Public Function PostBack(ByVal strUrl As String, ByVal ParamArray arFields As String()) As String
        Dim sbBody As New StringBuilder
        Dim lstFields As List(Of String) = Fields(arFields)
        For i As Integer = 0 To lstFields.Count - 1 Step 2
            sbBody.Append(lstFields(i) & "=" & WebUtility.UrlEncode(lstFields(i + 1)) & "&")
        Next
        Return Post(strUrl, Encoding.UTF8.GetBytes(sbBody.ToString()), "application/x-www-form-urlencoded")
    End Function

    ' Posts the whole form of the last page as a browser sends it (enabled fields, checked boxes, selected
    ' options, text areas), the given fields replacing theirs (Nothing leaves one out).
    Public Function PostForm(ByVal strUrl As String, ByVal ParamArray arChanges As String()) As String
        Dim colFields As New Specialized.OrderedDictionary
        For Each objMatch As Match In Regex.Matches(strPage, "<input([^>]*)>|<select[^>]*name=""([^""]+)""[^>]*>(.*?)</select>|<textarea[^>]*name=""([^""]+)""[^>]*>(.*?)</textarea>", RegexOptions.Singleline)
            If objMatch.Groups(2).Success Then
                Dim objOption As Match = Regex.Match(objMatch.Groups(3).Value, "<option selected=""selected"" value=""([^""]*)""")
                If Not objOption.Success Then objOption = Regex.Match(objMatch.Groups(3).Value, "<option[^>]*value=""([^""]*)""")
                If objOption.Success Then colFields(objMatch.Groups(2).Value) = WebUtility.HtmlDecode(objOption.Groups(1).Value)
            ElseIf objMatch.Groups(4).Success Then
                colFields(objMatch.Groups(4).Value) = WebUtility.HtmlDecode(objMatch.Groups(5).Value)
            Else
                Dim strInput As String = objMatch.Groups(1).Value
                Dim strType As String = Regex.Match(strInput, "type=""([^""]*)""").Groups(1).Value
                Dim strName As String = Regex.Match(strInput, "name=""([^""]*)""").Groups(1).Value
                If strName = "" OrElse {"submit", "image", "button", "file"}.Contains(strType) OrElse strInput.Contains("disabled=") Then Continue For
                If (strType = "checkbox" OrElse strType = "radio") AndAlso Not strInput.Contains("checked") Then Continue For
                Dim strValue As String = Regex.Match(strInput, "value=""([^""]*)""").Groups(1).Value
                colFields(strName) = If(strType = "checkbox" AndAlso strValue = "", "on", WebUtility.HtmlDecode(strValue))
            End If
        Next
        For i As Integer = 0 To arChanges.Length - 1 Step 2
            If arChanges(i + 1) Is Nothing Then colFields.Remove(arChanges(i)) Else colFields(arChanges(i)) = arChanges(i + 1)
        Next
        Dim sbBody As New StringBuilder
        For Each strKey As String In colFields.Keys
            sbBody.Append(WebUtility.UrlEncode(strKey) & "=" & WebUtility.UrlEncode(CStr(colFields(strKey))) & "&")
        Next
        Return Post(strUrl, Encoding.UTF8.GetBytes(sbBody.ToString()), "application/x-www-form-urlencoded")
    End Function

    ' The same as multipart/form-data with one file after the fields (an upload postback).
    Public Function PostFile(ByVal strUrl As String, ByVal strFileField As String, ByVal strFileName As String, ByVal bytFile As Byte(), ByVal ParamArray arFields As String()) As String
        Dim strBoundary As String = "----b" & DateTime.Now.Ticks
        Dim sbBody As New StringBuilder
        Dim lstFields As List(Of String) = Fields(arFields)
        For i As Integer = 0 To lstFields.Count - 1 Step 2
            sbBody.Append("--" & strBoundary & vbCrLf & "Content-Disposition: form-data; name=""" & lstFields(i) & """" & vbCrLf & vbCrLf & lstFields(i + 1) & vbCrLf)
        Next
        sbBody.Append("--" & strBoundary & vbCrLf & "Content-Disposition: form-data; name=""" & strFileField & """; filename=""" & strFileName & """" & vbCrLf & "Content-Type: application/octet-stream" & vbCrLf & vbCrLf)
        Using objBody As New MemoryStream()
            Dim bytHead As Byte() = Encoding.UTF8.GetBytes(sbBody.ToString())
            Dim bytTail As Byte() = Encoding.UTF8.GetBytes(vbCrLf & "--" & strBoundary & "--" & vbCrLf)
            objBody.Write(bytHead, 0, bytHead.Length)
            objBody.Write(bytFile, 0, bytFile.Length)
            objBody.Write(bytTail, 0, bytTail.Length)
            Return Post(strUrl, objBody.ToArray(), "multipart/form-data; boundary=" & strBoundary)
        End Using
    End Function

    ' The last page's hidden fields, then the given ones (name, value, name, value …).
    Private Function Fields(ByVal arFields As String()) As List(Of String)
        Dim lstFields As New List(Of String)
        For Each objMatch As Match In Regex.Matches(strPage, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]*"" value=""([^""]*)""")
            lstFields.Add(objMatch.Groups(1).Value) : lstFields.Add(WebUtility.HtmlDecode(objMatch.Groups(2).Value))
        Next
        lstFields.AddRange(arFields)
        Return lstFields
    End Function

    Private Function Post(ByVal strUrl As String, ByVal bytBody As Byte(), ByVal strType As String) As String
        Dim objRequest As HttpWebRequest = CType(WebRequest.Create(SiteFixture.strBase & strUrl), HttpWebRequest)
        objRequest.CookieContainer = objCookies
        objRequest.Method = "POST"
        objRequest.ContentType = strType
        Using objStream As Stream = objRequest.GetRequestStream()
            objStream.Write(bytBody, 0, bytBody.Length)
        End Using
        Return Read(objRequest)
    End Function

    Private Function Read(ByVal objRequest As HttpWebRequest) As String
        objRequest.Timeout = 300000
        Using objResponse As WebResponse = objRequest.GetResponse()
            strLastUrl = objResponse.ResponseUri.ToString()
            Using objReader As New StreamReader(objResponse.GetResponseStream())
                strPage = objReader.ReadToEnd()
            End Using
        End Using
        Return strPage
    End Function
End Class
