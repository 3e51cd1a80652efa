Imports System.IO

Public Class TaskAttachmentDownload
    Inherits System.Web.UI.Page

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim FileToOpen As FileInfo
        Dim fileName As String = Request.QueryString("FileName")
        Dim taskid As String = Request.QueryString("TaskId")
        ' Because Or evaluates both sides, a request that is missing either the file name or the
        ' task id gets the refusal message and the response ends.
        If fileName = Nothing Or taskid = Nothing Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        ' The attachment id is the first 36 characters of the bare file name. Access needs a
        ' session employee whose AccountId equals the account stored for that attachment.
        If Session("ses_objEmployee") Is Nothing OrElse New TTS.TaskAttachments().GetById(Left(Path.GetFileName(fileName), 36)).AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        ' Path.GetFileName drops any directory part of the query value, so only the bare name is
        ' joined to the attachment folder.
        FileToOpen = New FileInfo(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\BraveTra\TaskAttachment\" & Path.GetFileName(fileName))
        If (FileToOpen.Exists()) Then
            Try
                Response.Clear()
                ' Substring(36) strips the id prefix from the stored name, so a 40-character
                ' stored name downloads under its last 4 characters.
                Response.AddHeader("Content-Disposition", "attachment; filename=" & FileToOpen.Name.Substring(36))
                Response.AddHeader("Content-Length", FileToOpen.Length.ToString())
                Response.ContentType = "application/octet-stream"
                Response.Flush()
                Response.TransmitFile(FileToOpen.FullName)
                Response.End()
            Catch ex As Exception
            End Try
        Else
            ' When the file does not exist, the user is sent back to the attachment page for the
            ' same task.
            Response.Redirect("TaskAttachment.aspx?TaskId=" & taskid)
        End If
    End Sub

End Class
