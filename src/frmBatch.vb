''' <summary>
''' Stores in SharedParams.Minimal whether the user picked Button1 (True) or Button2 (False), then
''' closes; if SharedParams.selected is already set, False is stored and the form closes without
''' asking.
''' </summary>
Public Class frmBatch

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        SharedParams.Minimal = True
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        SharedParams.Minimal = False
        Me.Close()
    End Sub

    Private Sub frmBatch_Load(sender As Object, e As EventArgs) Handles Me.Load
        If SharedParams.selected = True Then
            SharedParams.Minimal = False
            Me.Close()
        End If
    End Sub
End Class
