Imports System.Web

Public Class ShowCompanyLogo
    Implements System.Web.IHttpHandler
    Implements System.Web.SessionState.IReadOnlySessionState


    ''' <summary>
    ''' Streams the logo only when the ID query value equals the AccountId of the employee in
    ''' session; a missing ID or a value that is not a Guid throws before this check is reached.
    ''' </summary>
    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        context.Response.ContentType = "image/jpeg"
        Dim gID As Guid = Guid.Parse(context.Request.QueryString("ID").ToString())
        If context.Session("ses_objEmployee") Is Nothing OrElse gID <> New Guid(context.Session("ses_objEmployee").AccountId.ToString) Then
            context.Response.Write("You are not authorized to view this page.")
            ' Response.End stops the request here, so no logo bytes follow the message.
            context.Response.End()
        End If
        Dim Stream As System.IO.Stream
        Dim buffer() As Byte

        Stream = GetLogoStream(gID)
        ReDim buffer(4096)

        ' Copies the logo in 4096-byte chunks until Read returns 0; an empty stream from
        ' GetLogoStream writes no body.
        If Stream.Length > 0 Then
            Dim bytesRead As Integer
            bytesRead = Stream.Read(buffer, 0, 4096)
            Do While (bytesRead > 0)
                context.Response.OutputStream.Write(buffer, 0, bytesRead)
                bytesRead = Stream.Read(buffer, 0, 4096)
            Loop
        End If
    End Sub
    Public Function GetLogoStream(ByVal gAccountId As Guid) As IO.Stream
        Dim objGeneralPreferences As TTS.GeneralPreferences = New TTS.GeneralPreferences
        Dim objGeneralPreferencess As TTS.GeneralPreferencess = New TTS.GeneralPreferencess
        objGeneralPreferences = objGeneralPreferencess.GetById(gAccountId.ToString())

        If Not (objGeneralPreferences.Logo Is Nothing) Then
            Return New IO.MemoryStream(objGeneralPreferences.Logo.ToArray())
        End If
        ' A missing logo gives an empty stream instead of Nothing, so the caller can test Length
        ' without a null check.
        Return New IO.MemoryStream(0)
    End Function
    ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            ' Each request gets a new handler instance.
            Return False
        End Get
    End Property

End Class
