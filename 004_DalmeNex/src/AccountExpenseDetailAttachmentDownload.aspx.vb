Imports System.IO

' Sends an expense line's attachment, stored by AccountExpenseDetailAttachment under
' %APPDATA%\BraveTra\ExpenseAttachment\ as <AccountExpenseDetailAttachmentId><FileName>.
Public Class AccountExpenseDetailAttachmentDownload
    Inherits System.Web.UI.Page

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim FileToOpen As FileInfo
        Dim fileName As String = Request.QueryString("FileName")
        Dim strAccountExpenseDetailId As String = Request.QueryString("AccountExpenseDetailId")
        If fileName = Nothing Or strAccountExpenseDetailId = Nothing Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        Dim objAttachment As TTS.AccountExpenseDetailAttachment = New TTS.AccountExpenseDetailAttachments().GetById(Left(Path.GetFileName(fileName), 36))
        If Session("ses_objEmployee") Is Nothing OrElse objAttachment.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        FileToOpen = New FileInfo(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\BraveTra\ExpenseAttachment\" & Path.GetFileName(fileName))
        If (FileToOpen.Exists()) Then
            Response.Clear()
            Response.AddHeader("Content-Disposition", "attachment; filename=" & FileToOpen.Name.Substring(36))
            Response.AddHeader("Content-Length", FileToOpen.Length.ToString())
            Response.ContentType = "application/octet-stream"
            Response.Flush()
            Response.TransmitFile(FileToOpen.FullName)
            Response.End()
        Else
            Response.Redirect("AccountExpenseDetailAttachment.aspx?AccountExpenseDetailId=" & strAccountExpenseDetailId)
        End If
    End Sub

End Class
