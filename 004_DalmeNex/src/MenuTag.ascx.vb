Imports TTS

Public Class MenuTag
    Inherits System.Web.UI.UserControl
    Private objMenuGroups As New MenuGroups
    Private objMenuItems As New MenuItems
    Public strMenuId As String = ""
    Public strMenuItem As String = ""
    Public strMenuSub As String = ""

    ' Writes the menu groups the user's roles reach, each with its items and their sub items.
    ' The group strMenuId, the item named strMenuItem and the sub item named strMenuSub are
    ' marked "active" so that the page's place in the menu shows.
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Try
            Dim arGroups, arItems, arSubItems As ArrayList
            Dim strUserId, strAccountId As String
            Dim sbMenu As New StringBuilder
            If Session("ses_object_type") = TTS.Utilities.object_type_employee Then
                '+++++++++++++++++++++ OBJECT TYPE EMPLOYEE ++++++++++++++++++++++++++++++++++
                strUserId = Session("ses_objEmployee").EmployeeId.ToString
                strAccountId = Session("ses_objEmployee").AccountId.ToString
                arGroups = objMenuGroups.GetEmployeeMenuGroup(strUserId, strAccountId)
            ElseIf Session("ses_object_type") = TTS.Utilities.object_type_client_employee Then
                '+++++++++++++++++++++ OBJECT TYPE CLIENT EMPLOYEE ++++++++++++++++++++++++++++++++++
                strUserId = Session("ses_objClientEmployee").ClientEmployeeId.ToString
                strAccountId = Session("ses_objClientEmployee").AccountId.ToString
                arGroups = objMenuGroups.GetClientEmployeeMenuGroup(strUserId, strAccountId)
            Else
                Exit Sub
            End If

            sbMenu.Append("<ul class=""menu"">")
            For Each objMenuGroup As TTS.MenuGroup In arGroups
                Dim strGroupId As String = objMenuGroup.MenuGroupId.ToString
                sbMenu.Append("<li" & ActiveClass(strGroupId.ToLower = strMenuId.ToLower) & "><span>" & HttpUtility.HtmlEncode(objMenuGroup.Name) & "</span><ul>")
                If Session("ses_object_type") = TTS.Utilities.object_type_employee Then
                    arItems = objMenuItems.GetMenuItems(strGroupId, strUserId, strAccountId)
                Else
                    arItems = objMenuItems.GetClientEmployeeMenuItems(strGroupId, strUserId, strAccountId)
                End If
                For Each objMenuItem As TTS.MenuItem In arItems
                    sbMenu.Append("<li" & ActiveClass(strGroupId.ToLower = strMenuId.ToLower And objMenuItem.Name = strMenuItem) & ">" & MenuLink(objMenuItem))
                    If Session("ses_object_type") = TTS.Utilities.object_type_employee Then
                        arSubItems = objMenuItems.GetMenuSubItems(strGroupId, objMenuItem.MenuItemId.ToString, strUserId, strAccountId)
                    Else
                        arSubItems = objMenuItems.GetClientEmployeeMenuSubItems(strGroupId, objMenuItem.MenuItemId.ToString, strUserId, strAccountId)
                    End If
                    If arSubItems.Count > 0 Then
                        sbMenu.Append("<ul>")
                        For Each objSubItem As TTS.MenuItem In arSubItems
                            sbMenu.Append("<li" & ActiveClass(objMenuItem.Name = strMenuItem And objSubItem.Name = strMenuSub) & ">" & MenuLink(objSubItem) & "</li>")
                        Next
                        sbMenu.Append("</ul>")
                    End If
                    sbMenu.Append("</li>")
                Next
                sbMenu.Append("</ul></li>")
            Next
            sbMenu.Append("</ul>")
            litMenu.Text = sbMenu.ToString
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    Private Function ActiveClass(ByVal bActive As Boolean) As String
        If bActive Then Return " class=""active"""
        Return ""
    End Function

    ' An item with a file links to it; an item without one (a heading of sub items) is plain text.
    Private Function MenuLink(ByVal objMenuItem As TTS.MenuItem) As String
        If objMenuItem.FileId = Guid.Empty Then Return "<span>" & HttpUtility.HtmlEncode(objMenuItem.Name) & "</span>"
        Return "<a href=""" & HttpUtility.HtmlAttributeEncode(objMenuItem.File().FileName) & """>" & HttpUtility.HtmlEncode(objMenuItem.Name) & "</a>"
    End Function

End Class
