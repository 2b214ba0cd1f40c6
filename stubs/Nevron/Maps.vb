' Stand-in for Nevron Diagram (commercial, served by no registry): ESRI shapefile import, with only
' the members that the WorldMap program calls. The reading is handed on to NetTopologySuite.
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports Nevron.Diagram
Imports Nevron.GraphicsCore

Namespace Nevron.Diagram.Maps

    Public Class NGisFeature
        Public ReadOnly Geometry As Geometry
        Public ReadOnly Attributes As DataRow

        Friend Sub New(ByVal geometry As Geometry, ByVal attributes As DataRow)
            Me.Geometry = geometry
            Me.Attributes = attributes
        End Sub
    End Class

    Public Class NEsriShapefile
        Friend ReadOnly Path As String
        Public Property NameColumn As String
        ''' <summary>
        ''' TextColumn and MinTextShowZoomFactor are only stored in this stub, which creates no text
        ''' labels, whereas Nevron labels each element with that column's text and hides the labels
        ''' below that zoom factor.
        ''' </summary>
        Public Property TextColumn As String
        Public Property MinTextShowZoomFactor As Single
        Public Property EnableShowInZoomRange As Boolean
        Public Property MinShowZoomFactor As Single
        Public ReadOnly Features As New List(Of NGisFeature)

        Friend Sub New(ByVal path As String)
            Me.Path = path
        End Sub

        ''' <summary>Reads every feature; its attributes are a row with the file's fields in their order.</summary>
        Public Sub Read()
            Features.Clear()
            Dim table As New DataTable(IO.Path.GetFileNameWithoutExtension(Path))
            Using reader As Shapefiles.Readers.ShapefileReader = Shapefile.OpenRead(Path)
                For Each field As Dbf.Fields.DbfField In reader.Fields
                    table.Columns.Add(field.Name, GetType(Object))
                Next
                While reader.Read()
                    Dim row As DataRow = table.Rows.Add(reader.Fields.GetValues())
                    Features.Add(New NGisFeature(reader.Geometry, row))
                End While
            End Using
        End Sub
    End Class

    ''' <summary>Colours the features of a shapefile by the value of a column: the n-th value in sorted order takes the n-th colour.</summary>
    Public Class NMapFillRuleValue
        Friend ReadOnly Shapefile As NEsriShapefile
        Private ReadOnly m_Column As String
        Private ReadOnly m_Colors As Color()

        Public Sub New(ByVal shapefile As NEsriShapefile, ByVal column As String, ByVal colors As Color())
            Me.Shapefile = shapefile
            m_Column = column
            m_Colors = colors
        End Sub

        Friend Function GetColor(ByVal feature As NGisFeature) As Color
            Dim values As New List(Of Object)
            For Each other As NGisFeature In Shapefile.Features
                If Not values.Contains(other.Attributes(m_Column)) Then values.Add(other.Attributes(m_Column))
            Next
            values.Sort()
            Return m_Colors(values.IndexOf(feature.Attributes(m_Column)) Mod m_Colors.Length)
        End Function
    End Class

    Public MustInherit Class NFeatureCreatedCallback
        Public Overridable Function OnPolygonCreated(ByVal element As NDiagramElement, ByVal feature As NGisFeature) As Boolean
            Return True
        End Function

        Public Overridable Function OnMultiPolygonCreated(ByVal element As NDiagramElement, ByVal feature As NGisFeature) As Boolean
            Return True
        End Function

        Public Overridable Function OnPointCreated(ByVal element As NDiagramElement, ByVal feature As NGisFeature) As Boolean
            Return True
        End Function
    End Class

    Public Class NShapeImporter
        Public Property FeatureCreatedCallback As NFeatureCreatedCallback
    End Class

    Public Class NEsriMap
        Private ReadOnly m_Files As New List(Of NEsriShapefile)
        Public Property MapBounds As NRectangleF
        Public ReadOnly FillRules As New List(Of NMapFillRuleValue)
        Public ReadOnly ShapeImporter As New NShapeImporter()

        Public Function Add(ByVal path As String) As NEsriShapefile
            Dim file As New NEsriShapefile(path)
            m_Files.Add(file)
            Return file
        End Function

        Public Sub Read()
            For Each file As NEsriShapefile In m_Files
                file.Read()
            Next
        End Sub

        ''' <summary>
        ''' Maps MapBounds onto the bounds (north up) and adds one layer per shapefile to the document,
        ''' keeping each element for which the feature created callback returns True.
        ''' </summary>
        Public Sub Import(ByVal document As NDrawingDocument, ByVal bounds As NRectangleF)
            Dim callback As NFeatureCreatedCallback = ShapeImporter.FeatureCreatedCallback
            For Each file As NEsriShapefile In m_Files
                Dim layer As New NLayer()
                layer.Name = IO.Path.GetFileNameWithoutExtension(file.Path)
                layer.EnableShowInZoomRange = file.EnableShowInZoomRange
                layer.MinShowZoomFactor = file.MinShowZoomFactor
                For Each feature As NGisFeature In file.Features
                    Dim element As NDiagramElement
                    Dim parts As Integer = feature.Geometry.NumGeometries
                    If TypeOf feature.Geometry Is Point Then
                        Dim point As New NPointElement()
                        point.Location = ToDocument(feature.Geometry.Coordinate, bounds)
                        element = point
                    Else
                        Dim shape As NShape = If(parts = 1 AndAlso feature.Geometry.Dimension = Dimension.Surface, New NPolygonPath(), New NShape())
                        shape.Closed = feature.Geometry.Dimension = Dimension.Surface
                        For i As Integer = 0 To parts - 1
                            Dim part As Geometry = feature.Geometry.GetGeometryN(i)
                            Dim polygon As Polygon = TryCast(part, Polygon)
                            Dim lines As LineString() = If(polygon Is Nothing, {CType(part, LineString)}, {polygon.Shell}.Concat(polygon.Holes).ToArray())
                            For Each line As LineString In lines
                                shape.Figures.Add(line.Coordinates.Select(Function(c) ToDocument(c, bounds)).ToArray())
                            Next
                        Next
                        element = shape
                    End If
                    If file.NameColumn IsNot Nothing Then element.Name = feature.Attributes(file.NameColumn).ToString()
                    For Each rule As NMapFillRuleValue In FillRules
                        If rule.Shapefile Is file Then element.Style.FillStyle = New NColorFillStyle(rule.GetColor(feature))
                    Next
                    Dim keep As Boolean = True
                    If callback IsNot Nothing Then
                        If TypeOf element Is NPointElement Then
                            keep = callback.OnPointCreated(element, feature)
                        ElseIf TypeOf element Is NPolygonPath Then
                            keep = callback.OnPolygonCreated(element, feature)
                        ElseIf CType(element, NShape).Closed Then
                            keep = callback.OnMultiPolygonCreated(element, feature)
                        End If
                    End If
                    If keep Then layer.Children.AddChild(element)
                Next
                document.Layers.AddChild(layer)
            Next
        End Sub

        Private Function ToDocument(ByVal c As Coordinate, ByVal bounds As NRectangleF) As PointF
            Return New PointF(CSng(bounds.X + (c.X - MapBounds.X) * bounds.Width / MapBounds.Width), _
                CSng(bounds.Y + (MapBounds.Y + MapBounds.Height - c.Y) * bounds.Height / MapBounds.Height))
        End Function
    End Class

End Namespace
