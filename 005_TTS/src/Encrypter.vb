' Packs an expiry date, a user count, an account id and an optional client MAC into one
' comma-separated string and encrypts it with RijndaelEnhancedEncryption. It then swaps four
' symbols for digit triples, and reading a key reverses those steps. Each getter reparses the key
' it is given into the shared fields and returns one of them.
Imports TTS
Imports System.Security.Cryptography
Imports TTSL
Namespace Global.TTS
Public Class Encrypter
    Dim m_dtExpriyDate As DateTime = New DateTime(1900, 1, 1)
    Dim m_gudAccountId As String = ""
    Dim m_nNumberOfUsers As Integer = 0
    Dim m_strClientMAC As String = ""

    Dim objEncryption As New TTSL.RijndaelEnhancedEncryption

    ''' <summary>
    ''' Reverses GenrateKey: it restores the symbols, decrypts, and splits the text by position (0
    ''' expiry, 1 users, 2 account id, 3 MAC). Any exception from decryption, conversion or indexing
    ''' resets every field and returns False.
    ''' </summary>
    Private Function GetValue(ByVal strKey As String, Optional ByVal bWithMac As Boolean = False) As Boolean
        Try
            ' These replacements undo GenrateKey's mapping, so "Ab777888999" becomes "Ab+/=".
            strKey = strKey.Replace("666", "-")
            strKey = strKey.Replace("777", "+")
            strKey = strKey.Replace("888", "/")
            strKey = strKey.Replace("999", "=")
            strKey = objEncryption.PerformDecryption(strKey)
            Dim aryKey() As String = strKey.Split(","c)
            m_dtExpriyDate = CType(aryKey(0), Date)
            m_nNumberOfUsers = CType(aryKey(1), Integer)
            m_gudAccountId = CType(aryKey(2), String)
            ' The MAC field is read only when bWithMac is True.
            If bWithMac Then
                m_strClientMAC = CType(aryKey(3), String)
            End If
            Return True
        Catch ex As Exception
            m_dtExpriyDate = New DateTime(1900, 1, 1)
            m_gudAccountId = "00000000-0000-0000-0000-000000000000"
            m_nNumberOfUsers = 0
            m_strClientMAC = ""
            Return False
        End Try
    End Function

    Public Function Valid(ByVal strKey As String, Optional ByVal bWithMac As Boolean = False) As Boolean
        Return GetValue(strKey, bWithMac)
    End Function

    ''' <summary>
    ''' The getters ignore GetValue's result, so a key that fails to parse returns the reset values.
    ''' </summary>
    Public Function GetNumberOfUsers(ByVal strKey As String, Optional ByVal bWithMac As Boolean = False) As Integer
        GetValue(strKey, bWithMac)
        Return m_nNumberOfUsers
    End Function

    Public Function GetAccountId(ByVal strKey As String, Optional ByVal bWithMac As Boolean = False) As String
        GetValue(strKey, bWithMac)
        Return m_gudAccountId
    End Function

    Public Function GetExpriDate(ByVal strKey As String, Optional ByVal bWithMac As Boolean = False) As DateTime
        GetValue(strKey, bWithMac)
        Return m_dtExpriyDate
    End Function

    Public Function GetClientMAC(ByVal strKey As String) As String
        GetValue(strKey, True)
        Return m_strClientMAC
    End Function

    ''' <summary>
    ''' The fourth field is always written and is left empty when no MAC is given. The date is
    ''' turned into text and parsed back with CType conversions, which follow the current culture.
    ''' </summary>
    Public Function GenrateKey(ByVal dtExpriDate As DateTime, ByVal nNumberOfUsers As Integer, ByVal strAccountId As String, Optional ByVal strClientMAC As String = "") As String
        Dim strKey As String = ""
        strKey = CType(dtExpriDate, String) + "," + CType(nNumberOfUsers, String) + "," + CType(strAccountId, String) + "," + CType(strClientMAC, String)
        strKey = CType(objEncryption.PerformEncryption(strKey), String)
        strKey = strKey.Replace("-", "666")
        strKey = strKey.Replace("+", "777")
        strKey = strKey.Replace("/", "888")
        strKey = strKey.Replace("=", "999")
        Return strKey
    End Function

End Class
End Namespace
