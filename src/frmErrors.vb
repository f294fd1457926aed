''' <summary>
''' Lists each entry of SharedParams.lstErrors on its own line under a heading, or closes at once
''' when the list is empty.
''' </summary>
Public Class frmErrors
    Private Sub frmErrors_Load(sender As Object, e As EventArgs) Handles Me.Load
        If SharedParams.lstErrors.Count > 0 Then
            txtErrors.Text = "Elements with no WaterMark:"
            For Each thing In SharedParams.lstErrors
                txtErrors.Text = txtErrors.Text & vbCrLf & thing
            Next
        Else
            Close()
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
