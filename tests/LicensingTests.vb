Imports System.Drawing
Imports System.IO
Imports System.Security.Cryptography
Imports RevitWaterMark
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Tests run one at a time (the assembly attribute above), because CommandTests share the static
''' SharedParams fields and this class deletes and writes the licence file.
''' </summary>
Public Class LicensingTests

    <Fact>
    Public Sub EncryptionRoundTripsWithTheSamePasswordOnly()
        Dim plain = Path.GetTempFileName(), sealed = Path.GetTempFileName(), opened = Path.GetTempFileName()
        ' 1000 bytes is not a multiple of the 16-byte AES block, so the default PKCS7 padding
        ' makes the sealed file 1008 bytes.
        File.WriteAllBytes(plain, Enumerable.Range(0, 1000).Select(Function(i) CByte(i Mod 251)).ToArray())

        Encryption.EncryptOrDecryptFile(plain, sealed, Encryption.CreateKey("WM007"), Encryption.CreateIV("WM007"), Encryption.CryptoAction.ActionEncrypt)
        Assert.NotEqual(File.ReadAllBytes(plain), File.ReadAllBytes(sealed))
        Encryption.EncryptOrDecryptFile(sealed, opened, Encryption.CreateKey("WM007"), Encryption.CreateIV("WM007"), Encryption.CryptoAction.ActionDecrypt)
        Assert.Equal(File.ReadAllBytes(plain), File.ReadAllBytes(opened))

        ' A wrong password gives a different key and IV. Decryption then usually fails on the
        ' padding with a CryptographicException; any output it does produce must differ from the
        ' plain file.
        Try
            Encryption.EncryptOrDecryptFile(sealed, opened, Encryption.CreateKey("WM008"), Encryption.CreateIV("WM008"), Encryption.CryptoAction.ActionDecrypt)
            Assert.NotEqual(File.ReadAllBytes(plain), File.ReadAllBytes(opened))
        Catch ex As CryptographicException
        End Try
    End Sub

    ''' <summary>The scramble loop of Licensing.CheckL, step for step.</summary>
    Private Shared Sub Scramble(workBitmap As Bitmap)
        ' Here n is the index of the last pixel. Since rnd.Next(0, n) yields 0 to n - 1 and i
        ' stops below n, pixel n never moves.
        Dim n As Integer = workBitmap.Width * workBitmap.Height - 1
        Dim swaps(n) As Boolean
        ' Each swap marks both of its pixels, so the pairs never overlap. The marking depends only
        ' on indexes, so with the fixed seed a second run replays the same pairs and swaps each
        ' one back.
        Dim rnd As New Random(666)
        Dim i As Integer = 0
        Do While i < n
            Dim j As Integer = rnd.Next(0, n)
            If Not swaps(j) Then
                Encryption.swap(workBitmap, i, j)
                swaps(i) = True
                swaps(j) = True
                Do While i < n AndAlso swaps(i)
                    i += 1
                Loop
            End If
        Loop
    End Sub

    Private Shared Function Pixels(bmp As Bitmap) As Integer()
        Return Enumerable.Range(0, bmp.Width * bmp.Height).Select(Function(k) bmp.GetPixel(k Mod bmp.Width, k \ bmp.Width).ToArgb()).ToArray()
    End Function

    <Fact>
    Public Sub ScramblingTwiceRestoresThePicture()
        Dim picture As New Bitmap(12, 9)
        For k = 0 To 12 * 9 - 1
            ' There are 12 × 9 = 108 pixels, so k stays at or below 107, keeping every channel
            ' within 0 to 255 and giving each pixel its own colour; for example, k = 13 lands at
            ' (1, 1).
            picture.SetPixel(k Mod 12, k \ 12, Color.FromArgb(255, k, 255 - k, k \ 2))
        Next
        Dim original = Pixels(picture)

        Scramble(picture)
        Assert.NotEqual(original, Pixels(picture))
        Scramble(picture)
        Assert.Equal(original, Pixels(picture))
    End Sub

    <Fact>
    Public Sub CheckLRefusesAMissingOrCorruptLicence()
        ' The test deletes any licence file at this path so that CheckL meets the missing-file
        ' case first.
        Dim licence = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "ZALMETIX", "WaterMark.lic")
        If File.Exists(licence) Then File.Delete(licence)
        Assert.False(CBool(Licensing.CheckL()))

        Directory.CreateDirectory(Path.GetDirectoryName(licence))
        File.WriteAllText(licence, "not a licence")
        Try
            Assert.False(CBool(Licensing.CheckL()))
            Assert.False(Licensing.ActiveLic)
        Finally
            File.Delete(licence)
        End Try
    End Sub

End Class
