' Stand-in for the CAD host's API, Autodesk.Revit.Attributes: the attributes that tell the host
' how to run a command or an application. Only what this add-in uses.

Namespace Autodesk.Revit.Attributes

    Public Enum TransactionMode
        Manual = 1
    End Enum

    Public Enum RegenerationOption
        Manual = 1
    End Enum

    <AttributeUsage(AttributeTargets.Class)>
    Public Class TransactionAttribute
        Inherits Attribute

        Public Sub New(mode As TransactionMode)
            Me.Mode = mode
        End Sub

        Public ReadOnly Property Mode As TransactionMode
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public Class RegenerationAttribute
        Inherits Attribute

        Public Sub New([option] As RegenerationOption)
            Me.Option = [option]
        End Sub

        Public ReadOnly Property [Option] As RegenerationOption
    End Class

End Namespace
