' Stand-in for the CAD host's API, Autodesk.Revit.UI: the application, document and ribbon objects
' that the host hands to an add-in. Only the members that the add-in and the host stand-in call.
Imports System.Windows.Media
Imports Autodesk.Revit.DB

Namespace Autodesk.Revit.UI

    Public Enum Result
        Failed = -1
        Succeeded = 0
        Cancelled = 1
    End Enum

    Public Interface IExternalApplication
        Function OnStartup(application As UIControlledApplication) As Result
        Function OnShutdown(application As UIControlledApplication) As Result
    End Interface

    Public Interface IExternalCommand
        Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result
    End Interface

    Public Class UIControlledApplication
        ''' <summary>
        ''' Panels and buttons made here are kept nowhere, never shown and never wired to their
        ''' class, whereas Revit adds the panel to its Add-Ins tab and runs the named command class
        ''' on a click.
        ''' </summary>
        Public Function CreateRibbonPanel(panelName As String) As RibbonPanel
            Return New RibbonPanel()
        End Function
    End Class

    Public Class RibbonPanel
        Public Function AddItem(itemData As PushButtonData) As RibbonItem
            Return New PushButton()
        End Function
    End Class

    Public Class RibbonItem
        Public Property ToolTip As String
    End Class

    Public Class PushButton
        Inherits RibbonItem

        Public Property LargeImage As ImageSource
        Public Property Image As ImageSource
    End Class

    Public Class PushButtonData
        Public Sub New(name As String, text As String, assemblyName As String, className As String)
            Me.Name = name
            Me.Text = text
            Me.AssemblyName = assemblyName
            Me.ClassName = className
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Text As String
        Public ReadOnly Property AssemblyName As String
        Public ReadOnly Property ClassName As String
    End Class

    Public Class UIDocument
        Public Sub New(document As Document)
            Me.Document = document
        End Sub

        Public ReadOnly Property Document As Document
        Public ReadOnly Property Selection As New Selection.Selection()
    End Class

    Public Class UIApplication
        Public Sub New(activeUIDocument As UIDocument)
            Me.ActiveUIDocument = activeUIDocument
        End Sub

        Public ReadOnly Property ActiveUIDocument As UIDocument
    End Class

    Public Class ExternalCommandData
        Public Sub New(application As UIApplication)
            Me.Application = application
        End Sub

        Public ReadOnly Property Application As UIApplication
    End Class

End Namespace

Namespace Autodesk.Revit.UI.Selection

    Public Class Selection
        Private _ids As New List(Of ElementId)

        Public Function GetElementIds() As ICollection(Of ElementId)
            Return New List(Of ElementId)(_ids)
        End Function

        Public Sub SetElementIds(elementIds As ICollection(Of ElementId))
            _ids = New List(Of ElementId)(elementIds)
        End Sub
    End Class

End Namespace
