Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Keeps a setting out of plain text: EncodeBase64(Encrypt(text)) is what is saved, and
''' Decrypt(DecodeBase64(saved)) gives the text back. AES with padding rejects a value that it did
''' not encrypt (such as a plain "True" or "COM3"), so LoadFileConfig reads that as plain text.
''' </summary>
Public Class Encryption
    ' The program's own key and IV (32 and 16 bytes).
    Private Shared ReadOnly Key As Byte() = Encoding.ASCII.GetBytes("ScanQRCode settings key, AES-256")
    Private Shared ReadOnly IV As Byte() = Encoding.ASCII.GetBytes("ScanQRCode IV 16")

    Public Shared Function Encrypt(ByVal text As String) As Byte()
        Dim data As Byte() = Encoding.UTF8.GetBytes(text)
        Using cipher As Aes = Aes.Create(), transform As ICryptoTransform = cipher.CreateEncryptor(Key, IV)
            Return transform.TransformFinalBlock(data, 0, data.Length)
        End Using
    End Function

    Public Shared Function Decrypt(ByVal data As Byte()) As String
        Using cipher As Aes = Aes.Create(), transform As ICryptoTransform = cipher.CreateDecryptor(Key, IV)
            Return Encoding.UTF8.GetString(transform.TransformFinalBlock(data, 0, data.Length))
        End Using
    End Function

    Public Shared Function EncodeBase64(ByVal data As Byte()) As String
        Return Convert.ToBase64String(data)
    End Function

    Public Shared Function DecodeBase64(ByVal text As String) As Byte()
        Return Convert.FromBase64String(text)
    End Function
End Class
