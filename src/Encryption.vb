Imports System.IO
Imports System.Security.Cryptography

''' <summary>
''' Password-based file encryption for licence and request files, and the pixel swap that the
''' callers' scramble loops use on a QR code picture.
''' </summary>
Module Encryption

    Public Enum CryptoAction
        ActionEncrypt = 1
        ActionDecrypt = 2
    End Enum

    ''' <summary>A 256-bit AES key: the first half of the password's SHA-512 hash.</summary>
    Public Function CreateKey(ByVal strPassword As String) As Byte()
        Return PasswordHash(strPassword).Take(32).ToArray()
    End Function

    ''' <summary>A 128-bit initialisation vector: bytes 32 to 47 of the password's SHA-512 hash.</summary>
    Public Function CreateIV(ByVal strPassword As String) As Byte()
        Return PasswordHash(strPassword).Skip(32).Take(16).ToArray()
    End Function

    Private Function PasswordHash(ByVal strPassword As String) As Byte()
        Using sha As SHA512 = SHA512.Create()
            Return sha.ComputeHash(Text.Encoding.UTF8.GetBytes(strPassword))
        End Using
    End Function

    ''' <summary>Sends the input file through AES into the output file, which is overwritten.</summary>
    Public Sub EncryptOrDecryptFile(ByVal strInputFile As String, ByVal strOutputFile As String,
                                    ByVal bytKey() As Byte, ByVal bytIV() As Byte, ByVal Direction As CryptoAction)
        Using aes As Aes = Aes.Create(),
              fsInput As New FileStream(strInputFile, FileMode.Open, FileAccess.Read),
              fsOutput As New FileStream(strOutputFile, FileMode.Create, FileAccess.Write)
            Dim transform As ICryptoTransform
            If Direction = CryptoAction.ActionEncrypt Then
                transform = aes.CreateEncryptor(bytKey, bytIV)
            Else
                transform = aes.CreateDecryptor(bytKey, bytIV)
            End If
            Using csCryptoStream As New CryptoStream(fsOutput, transform, CryptoStreamMode.Write)
                fsInput.CopyTo(csCryptoStream)
            End Using
        End Using
    End Sub

    ''' <summary>Swaps the pixels at linear indexes i and j (index = y * Width + x).</summary>
    Public Sub swap(ByVal bmp As Bitmap, ByVal i As Integer, ByVal j As Integer)
        Dim first As Color = bmp.GetPixel(i Mod bmp.Width, i \ bmp.Width)
        bmp.SetPixel(i Mod bmp.Width, i \ bmp.Width, bmp.GetPixel(j Mod bmp.Width, j \ bmp.Width))
        bmp.SetPixel(j Mod bmp.Width, j \ bmp.Width, first)
    End Sub

End Module
