Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' The ribbon's Audit button: scans the project information or every element for a WaterMark,
''' then shows the elements without one and a chart of the companies found.
''' </summary>
<Transaction(TransactionMode.Manual)>
Public Class cmdWMAuditCommand
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result _
    Implements IExternalCommand.Execute

        If Not Licensing.CheckOrShowInfo(commandData.Application) Then Return Result.Cancelled

        Call New frmScan().ShowDialog()
        AuditWaterMarks(commandData.Application.ActiveUIDocument.Document)
        Call New frmErrors().ShowDialog()
        Call New frmCharts().ShowDialog()
        Return Result.Succeeded
    End Function

    ''' <summary>
    ''' Fills SharedParams.lstErrors (elements without a WaterMark, as name and id),
    ''' lstCompanies (the decoded company name of each WaterMark) and nrElementsScanned, from the
    ''' project information alone or, when SharedParams.DeepScan, from every element.
    ''' </summary>
    Public Sub AuditWaterMarks(doc As Document)
        SharedParams.lstErrors = New List(Of String)
        SharedParams.lstCompanies = New List(Of String)
        SharedParams.nrElementsScanned = 0

        Dim scanned As IEnumerable(Of Element)
        If SharedParams.DeepScan Then
            scanned = New FilteredElementCollector(doc).WhereElementIsNotElementType()
        Else
            scanned = {doc.ProjectInformation}
        End If

        For Each el As Element In scanned
            SharedParams.nrElementsScanned += 1
            Dim p As Parameter = el.LookupParameter("WaterMark")
            If p Is Nothing OrElse String.IsNullOrEmpty(p.AsString()) Then
                SharedParams.lstErrors.Add(el.Name & " (" & el.Id.ToString() & ")")
            Else
                SharedParams.lstCompanies.Add(SharedParams.WCr(p.AsString()))
            End If
        Next
    End Sub

End Class
