Imports System
Imports System.IO
Imports System.Threading
Imports System.Drawing
Imports ZXing


''' <summary>
''' Decides whether the add-in may run on this machine by decrypting a licence file from the user's
''' application-data folder into a temporary image, unscrambling its pixels in a fixed seeded order,
''' and reading a barcode from that image with ZXing. The decoded text holds a fingerprint and an
''' expiry date separated by "|". The date parts are stored in SharedParams and compared with today,
''' and the fingerprint is compared with FingerPrint.Value. CheckL sets and returns the shared
''' ActiveLic flag, and CheckOrShowInfo runs it and opens frmInfo when the flag is false.
''' </summary>
Module Licensing
    Public ActiveLic As Boolean
    ''' <summary>
    ''' Key and IV are computed once, when the module is first used, and every CheckL call shares
    ''' them.
    ''' </summary>
    Dim bytKey As Byte() = Encryption.CreateKey("WM007")
    Dim bytIV() As Byte = Encryption.CreateIV("WM007")
    Dim ThreadLic As Thread
    Dim ShowLicDialog As Integer
    Dim expiryDate As String

    Function CheckL()

        ' Every branch below reassigns this. Any exception, such as an unreadable barcode or a
        ' malformed date, lands in the outer Catch and ends as False.
        ActiveLic = True
        Try
            'The licence file lives in the user's application data folder
            If My.Computer.FileSystem.FileExists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) _
            & "\ZALMETIX\WaterMark.lic") Then

                Dim fp As String
                fp = FingerPrint.Value
                Encryption.EncryptOrDecryptFile(
                Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) _
                & "\ZALMETIX\WaterMark.lic",
                Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) _
                & "\ZALMETIX\WaterMark._lic", bytKey, bytIV, Encryption.CryptoAction.ActionDecrypt)

                Dim bmWork As Bitmap

                Using image As Image = Bitmap.FromFile(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) _
                & "\ZALMETIX\WaterMark._lic")
                    Dim workBitmap As Bitmap = image
                    ' n is the index of the last pixel. For example, a 100 x 100 image gives n =
                    ' 9999, so swaps runs from 0 to 9999.
                    Dim n As Integer = workBitmap.Width * workBitmap.Height - 1
                    Dim swaps(n) As Boolean
                    ' Swap pixel positions in a fixed pseudo-random order
                    Dim rnd As New Random(666)
                    Dim i As Integer = 0
                    ' A pair is swapped only when j is still unmarked. Both ends are then marked,
                    ' and i skips past marked positions, so each position takes part in at most
                    ' one swap.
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

                    'Vrati obrabotenata bitmapa
                    bmWork = New Bitmap(image)
                End Using


                Dim barcodeReader = New BarcodeReader With {.AutoRotate = True, .Options = New Common.DecodingOptions With {.TryHarder = True}}
                Dim barcodeBitmap As Bitmap = bmWork
                Dim textResult = barcodeReader.Decode(barcodeBitmap)
                Dim ResultText As String
                ResultText = textResult.Text
                ' The text is read as fingerprint|year/month/day. For example, "ABC|2030/12/31"
                ' gives the fingerprint "ABC" and the date parts 2030, 12 and 31. Missing parts
                ' raise an exception, which clears ActiveLic.
                Dim words As String() = textResult.Text.Split("|"c)
                Dim dates As String() = words(1).Split("/"c)
                SharedParams.ExpireDateYear = dates(0)
                SharedParams.ExpireDateMonth = dates(1)
                SharedParams.ExpireDateDay = dates(2)

                Dim Year As Integer = System.DateTime.Now.Year
                Dim Month As Integer = System.DateTime.Now.Month
                Dim Day As Integer = System.DateTime.Now.Day
                ' Today keeps only the date part, so a licence stays valid through its expiry day
                ' and fails from the next day.
                Dim Today As New Date(Year, Month, Day)
                Dim LicenseExpiration As New Date(SharedParams.ExpireDateYear, SharedParams.ExpireDateMonth, SharedParams.ExpireDateDay)
                If Date.Compare(Today, LicenseExpiration) > 0 Then
                    MsgBox("This license has expired. Please obtain a new one.", vbInformation, "ZALMETIX")
                    ActiveLic = False
                Else

                    ' The fingerprint is checked only for an unexpired licence, and a mismatch
                    ' gives False without a message.
                    If words(0) <> fp Then

                        ActiveLic = False

                    Else
                        ActiveLic = True
                    End If
                End If

                ' A failed delete is swallowed here, so it cannot change the result already
                ' decided.
                Try

                    My.Computer.FileSystem.DeleteFile(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) _
                & "\ZALMETIX\WaterMark._lic")

                Catch ex As Exception

                End Try

            Else

                'No licence file on this PC
                ActiveLic = False

            End If

        Catch ex As Exception

            ActiveLic = False

        End Try

        Return ActiveLic

    End Function

    ''' <summary>The commands' licence check: without an active licence, frmInfo opens as a dialog.</summary>
    Function CheckOrShowInfo(ByVal app As Autodesk.Revit.UI.UIApplication) As Boolean
        ' The return value is ignored and the shared ActiveLic flag, which holds the same value,
        ' is read instead.
        CheckL()
        If Not ActiveLic Then
            ' app is handed to frmInfo before the modal dialog opens. ActiveLic is read again
            ' after the dialog closes.
            frmInfo.Rvtapp = app
            Call New frmInfo().ShowDialog()
        End If
        Return ActiveLic
    End Function

End Module
