Imports System.Web

Public Class GetElectronicSignature
    Implements System.Web.IHttpHandler
    Implements System.Web.SessionState.IReadOnlySessionState

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        context.Response.ContentType = "image/jpeg"
        Dim ReadBuffer As Byte()

        ' Parses the ID query value as a Guid; a malformed value makes Guid.Parse throw.
        Dim id As Guid = Guid.Parse(context.Request.QueryString("ID").ToString)

        Dim stmSignature As IO.Stream = GetSignatureStream(id)
        ReadBuffer = New Byte(4096) {}

        ' With no stored signature the stream is empty, so only the content type is sent.
        If stmSignature.Length > 0 Then
            ' Copies up to 4096 bytes per read until Read returns 0.
            Dim iReadValue As Integer = stmSignature.Read(ReadBuffer, 0, 4096)
            Do While iReadValue > 0
                context.Response.OutputStream.Write(ReadBuffer, 0, iReadValue)
                iReadValue = stmSignature.Read(ReadBuffer, 0, 4096)
            Loop
        End If
    End Sub

    Function GetSignatureStream(ByVal gEmployeeId As Guid) As IO.Stream
        Dim _cEmpPic As New TTS.EmployeePic
        Dim _cEmpPics As New TTS.EmployeePics
        _cEmpPic = CType(_cEmpPics.GetById(gEmployeeId.ToString), TTS.EmployeePic)
        ' Serves only when the session employee's AccountId matches the picture's; otherwise
        ' writes a message and Response.End stops the request.
        If HttpContext.Current.Session("ses_objEmployee") Is Nothing OrElse _cEmpPic.AccountId <> New Guid(HttpContext.Current.Session("ses_objEmployee").AccountId.ToString) Then
            HttpContext.Current.Response.Write("You are not authorized to view this page.")
            HttpContext.Current.Response.End()
        End If

        If Not _cEmpPic.Signature Is Nothing Then
            ' Wraps a copy of the signature bytes in a stream starting at position 0 for
            ' ProcessRequest.
            Return New IO.MemoryStream(_cEmpPic.Signature.ToArray())
        Else
            Return New IO.MemoryStream(0)
        End If
    End Function

    ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            ' False makes ASP.NET create a fresh handler per request.
            Return False
        End Get
    End Property

End Class
