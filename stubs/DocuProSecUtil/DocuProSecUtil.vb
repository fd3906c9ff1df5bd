' Stand-in for the maker's DocuProSecUtil library, which can't be had here. The program calls only
' Security.Encrypt, to encrypt a marriage party's SSN before it is stored; this does that with the
' framework's AES.
Imports System.Security.Cryptography
Imports System.Text

Namespace Global.DocuProSecUtil

    ''' <summary>
    ''' Encrypts sensitive values, such as a marriage party's SSN, before they are stored.
    ''' </summary>
    Public Class Security
        Private Shared ReadOnly abSalt As Byte() = Encoding.ASCII.GetBytes("SolraLix.Conversion.Salt")

        ''' <summary>
        ''' AES-256 with a key derived from the passphrase key (PBKDF2, fixed salt) and a random IV.
        ''' The result is Base64 of the IV followed by the cipher text, so the same text encrypts
        ''' differently each time.
        ''' </summary>
        Public Function Encrypt(text As String, key As String) As String
            Using aesCipher As Aes = Aes.Create(), keyBytes As New Rfc2898DeriveBytes(key, abSalt, 10000)
                aesCipher.Key = keyBytes.GetBytes(32)
                aesCipher.GenerateIV()
                Using encryptor As ICryptoTransform = aesCipher.CreateEncryptor()
                    Dim abText As Byte() = Encoding.UTF8.GetBytes(text)
                    Return System.Convert.ToBase64String(aesCipher.IV.Concat(encryptor.TransformFinalBlock(abText, 0, abText.Length)).ToArray())
                End Using
            End Using
        End Function

    End Class

End Namespace
