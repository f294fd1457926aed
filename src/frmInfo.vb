' Shows the add-in's license status and lets the user request or import a license, either through
' a Revit TaskDialog raised when the form loads or through the form's own buttons. A request is a
' QR code holding the machine fingerprint and the current date. Its pixels are shuffled with a
' fixed-seed Random, saved as a PNG, and that PNG is encrypted with the form's key and IV into the
' file the user picks. An import copies the chosen file over the license in the application-data
' folder and reruns Licensing.CheckL, whose results in Licensing.ActiveLic and SharedParams drive
' the status labels.
Imports Autodesk.Revit.UI
Imports ZXing
Imports System.Security.Cryptography
Imports System.IO

Public Class frmInfo

    Public Shared Rvtapp As UIApplication
    Protected m_commanddata As ExternalCommandData
    ''' <summary>
    ''' Key and IV come from Encryption.CreateKey and Encryption.CreateIV applied to the same
    ''' string; in this form they are used only to encrypt request files.
    ''' </summary>
    Private bytKey() As Byte = Encryption.CreateKey("REQUEST_KEY_PLACEHOLDER")
    Private bytIV() As Byte = Encryption.CreateIV("REQUEST_KEY_PLACEHOLDER")


    Private Sub frmInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Creates the per-user folder that holds the imported license if it is not already there.
        If My.Computer.FileSystem.DirectoryExists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\ZALMETIX") Then
        Else
            My.Computer.FileSystem.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\ZALMETIX")
        End If

        ' CheckL runs before ActiveLic and the SharedParams expiry parts are read, so the labels
        ' reflect the license found on disk now.
        Call Licensing.CheckL()
        If Licensing.ActiveLic Then
            lblLicStat.Text = "License Active!"
            lblLicDets.Text = "Expires: " & SharedParams.ExpireDateYear & "/" & SharedParams.ExpireDateMonth & "/" & SharedParams.ExpireDateDay
            lblLicStat.ForeColor = Color.Green

        Else
            lblLicStat.Text = "No Active License..."
            lblLicStat.ForeColor = Color.Red
        End If
        ' The form is hidden and the TaskDialog carries the status and actions; Show blocks until
        ' the user picks a command link or Close.
        Me.Hide()
        Dim tdlg As New Autodesk.Revit.UI.TaskDialog("Licensing & Info")
        tdlg.MainInstruction = "Your current license: " & lblLicStat.Text & vbCrLf
        tdlg.MainContent = "License Expires: " & lblLicDets.Text
        tdlg.AddCommandLink(Autodesk.Revit.UI.TaskDialogCommandLinkId.CommandLink1, "Request a license")
        tdlg.AddCommandLink(Autodesk.Revit.UI.TaskDialogCommandLinkId.CommandLink2, "Import a license")
        tdlg.AddCommandLink(Autodesk.Revit.UI.TaskDialogCommandLinkId.CommandLink3, "Launch Help")
        tdlg.CommonButtons = TaskDialogCommonButtons.Close
        tdlg.DefaultButton = TaskDialogResult.Close
        tdlg.FooterText = "http://www.vendor.example"
        Dim r As TaskDialogResult = tdlg.Show()

        ' Each command link maps to one branch; Close matches none of them, so nothing further
        ' happens.
        If TaskDialogResult.CommandLink1 = r Then
            ' The shuffle walks index i upward, swaps pixel i with a random unswapped index, and
            ' marks both indices done so neither moves again. With a 200 by 200 bitmap, len is
            ' 39999 and done holds 40000 flags, indices 0 to 39999.
            Dim bmpRandomized As Bitmap = GenerateQRCode()
            '//randomize using swap() 
            Dim len As Integer = bmpRandomized.Width * bmpRandomized.Height - 1
            Dim done() As Boolean = New Boolean(len) {}
            ' A fixed seed makes the sequence of swaps the same on every run.
            Dim rnd As New Random(666)
            Dim i As Integer = 0, rand As Integer
            Do While i < len
                rand = rnd.Next(0, len)
                ' If rand was already swapped, i stays put and a new rand is drawn on the next
                ' pass.
                If Not done(rand) Then
                    Encryption.swap(bmpRandomized, i, rand)
                    done(i) = True
                    done(rand) = True
                Else
                    '//try again 
                    Continue Do
                End If

                ' After a swap, i moves to the next index not yet marked done, so already-swapped
                ' pixels are skipped.
                Do
                    i = i + 1
                Loop While i < len AndAlso done(i)
            Loop

            SaveFileDialog1.Filter = "ZALMETIX License|WaterMark.licreq"
            SaveFileDialog1.FileName = "WaterMark.licreq"
            If SaveFileDialog1.ShowDialog() <> DialogResult.Cancel Then

                ' The PNG goes to a side file whose name has ".licreq" replaced by "._licreq". It
                ' is encrypted into the chosen file, and then the side file is deleted.
                bmpRandomized.Save(SaveFileDialog1.FileName.Replace(".licreq", "._licreq"), System.Drawing.Imaging.ImageFormat.Png)
                Encryption.EncryptOrDecryptFile(SaveFileDialog1.FileName.Replace(".licreq", "._licreq"), SaveFileDialog1.FileName, bytKey, bytIV, Encryption.CryptoAction.ActionEncrypt)
                My.Computer.FileSystem.DeleteFile(SaveFileDialog1.FileName.Replace(".licreq", "._licreq"))

                MsgBox("Email license request file to licensing@vendor.example", vbInformation, "ZALMETIX")
                ' The /select switch opens Explorer with the new request file highlighted, ready
                ' to attach.
                System.Diagnostics.Process.Start("Explorer.exe", String.Format("/select,""{0}""", SaveFileDialog1.FileName))
            End If
        ElseIf TaskDialogResult.CommandLink2 = r Then
            OpenFileDialog1.FileName = ""
            OpenFileDialog1.Filter = "ZALMETIX License (WaterMark.lic)|WaterMark.lic|All files (*.*)|*.*"
            If OpenFileDialog1.ShowDialog() <> DialogResult.Cancel Then
                Try
                    ' Any existing license is removed first so the copy below does not collide
                    ' with it.
                    If My.Computer.FileSystem.FileExists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\ZALMETIX\WaterMark.lic") Then
                        My.Computer.FileSystem.DeleteFile(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\ZALMETIX\WaterMark.lic")
                    End If
                    My.Computer.FileSystem.CopyFile(OpenFileDialog1.FileName, Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\ZALMETIX\WaterMark.lic")
                Catch ex As Exception
                    MsgBox("An error has occured, please report to licensing@vendor.example" & vbNewLine & ex.ToString, vbCritical, "ZALMETIX")
                End Try

                ' CheckL runs even when the copy failed, so the labels show whatever license is
                ' now on disk.
                Call Licensing.CheckL()
                If Licensing.ActiveLic Then
                    lblLicStat.Text = "License Active!"
                    lblLicDets.Text = "Expires: " & SharedParams.ExpireDateYear & "/" & SharedParams.ExpireDateMonth & "/" & SharedParams.ExpireDateDay
                    lblLicStat.ForeColor = Color.Green
                Else
                    lblLicStat.Text = "No Active License..."
                    lblLicStat.ForeColor = Color.Red

                End If
            End If
        ElseIf TaskDialogResult.CommandLink3 = r Then
            ' Unlike Button3, this opens help without closing the form.
            Dim frmHlp As New frmHelp
            frmHlp.Show()

        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds the request image in two steps: QRCodeWriter encodes the payload into a 200 by 200
    ''' bit matrix, and BarcodeWriter renders that matrix as a Bitmap.
    ''' </summary>
    Private Function GenerateQRCode() As Bitmap


        Dim writer = New QrCode.QRCodeWriter()
        Dim qr As String
        ' The payload is the fingerprint, a pipe, then year/month/day from Date.Now without zero
        ' padding, so a single-digit month or day appears as one digit.
        qr = FingerPrint.Value() & "|" & Date.Now.Year & "/" & Date.Now.Month & "/" & Date.Now.Day
        Dim bt = writer.encode(qr, BarcodeFormat.QR_CODE, 200, 200)

        Dim bw As New BarcodeWriter()
        bw.Format = BarcodeFormat.QR_CODE
        Dim bt2 = bw.Write(bt)
        Return bt2
    End Function


    ''' <summary>
    ''' Repeats the CommandLink1 request steps unchanged. A change to the shuffle, seed, key or file
    ''' naming must be made in both places, or requests from the two paths will differ.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click

        Dim bmpRandomized As Bitmap
        bmpRandomized = GenerateQRCode()

        '//randomize using swap() 
        Dim len As Integer = bmpRandomized.Width * bmpRandomized.Height - 1
        Dim done() As Boolean = New Boolean(len) {}
        Dim rnd As New Random(666)
        Dim i As Integer = 0, rand As Integer
        Do While i < len
            rand = rnd.Next(0, len)
            If Not done(rand) Then
                Encryption.swap(bmpRandomized, i, rand)
                done(i) = True
                done(rand) = True
            Else
                '//try again 
                Continue Do
            End If

            Do
                i = i + 1
            Loop While i < len AndAlso done(i)
        Loop

        SaveFileDialog1.Filter = "ZALMETIX License|WaterMark.licreq"
        SaveFileDialog1.FileName = "WaterMark.licreq"
        If SaveFileDialog1.ShowDialog() <> DialogResult.Cancel Then

            bmpRandomized.Save(SaveFileDialog1.FileName.Replace(".licreq", "._licreq"), System.Drawing.Imaging.ImageFormat.Png)
            Encryption.EncryptOrDecryptFile(SaveFileDialog1.FileName.Replace(".licreq", "._licreq"), SaveFileDialog1.FileName, bytKey, bytIV, Encryption.CryptoAction.ActionEncrypt)
            My.Computer.FileSystem.DeleteFile(SaveFileDialog1.FileName.Replace(".licreq", "._licreq"))

            MsgBox("Email license request file to licensing@vendor.example", vbInformation, "ZALMETIX")
            System.Diagnostics.Process.Start("Explorer.exe", String.Format("/select,""{0}""", SaveFileDialog1.FileName))
        End If
    End Sub

    ''' <summary>
    ''' Repeats the CommandLink2 import steps, including rerunning CheckL and refreshing the labels
    ''' afterwards.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = "ZALMETIX License (WaterMark.lic)|WaterMark.lic|All files (*.*)|*.*"
        If OpenFileDialog1.ShowDialog() <> DialogResult.Cancel Then
            Try
                If My.Computer.FileSystem.FileExists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\ZALMETIX\WaterMark.lic") Then
                    My.Computer.FileSystem.DeleteFile(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\ZALMETIX\WaterMark.lic")
                End If
                My.Computer.FileSystem.CopyFile(OpenFileDialog1.FileName, Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\ZALMETIX\WaterMark.lic")
            Catch ex As Exception
                MsgBox("An error has occured, please report to licensing@vendor.example" & vbNewLine & ex.ToString, vbCritical, "ZALMETIX")
            End Try

            Call Licensing.CheckL()
            If Licensing.ActiveLic Then
                lblLicStat.Text = "License Active!"
                lblLicDets.Text = "Expires: " & SharedParams.ExpireDateYear & "/" & SharedParams.ExpireDateMonth & "/" & SharedParams.ExpireDateDay
                lblLicStat.ForeColor = Color.Green
            Else
                lblLicStat.Text = "No Active License..."
                lblLicStat.ForeColor = Color.Red

            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens help and then closes this form.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim frmHlp As New frmHelp
        frmHlp.Show()
        Me.Close()
    End Sub
End Class
