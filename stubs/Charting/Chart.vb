' Stand-in for System.Windows.Forms.DataVisualization.Charting, whose Mono build is an empty shell:
' a Chart control that paints its titles and one labelled bar per series with its value. Only what
' the add-in's chart form calls.
Imports System.ComponentModel
Imports System.Drawing

Namespace System.Windows.Forms.DataVisualization.Charting

    ''' <summary>
    ''' In this stub the Titles are plain strings and each series is drawn as one bar showing the
    ''' sum of its points. The Legends, ChartAreas and Enable3D settings are never read. The
    ''' library's Chart, by contrast, plots every point and draws legends and 3D areas as set.
    ''' </summary>
    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        Private Shared ReadOnly Palette As Brush() = {Brushes.SteelBlue, Brushes.DarkOrange, Brushes.SeaGreen, Brushes.IndianRed, Brushes.MediumPurple}

        Public Sub New()
            DoubleBuffered = True
            ResizeRedraw = True
        End Sub

        Public ReadOnly Property ChartAreas As New List(Of ChartArea)
        Public ReadOnly Property Legends As New List(Of Legend)
        Public ReadOnly Property Series As New SeriesCollection
        Public ReadOnly Property Titles As New List(Of String)

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            Dim top As Single = 4
            For Each title In Titles
                g.DrawString(title, Font, Brushes.Black, 4, top)
                top += Font.Height + 4
            Next
            If Series.Count = 0 Then Return

            Dim bottom As Single = Height - 2 * Font.Height - 8
            Dim slot As Single = CSng((Width - 8) / Series.Count)
            Dim max As Double = Math.Max(1, Series.Max(Function(s) s.Points.Sum()))
            For i = 0 To Series.Count - 1
                Dim value As Double = Series(i).Points.Sum()
                Dim barHeight As Single = CSng((bottom - top - Font.Height) * value / max)
                Dim x As Single = 4 + i * slot
                g.FillRectangle(Palette(i Mod Palette.Length), x + slot * 0.15F, bottom - barHeight, slot * 0.7F, barHeight)
                g.DrawString(value.ToString(), Font, Brushes.Black, x + slot * 0.15F, bottom - barHeight - Font.Height)
                g.DrawString(Series(i).Name, Font, Brushes.Black, New RectangleF(x, bottom + 4, slot, 2 * Font.Height))
            Next
        End Sub
    End Class

    Public Class ChartArea
        Public Property Name As String
        Public ReadOnly Property Area3DStyle As New ChartArea3DStyle
    End Class

    Public Class ChartArea3DStyle
        Public Property Enable3D As Boolean
    End Class

    Public Class Legend
        Public Property Name As String
    End Class

    Public Class Series
        Public Property Name As String
        Public Property ChartArea As String
        Public Property Legend As String
        Public ReadOnly Property Points As New List(Of Double)
    End Class

    Public Class SeriesCollection
        Inherits List(Of Series)

        Public Overloads Function Add(name As String) As Series
            Dim s As New Series With {.Name = name}
            Add(s)
            Return s
        End Function
    End Class

End Namespace
