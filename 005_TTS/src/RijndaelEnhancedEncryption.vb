Imports System.IO
Imports System.Security.Cryptography

Namespace Global.TTSL

    ''' <summary>
    ''' Rijndael (AES: 128-bit block, 256-bit key, CBC, PKCS7). Key and IV are drawn from the pass
    ''' phrase with PBKDF2 over a fresh random 8-byte salt, so the same text encrypts differently
    ''' each time. The result is Base64 of salt followed by cipher bytes; PerformDecryption reverses
    ''' it. Used by Encrypter.
    ''' </summary>
    Public Class RijndaelEnhancedEncryption

        Private Const SaltLength As Integer = 8
        Private Const Iterations As Integer = 1000
        Private ReadOnly m_strPassPhrase As String

        Public Sub New()
            Me.New("TTS.Encrypter.RijndaelEnhanced")
        End Sub

        Protected Sub New(ByVal strPassPhrase As String)
            m_strPassPhrase = strPassPhrase
        End Sub

        Public Function PerformEncryption(ByVal strPlainText As String) As String
            Dim arySalt(SaltLength - 1) As Byte
            Using objRandom As New RNGCryptoServiceProvider
                objRandom.GetBytes(arySalt)
            End Using
            Dim aryPlain() As Byte = System.Text.Encoding.UTF8.GetBytes(If(strPlainText, ""))
            Using objStream As New MemoryStream
                objStream.Write(arySalt, 0, arySalt.Length)
                Using objRijndael As RijndaelManaged = CreateRijndael(arySalt),
                      objCrypto As New CryptoStream(objStream, objRijndael.CreateEncryptor(), CryptoStreamMode.Write)
                    objCrypto.Write(aryPlain, 0, aryPlain.Length)
                    objCrypto.FlushFinalBlock()
                    Return Convert.ToBase64String(objStream.ToArray())
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Empty text gives empty text; text that was not made by PerformEncryption with the same pass
        ''' phrase throws (FormatException or CryptographicException).
        ''' </summary>
        Public Function PerformDecryption(ByVal strCipherText As String) As String
            If String.IsNullOrEmpty(strCipherText) Then Return ""
            Dim aryCipher() As Byte = Convert.FromBase64String(strCipherText)
            If aryCipher.Length <= SaltLength Then Throw New CryptographicException("Cipher text too short")
            Dim arySalt(SaltLength - 1) As Byte
            Array.Copy(aryCipher, arySalt, SaltLength)
            Using objRijndael As RijndaelManaged = CreateRijndael(arySalt),
                  objDecryptor As ICryptoTransform = objRijndael.CreateDecryptor()
                Dim aryPlain() As Byte = objDecryptor.TransformFinalBlock(aryCipher, SaltLength, aryCipher.Length - SaltLength)
                Return System.Text.Encoding.UTF8.GetString(aryPlain)
            End Using
        End Function

        Private Function CreateRijndael(ByVal arySalt() As Byte) As RijndaelManaged
            Dim objRijndael As New RijndaelManaged
            objRijndael.BlockSize = 128
            objRijndael.KeySize = 256
            objRijndael.Mode = CipherMode.CBC
            objRijndael.Padding = PaddingMode.PKCS7
            Using objDerive As New Rfc2898DeriveBytes(m_strPassPhrase, arySalt, Iterations)
                objRijndael.Key = objDerive.GetBytes(32)
                objRijndael.IV = objDerive.GetBytes(16)
            End Using
            Return objRijndael
        End Function

    End Class

End Namespace

Namespace Global.Encryption

    ''' <summary>
    ''' The same cipher under its own pass phrase, for the stored passwords of tblAccount,
    ''' tblEmployee and tblClientEmployee (one key for all three, as they copy passwords between
    ''' them).
    ''' </summary>
    Public Class RijndaelEnhancedEncryptionForPassword
        Inherits TTSL.RijndaelEnhancedEncryption

        Public Sub New()
            MyBase.New("TTS.StoredPassword.RijndaelEnhanced")
        End Sub

    End Class

End Namespace
