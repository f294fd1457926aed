''' <summary>
''' Sets SharedParams.DeepScan. Closing the form from the title bar leaves the earlier value
''' unchanged.
''' </summary>
Public Class frmScan

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        SharedParams.DeepScan = False
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        SharedParams.DeepScan = True
        Me.Close()
    End Sub

    Private Sub frmScan_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
