Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>The host stand-in loads the add-in and runs a ribbon command, as the README's start does.</summary>
Public Class StartTests

    ''' <summary>All the text of a window and the buttons in it.</summary>
    Private Shared Iterator Function Descendants(parent As Control) As IEnumerable(Of Control)
        For Each child As Control In parent.Controls
            Yield child
            For Each grandChild In Descendants(child)
                Yield grandChild
            Next
        Next
    End Function

    <Fact>
    Public Sub WithoutALicenceACommandShowsTheLicenceDialogsAndIsCancelled()
        ' Answers each window once as it opens, with its Close button or else by closing it.
        Dim answered As New List(Of Form)
        Dim windowsSeen As New List(Of String)
        Dim answerer As New Timer With {.Interval = 100}
        AddHandler answerer.Tick,
            Sub()
                Dim window = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso Not answered.Contains(f))
                If window Is Nothing Then Return
                answered.Add(window)
                windowsSeen.Add(String.Join(" ", Descendants(window).Select(Function(c) c.Text)))
                Dim closeButton = Descendants(window).OfType(Of Button)().FirstOrDefault(Function(b) b.Text = "Close")
                If closeButton IsNot Nothing Then closeButton.PerformClick() Else window.Close()
            End Sub
        answerer.Start()

        Dim console As New StringWriter()
        Dim standardOut = System.Console.Out
        System.Console.SetOut(console)
        Try
            Assembly.Load("RevitHost").EntryPoint.Invoke(Nothing, {New String() {"RevitWaterMark.cmdWMAuditCommand", "Wall"}})
        Finally
            System.Console.SetOut(standardOut)
            answerer.Stop()
        End Try

        Assert.Equal(2, windowsSeen.Count)
        Assert.Contains("Your current license: No Active License...", windowsSeen(0))
        Assert.Contains("Request License", windowsSeen(1))
        Assert.Equal("Cancelled", console.ToString().Trim().Split({vbLf}, StringSplitOptions.None).Last().Trim())
    End Sub

End Class
