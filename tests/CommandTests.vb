Imports Autodesk.Revit.DB
Imports RevitWaterMark
Imports Xunit

''' <summary>The ribbon commands' work on a stand-in model, behind the licence check.</summary>
Public Class CommandTests
    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets a fresh model: the project
    ''' information has id 1, and Wall, Door and Window get ids 2, 3 and 4, since each id is the
    ''' element count plus one. SharedParams is static and keeps its values between tests.
    ''' </summary>
    Private ReadOnly doc As New Document("Model")
    Private ReadOnly wall As Element = doc.AddElement("Wall")
    Private ReadOnly door As Element = doc.AddElement("Door")
    Private ReadOnly window As Element = doc.AddElement("Window")

    ''' <summary>
    ''' Passing no elements gives an empty id list, which AssignWaterMark reads as every element;
    ''' when documentLevel is set, the selection is ignored.
    ''' </summary>
    Private Function Assign(company As String, documentLevel As Boolean, ParamArray selection As Element()) As Integer
        SharedParams.SignaturePut = company
        SharedParams.Minimal = documentLevel
        Return New cmdWMAssignCommand().AssignWaterMark(doc, selection.Select(Function(el) el.Id).ToList())
    End Function

    Private Sub Audit(deep As Boolean)
        SharedParams.DeepScan = deep
        Call New cmdWMAuditCommand().AuditWaterMarks(doc)
    End Sub

    <Fact>
    Public Sub ElementLevelAssignWithoutSelectionMarksEveryElement()
        ' The 4 is the project information plus the three elements. The parameter holds the WCr
        ' form of the name rather than the name itself, and the audit turns it back into ACME.
        Assert.Equal(4, Assign("ACME", False))
        Assert.NotEqual("ACME", wall.LookupParameter("WaterMark").AsString())

        Audit(True)
        Assert.Equal(4, SharedParams.nrElementsScanned)
        Assert.Equal({"ACME", "ACME", "ACME", "ACME"}, SharedParams.lstCompanies)
        Assert.Empty(SharedParams.lstErrors)
    End Sub

    <Fact>
    Public Sub ElementLevelAssignMarksTheSelectionOnly()
        ' With a selection present, the test expects showing frmBatch to clear Minimal and hide
        ' the form at once, so the element-level path follows.
        SharedParams.selected = True
        SharedParams.Minimal = True
        Using batch As New frmBatch()
            batch.Show()
            Assert.False(SharedParams.Minimal)
            Assert.False(batch.Visible)
        End Using

        Assert.Equal(2, Assign("ACME", False, wall, door))
        Audit(True)
        Assert.Equal(4, SharedParams.nrElementsScanned)
        Assert.Equal({"ACME", "ACME"}, SharedParams.lstCompanies)
        ' Each entry is the element name followed by its id in brackets, in the order the
        ' collector yields the elements.
        Assert.Equal({"Project Information (1)", "Window (4)"}, SharedParams.lstErrors)
    End Sub

    <Fact>
    Public Sub DocumentLevelAssignMarksTheProjectInformationOnly()
        ' At document level the wall passed in is ignored, so only the project information is set.
        Assert.Equal(1, Assign("ACME", True, wall))

        ' A shallow scan looks only at the project information, so one element is scanned.
        Audit(False)
        Assert.Equal(1, SharedParams.nrElementsScanned)
        Assert.Equal({"ACME"}, SharedParams.lstCompanies)
        Assert.Empty(SharedParams.lstErrors)

        Audit(True)
        Assert.Equal({"Wall (2)", "Door (3)", "Window (4)"}, SharedParams.lstErrors)
    End Sub

    <Fact>
    Public Sub AuditFormsShowTheUnmarkedElementsAndEachCompanysCount()
        ' Two ACME marks, one Globex mark and an unmarked project information, with four elements
        ' scanned in the deep audit.
        Assign("ACME", False, wall, door)
        Assign("Globex", False, window)
        Audit(True)

        Using errors As New frmErrors()
            errors.Show()
            Assert.Equal("Elements with no WaterMark:" & vbCrLf & "Project Information (1)", errors.txtErrors.Text)
            errors.Close()
        End Using
        Using chart As New frmCharts()
            chart.Show()
            Assert.Equal({"WaterMarked Elements", "ACME", "Globex"}, chart.Chart1.Series.Select(Function(s) s.Name))
            ' The test expects the first bar to carry 4, the number of elements scanned, followed
            ' by each company's count.
            Assert.Equal({4.0, 2.0, 1.0}, chart.Chart1.Series.Select(Function(s) s.Points(0)))
            chart.Close()
        End Using

        ' After the project information is marked, a shallow audit finds no errors, and frmErrors
        ' is expected not to stay visible.
        Assign("ACME", True)
        Audit(False)
        Using errors As New frmErrors()
            errors.Show()
            Assert.False(errors.Visible)
        End Using
    End Sub

End Class
