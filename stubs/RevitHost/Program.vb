' Stand-in for the CAD host program. It does the host's part for this add-in and no more: reads the
' manifest RevitWaterMark.addin beside RevitWaterMark.dll, loads the application class it names and
' calls OnStartup, builds a model in memory whose elements are named by the arguments after the
' first, then runs the command class named by the first argument as a ribbon click would.
' Usage: RevitHost.exe RevitWaterMark.cmdWMAssignCommand|RevitWaterMark.cmdWMAuditCommand [element name ...]
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Module Program

    Sub Main(args As String())
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Dim manifest As XElement = XDocument.Load(Path.Combine(folder, "RevitWaterMark.addin")).Root.
            Elements("AddIn").First(Function(a) a.Attribute("Type").Value = "Application")
        Dim addIn As Assembly = Assembly.LoadFrom(Path.Combine(folder, manifest.Element("Assembly").Value))
        Dim externalApp = CType(addIn.CreateInstance(manifest.Element("FullClassName").Value), IExternalApplication)

        Dim ribbon As New UIControlledApplication()
        Try
            externalApp.OnStartup(ribbon)
        Catch ex As Exception
            Console.WriteLine("OnStartup failed: " & ex.Message)
        End Try

        Dim doc As New Document("Model")
        For Each name As String In args.Skip(1)
            doc.AddElement(name)
        Next
        Dim command = CType(addIn.CreateInstance(args(0)), IExternalCommand)
        Dim message As String = ""
        Console.WriteLine(command.Execute(New ExternalCommandData(New UIApplication(New UIDocument(doc))), message, New ElementSet()).ToString())

        ' Like the host, keep the windows going while a window that the add-in left open is shown.
        Do While Application.OpenForms.Count > 0
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop

        externalApp.OnShutdown(ribbon)
    End Sub

End Module
