Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Encrypts and decrypts the optional start-up password kept in the settings. EncryptString gives
''' Base64 text of a random 16-byte IV followed by the AES-CBC cipher text of the UTF-8 string;
''' DecryptString reverses it. The key is derived from a fixed phrase, so this only keeps the
''' password from being read as plain text in the settings. DecryptString returns Nothing for
''' text it cannot decrypt, which LoginForm1 never accepts.
''' </summary>
Public Class clsEncrypt
    Private Const sPhrase As String = "GalroVex settings password"
    Private Shared ReadOnly abSalt As Byte() = Encoding.UTF8.GetBytes("GalroVex.clsEncrypt")

    Private Shared Function NewAlgorithm() As SymmetricAlgorithm
        Dim alg As New RijndaelManaged With {.BlockSize = 128, .KeySize = 256, .Mode = CipherMode.CBC, .Padding = PaddingMode.PKCS7}
        Using kdf As New Rfc2898DeriveBytes(sPhrase, abSalt, 1000)
            alg.Key = kdf.GetBytes(32)
        End Using
        Return alg
    End Function

    Public Shared Function EncryptString(ByVal s As String) As String
        Using alg As SymmetricAlgorithm = NewAlgorithm()
            alg.GenerateIV()
            Dim abPlain As Byte() = Encoding.UTF8.GetBytes(If(s, ""))
            Using enc As ICryptoTransform = alg.CreateEncryptor()
                Dim abCipher As Byte() = enc.TransformFinalBlock(abPlain, 0, abPlain.Length)
                Dim abAll(alg.IV.Length + abCipher.Length - 1) As Byte
                alg.IV.CopyTo(abAll, 0)
                abCipher.CopyTo(abAll, alg.IV.Length)
                Return Convert.ToBase64String(abAll)
            End Using
        End Using
    End Function

    Public Shared Function DecryptString(ByVal s As String) As String
        Try
            Dim abAll As Byte() = Convert.FromBase64String(s)
            If abAll.Length < 32 Then Return Nothing
            Using alg As SymmetricAlgorithm = NewAlgorithm()
                Dim abIV(15) As Byte
                Array.Copy(abAll, abIV, 16)
                alg.IV = abIV
                Using dec As ICryptoTransform = alg.CreateDecryptor()
                    Return Encoding.UTF8.GetString(dec.TransformFinalBlock(abAll, 16, abAll.Length - 16))
                End Using
            End Using
        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is CryptographicException OrElse TypeOf ex Is ArgumentNullException
            Return Nothing
        End Try
    End Function
End Class
