' Drives pages as a browser does: GET, then POST back with the page's hidden fields; keeps cookies
' (the ASP.NET session) and follows redirects.
Public Class Browser
    Private ReadOnly objCookies As New CookieContainer
    Public strPage As String = ""

    Public Function [Get](ByVal strUrl As String) As String
        Dim objRequest As HttpWebRequest = CType(WebRequest.Create(SiteFixture.strBase & strUrl), HttpWebRequest)
        objRequest.CookieContainer = objCookies
        Return Read(objRequest)
    End Function

    ' Posts the form of the last page back to strUrl with its hidden fields and the given fields.
    Public Function PostBack(ByVal strUrl As String, ByVal ParamArray arFields As String()) As String
        Dim sbBody As New StringBuilder
        For Each objMatch As Match In Regex.Matches(strPage, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]*"" value=""([^""]*)""")
            sbBody.Append(objMatch.Groups(1).Value & "=" & WebUtility.UrlEncode(WebUtility.HtmlDecode(objMatch.Groups(2).Value)) & "&")
        Next
        For i As Integer = 0 To arFields.Length - 1 Step 2
            sbBody.Append(arFields(i) & "=" & WebUtility.UrlEncode(arFields(i + 1)) & "&")
        Next
        Dim objRequest As HttpWebRequest = CType(WebRequest.Create(SiteFixture.strBase & strUrl), HttpWebRequest)
        objRequest.CookieContainer = objCookies
        objRequest.Method = "POST"
        objRequest.ContentType = "application/x-www-form-urlencoded"
        Dim bytBody As Byte() = Encoding.UTF8.GetBytes(sbBody.ToString())
        Using objStream As Stream = objRequest.GetRequestStream()
            objStream.Write(bytBody, 0, bytBody.Length)
        End Using
        Return Read(objRequest)
    End Function

    Private Function Read(ByVal objRequest As HttpWebRequest) As String
        objRequest.Timeout = 300000
        Using objResponse As WebResponse = objRequest.GetResponse()
            Using objReader As New StreamReader(objResponse.GetResponseStream())
                strPage = objReader.ReadToEnd()
            End Using
        End Using
        Return strPage
    End Function
End Class
