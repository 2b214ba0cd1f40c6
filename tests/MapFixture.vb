Imports System.Reflection
Imports System.Runtime.CompilerServices

''' <summary>
''' Shows the program's own Form1 (its default instance) once, loaded by its own Load from the shipped
''' shapefiles. Under dotnet test the startup path is the test host's folder, so only the three path
''' fields are pointed from there at src/Maps/GISData.
''' </summary>
Public Class MapFixture
    Implements IDisposable

    Public ReadOnly Form As WorldMap.Form1

    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        Form = Global.My.MyProject.Forms.Form1
        Dim up As String = String.Concat(Enumerable.Repeat("\..", Application.StartupPath.Split("/"c).Length))
        For Each name As String In {"COUNTRIES", "CITIES", "RIVERS"}
            GetType(WorldMap.Form1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Form, _
                up & IO.Path.GetFullPath(IO.Path.Combine(SourceFolder(), "..", "src", "Maps", "GISData", name.ToLower() & ".shp")))
        Next
        Form.Show()
        Application.DoEvents()
    End Sub

    Private Shared Function SourceFolder(<CallerFilePath> Optional ByVal file As String = "") As String
        Return IO.Path.GetDirectoryName(file)
    End Function

    Public Function Layer(ByVal name As String) As NLayer
        Return CType(Form.worldmap1.Layers.GetChildByName(name), NLayer)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Close()
    End Sub
End Class

<CollectionDefinition("Map")>
Public Class MapCollection
    Implements ICollectionFixture(Of MapFixture)
End Class
