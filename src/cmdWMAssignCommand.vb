Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' The ribbon's Assign button: puts the company WaterMark on the project information, on the
''' selected elements, or on every element of the model.
''' </summary>
<Transaction(TransactionMode.Manual)>
Public Class cmdWMAssignCommand
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result _
    Implements IExternalCommand.Execute

        If Not Licensing.CheckOrShowInfo(commandData.Application) Then Return Result.Cancelled

        Dim uidoc As UIDocument = commandData.Application.ActiveUIDocument
        Dim ids As ICollection(Of ElementId) = uidoc.Selection.GetElementIds()
        SharedParams.selected = ids.Count > 0
        Call New frmBatch().ShowDialog()

        Dim companyName As String = InputBox("Company name for the WaterMark:", "ZALMETIX WaterMark", My.Settings.Default.RegName)
        If companyName = "" Then Return Result.Cancelled
        SharedParams.SignaturePut = companyName
        My.Settings.Default.RegName = companyName
        My.Settings.Default.Save()

        Dim count As Integer = AssignWaterMark(uidoc.Document, ids)
        MsgBox("WaterMark assigned to " & count & " element(s).", vbInformation, "ZALMETIX")
        Return Result.Succeeded
    End Function

    ''' <summary>
    ''' Sets the "WaterMark" parameter to the encoded SharedParams.SignaturePut, in one transaction:
    ''' on the project information when SharedParams.Minimal, else on the elements in ids, or on
    ''' every element when ids is empty. Returns how many were set.
    ''' </summary>
    Public Function AssignWaterMark(doc As Document, ids As ICollection(Of ElementId)) As Integer
        Dim targets As New List(Of Element)
        If SharedParams.Minimal Then
            targets.Add(doc.ProjectInformation)
        ElseIf ids.Count > 0 Then
            targets.AddRange(ids.Select(Function(id) doc.GetElement(id)))
        Else
            targets.AddRange(New FilteredElementCollector(doc).WhereElementIsNotElementType())
        End If

        Dim count As Integer = 0
        Using t As New Transaction(doc, "Assign WaterMark")
            t.Start()
            For Each el As Element In targets
                Dim p As Parameter = el.LookupParameter("WaterMark")
                If p IsNot Nothing Then
                    p.Set(SharedParams.WCr(SharedParams.SignaturePut))
                    count += 1
                End If
            Next
            t.Commit()
        End Using
        Return count
    End Function

End Class
