' Stand-in for the CAD host's API, Autodesk.Revit.DB: a model held in memory. Every element and
' the project information carry an empty "WaterMark" text parameter, as in a model whose shared
' parameter is bound to all categories. Only the members that the add-in and the host stand-in call.

Namespace Autodesk.Revit.DB

    Public Class ElementId
        Public Sub New(id As Integer)
            IntegerValue = id
        End Sub

        Public ReadOnly Property IntegerValue As Integer

        Public Overrides Function ToString() As String
            Return IntegerValue.ToString()
        End Function
    End Class

    Public Class ElementSet
    End Class

    Public Class Parameter
        Private ReadOnly _doc As Document
        Private _value As String = ""

        Friend Sub New(doc As Document)
            _doc = doc
        End Sub

        Public Function AsString() As String
            Return _value
        End Function

        Public Function [Set](value As String) As Boolean
            If Not _doc.IsModifiable Then
                Throw New InvalidOperationException("Modifying the document is only allowed inside a started transaction.")
            End If
            _value = value
            Return True
        End Function
    End Class

    Public Class Element
        Private ReadOnly _waterMark As Parameter

        Friend Sub New(doc As Document, id As ElementId, name As String)
            Me.Id = id
            Me.Name = name
            _waterMark = New Parameter(doc)
        End Sub

        Public ReadOnly Property Id As ElementId
        Public ReadOnly Property Name As String

        Public Function LookupParameter(name As String) As Parameter
            Return If(name = "WaterMark", _waterMark, Nothing)
        End Function
    End Class

    Public Class ProjectInfo
        Inherits Element

        Friend Sub New(doc As Document, id As ElementId)
            MyBase.New(doc, id, "Project Information")
        End Sub
    End Class

    Public Class Document
        Friend ReadOnly Elements As New List(Of Element)
        Friend IsModifiable As Boolean

        Public Sub New(title As String)
            Me.Title = title
            ProjectInformation = New ProjectInfo(Me, New ElementId(1))
            Elements.Add(ProjectInformation)
        End Sub

        Public ReadOnly Property Title As String
        Public ReadOnly Property ProjectInformation As ProjectInfo

        Public Function AddElement(name As String) As Element
            Dim el As New Element(Me, New ElementId(Elements.Count + 1), name)
            Elements.Add(el)
            Return el
        End Function

        Public Function GetElement(id As ElementId) As Element
            Return Elements.Find(Function(el) el.Id.IntegerValue = id.IntegerValue)
        End Function
    End Class

    Public Class FilteredElementCollector
        Implements IEnumerable(Of Element)

        Private ReadOnly _doc As Document

        Public Sub New(document As Document)
            _doc = document
        End Sub

        ' The model in memory holds no element types, so every element passes.
        Public Function WhereElementIsNotElementType() As FilteredElementCollector
            Return Me
        End Function

        Public Function GetEnumerator() As IEnumerator(Of Element) Implements IEnumerable(Of Element).GetEnumerator
            Return _doc.Elements.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Enum TransactionStatus
        Started = 1
        Committed = 3
    End Enum

    Public Class Transaction
        Implements IDisposable

        Private ReadOnly _doc As Document

        Public Sub New(document As Document, name As String)
            _doc = document
        End Sub

        ''' <summary>
        ''' Start never fails here and does not check for a transaction that is already open,
        ''' whereas Revit throws when another transaction is running on the document.
        ''' </summary>
        Public Function Start() As TransactionStatus
            _doc.IsModifiable = True
            Return TransactionStatus.Started
        End Function

        Public Function Commit() As TransactionStatus
            _doc.IsModifiable = False
            Return TransactionStatus.Committed
        End Function

        ''' <summary>
        ''' Disposing here only closes the document to changes and keeps every value already set,
        ''' unlike Revit, which rolls back a transaction that was started but never committed.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            _doc.IsModifiable = False
        End Sub
    End Class

End Namespace
