Public Class PasswordTests

    ' Stored as the reset-password page stores it, read back as Login reads it.
    <Fact>
    Public Sub StoredPasswordRoundTripsAsLoginReadsIt()
        Dim strPassword As String = "Pa's wörd Ж1"
        Dim objEmployee As New Global.TTS.Employee
        objEmployee.Password = New Encryption.RijndaelEnhancedEncryptionForPassword().PerformEncryption(strPassword)
        Assert.NotEqual(strPassword, objEmployee.Password)

        Dim objDecrpt As New Encryption.RijndaelEnhancedEncryptionForPassword()
        Assert.True(String.Equals(strPassword, objDecrpt.PerformDecryption(objEmployee.Password.ToString), StringComparison.Ordinal))
    End Sub

End Class
