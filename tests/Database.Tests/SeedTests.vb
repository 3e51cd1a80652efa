''' <summary>
''' Reads the seed rows of App_Data/BraveTraDataBaseScript.sql back through the TTS collection
''' classes, on the database the script made (connString of this test project).
''' </summary>
Public Class SeedTests
    Public Sub New()
        Services.Start()
    End Sub

    <Fact>
    Public Sub StatusesRolesAndMenusAreSeeded()
        ' Status lists for the radio buttons leave the "Del..." status out.
        Dim arrStatus As ArrayList = TTS.Utilities.GetStatus("", True, True)
        Dim colNames As New List(Of String)
        For Each objStatus As TTS.Status In arrStatus
            colNames.Add(objStatus.Name)
        Next
        colNames.Sort()
        Assert.Equal(New String() {"Disabled", "Enable"}, colNames.ToArray())
        Assert.Equal("Deleted", CType(New TTS.Statuss().GetById(TTS.Utilities.delete), TTS.Status).Name)

        ' Only the client employee role is a vendor role.
        Dim arrRoles As ArrayList = New TTS.Roles().GetRoles("", "", "", "", True)
        Assert.Single(arrRoles)
        Assert.Equal(New Guid(TTS.Utilities.role_client_employee), CType(arrRoles(0), TTS.Role).RoleId)

        ' The frame's menu: the four seeded groups (tests of the site may add more), and each item
        ' that opens a page names a tblFile row.
        Dim colGroups As New List(Of String)
        For Each objGroup As TTS.MenuGroup In New TTS.MenuGroups().GetMenuGroups()
            colGroups.Add(objGroup.Name)
        Next
        Assert.Subset(New HashSet(Of String)(colGroups), New HashSet(Of String)({"My Work", "Management", "Reports", "Administration"}))
        Dim objApproval As TTS.MenuItem = Nothing
        For Each objItem As TTS.MenuItem In New TTS.MenuItems().GetEmployeeMenuItems("", True)
            If objItem.MenuItemId = New Guid(TTS.Utilities.menu_mywork_timesheet_approval) Then objApproval = objItem
        Next
        Assert.NotNull(objApproval)
        Assert.Equal(New Guid(TTS.Utilities.menu_mywork_manage_approval), objApproval.ParentMenuItemId)
        Dim objFile As TTS.File = CType(New TTS.Files().GetById(objApproval.FileId.ToString), TTS.File)
        Assert.Equal("TimesheetApproval.aspx", objFile.FileName)
    End Sub

End Class
