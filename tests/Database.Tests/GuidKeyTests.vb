''' <summary>
''' 005's deletes and look-ups by a Guid key, the timesheet time off handed back on delete, and
''' SendMail's result (issue 38).
''' </summary>
Public Class GuidKeyTests
    Public Sub New()
        Services.Start()
    End Sub

    <Fact>
    Public Sub DeletesAndLookUpByTheGuidKey()
        Dim gudAccount As Guid = Guid.NewGuid()
        Dim objLanguages As New TTS.Languages()
        Dim objLanguage As New TTS.Language() With {.Name = "Test " & gudAccount.ToString}
        objLanguages.Save(objLanguage)
        Assert.True(objLanguages.DeleteLanguage(objLanguage.LanguageId.ToString))
        Assert.False(Exists("tblLanguage", "LanguageId", objLanguage.LanguageId))

        Dim objLogos As New TTS.CompanyOwnLogos()
        Dim objLogo As New TTS.CompanyOwnLogo() With {.AccountId = gudAccount}
        objLogos.Save(objLogo)
        Assert.True(objLogos.DeleteCompanyOwnLogo(objLogo.CompanyOwnLogoId.ToString))
        Assert.False(Exists("tblCompanyOwnLogo", "CompanyOwnLogoId", objLogo.CompanyOwnLogoId))

        Dim objEmployeeRoles As New TTS.EmployeeRoles()
        Dim objEmployeeRole As New TTS.EmployeeRole() With {.EmployeeId = Guid.NewGuid(), .AccountId = gudAccount}
        objEmployeeRoles.Save(objEmployeeRole)
        Assert.True(objEmployeeRoles.DeleteEmployeeRole(objEmployeeRole.EmployeeRoleId.ToString))
        Assert.False(Exists("tblEmployeeRole", "EmployeeRoleId", objEmployeeRole.EmployeeRoleId))

        Dim objPackages As New TTS.Packages()
        Dim objPackage As New TTS.Package() With {.Name = "Test " & gudAccount.ToString}
        objPackages.Save(objPackage)
        Assert.True(objPackages.DeletePackage(objPackage.PackageId.ToString))
        Assert.False(Exists("tblPackage", "PackageId", objPackage.PackageId))

        Dim objBillings As New TTS.Billings()
        Dim objBilling As New TTS.Billing() With {.Name = "Test " & gudAccount.ToString}
        objBillings.Save(objBilling)
        Assert.True(objBillings.DeleteBilling(objBilling.BillingId.ToString))
        Assert.False(Exists("tblBilling", "BillingId", objBilling.BillingId))

        Dim objBillingRateTypes As New TTS.BillingRateTypes()
        Dim objBillingRateType As New TTS.BillingRateType() With {.Name = "Test " & gudAccount.ToString}
        objBillingRateTypes.Save(objBillingRateType)
        Assert.True(objBillingRateTypes.DeleteBillingRateType(objBillingRateType.BillingRateTypeId.ToString))
        Assert.False(Exists("tblBillingRateType", "BillingRateTypeId", objBillingRateType.BillingRateTypeId))

        Dim objProjectBillingTypes As New TTS.ProjectBillingTypes()
        Dim objProjectBillingType As New TTS.ProjectBillingType() With {.Name = "Test " & gudAccount.ToString}
        objProjectBillingTypes.Save(objProjectBillingType)
        Assert.True(objProjectBillingTypes.DeleteProjectBillingType(objProjectBillingType.ProjectBillingTypeId.ToString))
        Assert.False(Exists("tblProjectBillingType", "ProjectBillingTypeId", objProjectBillingType.ProjectBillingTypeId))

        ' GetFiles by the seeded page's FileId.
        Dim objFiles As New TTS.Files()
        Dim objFile As TTS.File = CType(Assert.Single(objFiles.GetFiles(0, "FileId", "TimesheetApproval.aspx")), TTS.File)
        Assert.Equal("TimesheetApproval.aspx", CType(Assert.Single(objFiles.GetFiles(objFile.FileId.ToString)), TTS.File).FileName)
    End Sub

    <Fact>
    Public Sub DeleteEmployeeTimeOffTimeReturnsTheFractionalHours()
        Dim objTimeOffs As New TTS.EmployeeTimeOffs()
        Dim objTimeOff As New TTS.EmployeeTimeOff() With {.EmployeeId = Guid.NewGuid(), .AccountId = Guid.NewGuid(), .StartDate = #3/2/2015#, .EndDate = #3/2/2015#, .HoursOff = 1.5D, .IsTimesheet = True}
        objTimeOffs.Save(objTimeOff)
        Assert.Equal(1.5D, CDec(objTimeOffs.DeleteEmployeeTimeOffTime(objTimeOff.EmployeeId.ToString, #3/2/2015#)))
    End Sub

    <Fact>
    Public Sub SendMailIsFalseWhenTheMailDoesNotGoOut()
        ' No address: either AllowEmail is off or the send fails; forced by nAllow, the send fails.
        Dim objSentMail As New TTS.SentMail() With {.EmailAddresses = "", .Subject = "Test", .Body = "Test"}
        Assert.False(TTS.eLib.SendMail(objSentMail, Guid.NewGuid().ToString))
        Assert.False(TTS.eLib.SendMail(objSentMail, Guid.NewGuid().ToString, True))
    End Sub

    Private Function Exists(ByVal strTable As String, ByVal strKey As String, ByVal gudId As Guid) As Boolean
        Return TTS.BaseTable.GetDataSet("Select * from " & strTable & " where " & strKey & " = '" & gudId.ToString & "'").Tables(0).Rows.Count > 0
    End Function
End Class
