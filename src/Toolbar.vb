Imports System
Imports System.Windows.Media.Imaging
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes

''' <summary>
''' Registers a Revit external application whose startup adds a "WaterMark" ribbon panel with Assign
''' and Audit buttons. Each button names a command class in this same assembly.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
Public Class Toolbar
    Implements IExternalApplication


    Public Function OnShutdown(ByVal application As UIControlledApplication) As Result _
    Implements IExternalApplication.OnShutdown

        Return Result.Cancelled

    End Function

    Public Function OnStartup(ByVal application As UIControlledApplication) As Result Implements IExternalApplication.OnStartup

        Dim assemblyLocation As String = Me.GetType().Assembly.Location
        ' The folder is found by removing the DLL file name from the assembly's full path, so
        ' WM.png is expected to sit next to RevitWaterMark.dll.
        Dim exeLocationPath As String = assemblyLocation.Replace("RevitWaterMark.dll", "")
        Dim ImgFileLocation As String = exeLocationPath + "WM.png"
        ' Both buttons load the same WM.png.
        Dim ImgFile2Location As String = exeLocationPath + "WM.png"

        Try
            Dim ribbonPanel As RibbonPanel =
                application.CreateRibbonPanel("WaterMark")


            ' The arguments are the internal button name, the caption, the assembly path and the
            ' full class name of the command Revit runs on a click.
            Dim buttonData1 As New PushButtonData(
                "BMWXWMAssign", "Assign", assemblyLocation, "RevitWaterMark.cmdWMAssignCommand")


            Dim buttonData2 As New PushButtonData(
                "BMWXWMAudit", "Audit", assemblyLocation, "RevitWaterMark.cmdWMAuditCommand")


            ' TryCast gives Nothing instead of throwing if the added item is not a PushButton.
            Dim pushButton1 As PushButton =
                TryCast(ribbonPanel.AddItem(buttonData1), PushButton)


            Dim pushButton2 As PushButton =
                TryCast(ribbonPanel.AddItem(buttonData2), PushButton)

            Dim uriImage As Uri = Nothing
            Dim bitmapSource As BitmapSource = Nothing
            Dim pngBitmapDecoder As PngBitmapDecoder = Nothing
            Dim uriImage2 As Uri = Nothing
            Dim bitmapSource2 As BitmapSource = Nothing
            Dim pngBitmapDecoder2 As PngBitmapDecoder = Nothing

            ' UriKind.Absolute needs a rooted path, and Assembly.Location supplies one.
            uriImage = New Uri(ImgFileLocation, UriKind.Absolute)
            uriImage2 = New Uri(ImgFile2Location, UriKind.Absolute)

            'create a decoder for PNG files
            If uriImage IsNot Nothing Then pngBitmapDecoder = New PngBitmapDecoder(uriImage, _
            BitmapCreateOptions.PreservePixelFormat, BitmapCacheOption.Default)
            ' Each decoder opens its file here, so a missing WM.png throws and goes to the Catch
            ' below.
            If uriImage2 IsNot Nothing Then pngBitmapDecoder2 = New PngBitmapDecoder(uriImage2, _
            BitmapCreateOptions.PreservePixelFormat, BitmapCacheOption.Default)
            'Try grabbing the first frame of the PNG image which is typically the only frame
            If pngBitmapDecoder IsNot Nothing Then bitmapSource = pngBitmapDecoder.Frames(0)
            If pngBitmapDecoder2 IsNot Nothing Then bitmapSource2 = pngBitmapDecoder2.Frames(0)
            'set the LargeImage property of the PushButton with the bitmapSource defined above
            If bitmapSource IsNot Nothing Then
                With pushButton1
                    .LargeImage = bitmapSource 'Use large image
                    'Set the normal image for the push button
                    If bitmapSource IsNot Nothing Then
                        .Image = bitmapSource ' Use image
                        'Set the ToolTip of push button
                        .ToolTip = "Display the WaterMark Assign dialog"
                    End If
                End With

            End If


            If bitmapSource2 IsNot Nothing Then
                With pushButton2
                    .LargeImage = bitmapSource2 'Use large image
                    'Set the normal image for the push button
                    If bitmapSource2 IsNot Nothing Then
                        .Image = bitmapSource2 ' Use image
                        'Set the ToolTip of push button
                        .ToolTip = "Display the element Audit dialog"
                    End If
                End With
            End If


        Catch ex As Exception
            ' Any setup error is shown in full and then rethrown, so OnStartup never returns
            ' Succeeded after a failure.
            System.Windows.Forms.MessageBox.Show(ex.ToString)
            Throw ex
        End Try

        Return Result.Succeeded
    End Function

End Class
