''' <summary>
''' Builds one chart series per entry, each holding a single point: first the scanned-element total,
''' then one series for each distinct name in SharedParams.lstCompanies with its count.
''' </summary>
Public Class frmCharts
    Private Sub frmCharts_Load(sender As Object, e As EventArgs) Handles Me.Load

        Chart1.Series.Clear()

        Dim wmNames() As String, elCounts() As Integer, iter As Integer

        ' iter starts at 0, so slot 0 holds the total; each later step grows both arrays by one,
        ' which keeps names and counts at the same index.
        ReDim Preserve wmNames(iter)
        wmNames(iter) = "WaterMarked Elements"

        ReDim Preserve elCounts(iter)
        elCounts(iter) = SharedParams.nrElementsScanned


        iter = iter + 1

        ' Grouping by the value itself gives one group per distinct string; for example, {A, B, A}
        ' gives A with 2 and B with 1.
        For Each grp In SharedParams.lstCompanies.GroupBy(Function(value) value)
            ReDim Preserve wmNames(iter)
            wmNames(iter) = grp(0)
            ReDim Preserve elCounts(iter)
            elCounts(iter) = grp.Count()
            iter += 1
        Next

     
            Chart1.Titles.Add("WaterMarks")


            Dim x = 0
            While x < wmNames.Length
                Dim ss1 As System.Windows.Forms.DataVisualization.Charting.Series = Chart1.Series.Add(wmNames(x))
                ss1.Points.Add(elCounts(x))
                x = x + 1
            End While

    End Sub
End Class
