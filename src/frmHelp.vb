Public Class frmHelp

    Private Sub frmHelp_Load(sender As Object, e As EventArgs) Handles Me.Load

        Dim path As String = Me.GetType().Assembly.Location
        ' Finds the help page in a Help folder beside the loaded assembly by removing the DLL file
        ' name from its path.
        Dim directoryName As String = path.Replace("RevitWaterMark.dll", "")
        Me.WebBrowser1.Url = New Uri(directoryName & "Help\Information.html")
    End Sub
End Class
