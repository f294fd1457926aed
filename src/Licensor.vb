Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports System.Drawing
Imports ZXing

Public Class Licensor

    Const companyName As String = "ZALMETIX"
    Const companyEmail As String = "support@watermark-licensing.example"


    Dim bytKey As Byte() = Encryption.CreateKey("WM007") 'Here we create a key for encryption/decryption using the default IV
    Dim bytIV As Byte() = Encryption.CreateIV("WM007") 'Here we create a initialisation vector using the default IV

    Dim lblLicStat As String 'This label stores the text to be displayed to the user as the current license status
    Dim lblLicDets As String 'This label stores the text to be displayed to the user as the current license details


    Sub New() 'Out new sub that gathers info on the current WM licensing status
        SharedParams.licReqCloseme = True 'Enables communication between classes, the license check class will 'close' this form/class and force the plugin to load

        If My.Computer.FileSystem.DirectoryExists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & companyName) = True Then
            'do nothing
        Else
            My.Computer.FileSystem.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & companyName)
            'create directory for license
        End If

        Licensing.CheckL() 'Check the license file

        If Licensing.ActiveLic = True Then
        lblLicStat = "License Active!"
            lblLicDets = "Expires: " & SharedParams.ExpireDateYear & "/" & SharedParams.ExpireDateMonth & "/" & SharedParams.ExpireDateDay
        Else
        lblLicStat = "No Active License"
        lblLicDets = "Expires: N/A"
        End If


        Dim saveFileDialog1 As New SaveFileDialog
        Dim fileDialog1 As New OpenFileDialog
        Dim tdg As New Autodesk.Revit.UI.TaskDialog("Licensing & Info")
        tdg.MainInstruction = ("Your current license: " & lblLicStat & vbCrLf) 'etc
        tdg.MainContent = ("License Expires: " & lblLicDets) 'etc
        tdg.AddCommandLink(Autodesk.Revit.UI.TaskDialogCommandLinkId.CommandLink1, "Request a license") 'My button
        tdg.AddCommandLink(Autodesk.Revit.UI.TaskDialogCommandLinkId.CommandLink2, "Import a license") 'etc
        tdg.AddCommandLink(Autodesk.Revit.UI.TaskDialogCommandLinkId.CommandLink3, "Launch Help") 'etc
        tdg.CommonButtons = (Autodesk.Revit.UI.TaskDialogCommonButtons.Close)
        tdg.DefaultButton = (Autodesk.Revit.UI.TaskDialogResult.Close)
        tdg.FooterText = ("http://www.watermark-licensing.example") 'etc
        Dim result As Autodesk.Revit.UI.TaskDialogResult = tdg.Show() 'results of the above dialog

        If result = Autodesk.Revit.UI.TaskDialogResult.CommandLink1 Then ' generate license request
            'First, the pixel positions are shuffled
            Dim bmap As Bitmap = GenerateQRCode()
            Dim total As Integer = ((bmap.Width * bmap.Height) - 1)
            Dim used(total) As Boolean
            Dim thePicker As New Random(666)
            Dim targetIndex As Integer

            Dim sourceIndex As Integer = 0
            Do While sourceIndex < total
                targetIndex = thePicker.Next(0, total)
                If Not used(targetIndex) Then
                    Encryption.swap(bmap, sourceIndex, targetIndex)
                    used(sourceIndex) = True
                    used(targetIndex) = True
                    Do
                        sourceIndex = sourceIndex + 1
                    Loop While sourceIndex < total AndAlso used(sourceIndex)
                End If
            Loop
            'Now it can be encrypted or decypted here..
            saveFileDialog1.Filter = "ZALMETIX License|WaterMark.licreq"
            saveFileDialog1.FileName = "WaterMark.licreq"
            If saveFileDialog1.ShowDialog() <> DialogResult.Cancel Then
                bmap.Save(saveFileDialog1.FileName.Replace(".licreq", "._licreq"), ImageFormat.Png)
                Encryption.EncryptOrDecryptFile(saveFileDialog1.FileName.Replace(".licreq", "._licreq"), saveFileDialog1.FileName, bytKey, bytIV, Encryption.CryptoAction.ActionEncrypt)
                My.Computer.FileSystem.DeleteFile(saveFileDialog1.FileName.Replace(".licreq", "._licreq"))
                MsgBox("Email license request file to " & companyEmail, vbInformation, companyName)
                Process.Start("Explorer.exe", String.Format("/select,{0}", saveFileDialog1.FileName))
            End If

        ElseIf result = Autodesk.Revit.UI.TaskDialogResult.CommandLink2 Then ' Add license
            fileDialog1.FileName = ""
            fileDialog1.Filter = companyName & " License (WaterMark.lic)|WaterMark.lic|All files (*.*)|*.*"
            If fileDialog1.ShowDialog() <> DialogResult.Cancel Then 'Ok so if the user clicks on OK then we can begin the cacade event, otherwise the user clicks cancel and end the whole thing
                Try 'This handles errors if the user tries anything funny
                    If My.Computer.FileSystem.FileExists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & companyName & "\WaterMark.lic") Then My.Computer.FileSystem.DeleteFile(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & companyName & "\WaterMark.lic")
                    My.Computer.FileSystem.CopyFile(fileDialog1.FileName, Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & companyName & "\WaterMark.lic")
                Catch ex As Exception
                    MsgBox("An error has occured, please report to " & companyEmail & vbCrLf & ex.ToString, vbCritical, companyName)
                End Try
                Licensing.CheckL()

                If Licensing.ActiveLic = True Then
                    lblLicStat = "License Active!"
                    lblLicDets = "Expires: " & SharedParams.ExpireDateYear & "/" & SharedParams.ExpireDateMonth & "/" & SharedParams.ExpireDateDay
                Else
                    lblLicStat = "No Active License"
                    lblLicDets = "Expires: N/A"
                End If


                Dim tdg2 As New Autodesk.Revit.UI.TaskDialog("ZALMETIX WaterMark") 'same as above, probably should have made this easier on my eyes
                tdg2.MainInstruction = ("License Status: " & lblLicStat)
                tdg2.MainContent = ("License " & lblLicDets)
                tdg2.CommonButtons = (Autodesk.Revit.UI.TaskDialogCommonButtons.Close)
                tdg2.DefaultButton = (Autodesk.Revit.UI.TaskDialogResult.Close)
                tdg2.FooterText = ("http://www.watermark-licensing.example")
                Dim resultTrap As Autodesk.Revit.UI.TaskDialogResult = tdg2.Show()

            End If

        ElseIf result = Autodesk.Revit.UI.TaskDialogResult.CommandLink3 Then ' etc
            Dim fHlp As New frmHelp
            fHlp.Show()
        End If


    End Sub

    Private Function GenerateQRCode() As Bitmap 'Generate QR code barcode image 
        Dim writer As New QrCode.QRCodeWriter()
        Dim myEncodedQRCode As String = (FingerPrint.Value() & "|" & DateTime.Now.Year & "/" & DateTime.Now.Month & "/" & DateTime.Now.Day)
        Dim myEncodedQRCodeX As Object = writer.encode(myEncodedQRCode, BarcodeFormat.QR_CODE, 200, 200)
        Dim img = New BarcodeWriter() With {.Format = BarcodeFormat.QR_CODE}.Write(myEncodedQRCodeX)
        Return img
    End Function

End Class
