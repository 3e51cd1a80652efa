Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.IO
Partial Public Class ProjectAttachmentDownload
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim fullName As String = Request.QueryString("FileName")
        Dim ProjectId As String = Request.QueryString("ProjectId")
        ' Response.End stops the page here, so the later steps run only when both query values are
        ' present.
        If fullName = Nothing Or ProjectId = Nothing Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        ' The first 36 characters of the file name are used as the attachment id, and its
        ' AccountId must match the logged-in employee's. OrElse skips that lookup when there is no
        ' session.
        If Session("ses_objEmployee") Is Nothing OrElse New TTS.ProjectAttachments().GetById(Left(IO.Path.GetFileName(fullName), 36)).AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        Dim DownloadTo As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        ' GetFileName keeps only the last path segment of the query value, so the file is looked
        ' up in this folder.
        Dim fii As IO.FileInfo = New IO.FileInfo(DownloadTo & "\BraveTra\ProjectAttachment\" & IO.Path.GetFileName(fullName))
        If fii.Exists = True Then
            Response.Clear()
            ' The 36-character id prefix is removed, so a stored "<id>report.pdf" downloads as
            ' "report.pdf".
            Response.AddHeader("Content-Disposition", "attachment; filename=" & fii.Name.Substring(36))
            Response.AddHeader("Content-Length", fii.Length.ToString)
            Response.ContentType = "application/octet-stream"
            Response.Flush()
            Response.TransmitFile(fii.FullName)
            Response.End()
        Else
            ' When the stored file is missing, the user is sent back to the attachment list for
            ' the same project.
            Response.Redirect("ProjectAttachment.aspx?ProjectId=" + ProjectId)
        End If
    End Sub
End Class
