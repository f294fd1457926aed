' Stand-in for the CAD host's task dialog, Autodesk.Revit.UI.TaskDialog: a plain modal WinForms
' window with the title, the instruction, the content, one button per command link, a Close
' button when asked for, and the footer text.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Autodesk.Revit.UI

    Public Enum TaskDialogResult
        Close = 8
        CommandLink1 = 1001
        CommandLink2 = 1002
        CommandLink3 = 1003
    End Enum

    Public Enum TaskDialogCommandLinkId
        CommandLink1 = 1001
        CommandLink2 = 1002
        CommandLink3 = 1003
    End Enum

    <Flags>
    Public Enum TaskDialogCommonButtons
        None = 0
        Close = 32
    End Enum

    Public Class TaskDialog
        Private ReadOnly _title As String
        Private ReadOnly _links As New List(Of KeyValuePair(Of TaskDialogResult, String))

        Public Sub New(title As String)
            _title = title
        End Sub

        Public Property MainInstruction As String
        Public Property MainContent As String
        Public Property FooterText As String
        Public Property CommonButtons As TaskDialogCommonButtons
        Public Property DefaultButton As TaskDialogResult

        ''' <summary>
        ''' The stub has only this overload and shows each link as a plain button with its
        ''' instruction text, whereas Revit's task dialog draws real command links and also accepts
        ''' supporting text.
        ''' </summary>
        Public Sub AddCommandLink(id As TaskDialogCommandLinkId, mainInstruction As String)
            _links.Add(New KeyValuePair(Of TaskDialogResult, String)(CType(id, TaskDialogResult), mainInstruction))
        End Sub

        ''' <summary>Shows the window and returns the button clicked; Close when it is shut from its title bar.</summary>
        Public Function Show() As TaskDialogResult
            Dim result As TaskDialogResult = TaskDialogResult.Close
            Using window As New Form With {.Text = _title, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink,
                    .FormBorderStyle = FormBorderStyle.FixedDialog, .MaximizeBox = False, .MinimizeBox = False,
                    .StartPosition = FormStartPosition.CenterScreen}
                Dim panel As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .AutoSize = True, .Padding = New Padding(12)}
                panel.Controls.Add(New Label With {.Text = MainInstruction, .AutoSize = True, .Font = New Font(window.Font, FontStyle.Bold)})
                panel.Controls.Add(New Label With {.Text = MainContent, .AutoSize = True})
                Dim buttons As New List(Of KeyValuePair(Of TaskDialogResult, String))(_links)
                If CommonButtons.HasFlag(TaskDialogCommonButtons.Close) Then
                    buttons.Add(New KeyValuePair(Of TaskDialogResult, String)(TaskDialogResult.Close, "Close"))
                End If
                For Each pair In buttons
                    Dim id As TaskDialogResult = pair.Key
                    Dim button As New Button With {.Text = pair.Value, .AutoSize = True, .MinimumSize = New Size(240, 0)}
                    AddHandler button.Click, Sub()
                                                 result = id
                                                 window.Close()
                                             End Sub
                    If id = DefaultButton Then window.AcceptButton = button
                    panel.Controls.Add(button)
                Next
                panel.Controls.Add(New Label With {.Text = FooterText, .AutoSize = True, .ForeColor = Color.Gray})
                window.Controls.Add(panel)
                window.ShowDialog()
            End Using
            Return result
        End Function
    End Class

End Namespace
