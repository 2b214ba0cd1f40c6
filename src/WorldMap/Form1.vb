Imports Nevron.Diagram.WinForm
Imports Nevron.Diagram
Imports Nevron.GraphicsCore
Imports System.IO
Imports System.Drawing.Drawing2D
Imports Nevron.Diagram.Maps
Imports Nevron.UI.WinForm.Controls

Namespace WorldMap
Partial Public Class Form1

    ''' <summary>
    ''' The bounds cover all longitudes and latitudes, so the whole globe is mapped onto the
    ''' document bounds.
    ''' </summary>
    Private Shared ReadOnly WORLD_BOUNDS As NRectangleF = NRectangleF.FromLTRB(-180, -90, 180, 90)
    Private Shared ReadOnly COLORS As Color() = New Color() {Color.Tomato, Color.PaleGreen, _
        Color.Gold, Color.PaleGoldenrod, Color.Tan, Color.Khaki, Color.OldLace, Color.Orange}

    Public worldmap1 As NDrawingDocument

    ''' <summary>
    ''' Style sheets and the "Star" point shape are created before Import, because the imported
    ''' elements refer to them by name.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        worldmap1 = New NDrawingDocument()

        'remove all layers
        worldmap1.Layers.RemoveAllChildren()

        worldmap1.Style.StrokeStyle = New NStrokeStyle(1, Color.FromArgb(68, 90, 108))

        'disabled routing and bridging, it's not needed for this sample
        worldmap1.RoutingManager.Enabled = False
        worldmap1.BridgeManager.Enabled = False

        'set the document bounds
        worldmap1.Bounds = New NRectangleF(0, 0, 10000, 10000)

        'set the document background style
        worldmap1.BackgroundStyle.FillStyle = New NColorFillStyle(Color.LightBlue)

        Dim eventSinkService As Nevron.Diagram.NDiagramEventSinkService = CType(worldmap1.EventSinkService, NDiagramEventSinkService)
        AddHandler eventSinkService.NodeMouseUp, New NodeMouseEventHandler(AddressOf EventSinkService_NodeMouseUp)
        AddHandler eventSinkService.NodeClick, New NodeViewEventHandler(AddressOf CountryClick)

        'create two style sheets
        CreateStyleSheets()

        'create a custom path shape
        CreateStarPointShape()

        'setup the drawing view
        With NDrawingView1
            .Grid.Visible = False

            'do not show ports and arrowheads to make the visualization look nicer
            .GlobalVisibility.ShowPorts = False
            .GlobalVisibility.ShowArrowheads = False

            'hide the rulers
            .VerticalRuler.Visible = False
            .HorizontalRuler.Visible = False
        End With

        'create a map
        m_Map = New NEsriMap()

        '==========world countries==========
        'create a gis layer with world countries
        Dim countriesFile As NEsriShapefile = m_Map.Add(Application.StartupPath & COUNTRIES)

        'set the name column
        countriesFile.NameColumn = "CNTRY_NAME"
        countriesFile.TextColumn = "CNTRY_NAME"

        'show texts only when the zoom factor is 0.5
        countriesFile.MinTextShowZoomFactor = 0.5

        '==========cities==========
        'create a gis layer with cities
        Dim citiesFile As NEsriShapefile = m_Map.Add(Application.StartupPath & CITIES)

        'set the name column
        citiesFile.NameColumn = "NAME"
        citiesFile.TextColumn = "NAME"

        'show points only when the zoom factor is bigger than 1
        citiesFile.EnableShowInZoomRange = True
        citiesFile.MinShowZoomFactor = 1

        '==========rivers and seas==========
        'create a gis layer with rivers and seas
        Dim riversFile As NEsriShapefile = m_Map.Add(Application.StartupPath & RIVERS)

        'set the name column
        riversFile.NameColumn = "NAME"
        riversFile.TextColumn = "NAME"

        'show points only when the zoom factor is bigger than 1
        riversFile.EnableShowInZoomRange = True
        riversFile.MinShowZoomFactor = 1

        'read the maps
        m_Map.Read()

        'set the map bounds and color rules
        m_Map.MapBounds = WORLD_BOUNDS
        ' Countries are coloured from COLORS according to their COLOR_MAP attribute.
        m_Map.FillRules.Add( _
            New NMapFillRuleValue(countriesFile, _
            "COLOR_MAP", COLORS))


        Dim callback As New NFeatureCallback()
        ' The callback is set before Import, which creates the shapes it adjusts.
        m_Map.ShapeImporter.FeatureCreatedCallback = callback

        'import the map to the document
        m_Map.Import(worldmap1, worldmap1.Bounds)

        'set the document to the view and zoom out
        NDrawingView1.Document = worldmap1
        ' The view starts at 0.05, below the zoom factor of 1 that cities and rivers need. They
        ' appear only after zooming in.
        NDrawingView1.Zoom(0.05)

        'get the country layer
        m_Countries = CType(worldmap1.Layers.GetChildByName("countries"), NLayer)

    End Sub

    Private Sub NDrawingView1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NDrawingView1.MouseMove

    End Sub

    Private Sub NDrawingView1_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles NDrawingView1.MouseWheel
        ' With implicit conversion, the floating division rounds to even: a delta of 120 gives 1,
        ' 60 gives 0.5 and rounds to 0, and 180 gives 1.5 and rounds to 2.
        Dim delta As Integer = e.Delta / 120
        ' Wheel movements under half a notch round to zero and are ignored.
        If delta = 0 Then
            Return
        End If
        Dim currentScale As Single = (NDrawingView1.ScaleX + NDrawingView1.ScaleY) / 2
        ' Each notch changes the scale by a tenth of itself, so zooming is proportional: at 0.5,
        ' one notch up gives 0.55 and one notch down gives 0.45.
        Dim scaleDelta As Single = delta * (currentScale / 10)
        ' Keep the step in at least 0.01 so it does not stall at small scales. At the starting scale
        ' of 0.05 a notch would be 0.005, so it is raised to 0.01 and the scale becomes 0.06. Steps out
        ' are not raised, so notch by notch the scale shrinks by a tenth and stays above zero.
        If (scaleDelta > 0 AndAlso Math.Abs(scaleDelta) < 0.01) Then
            scaleDelta = Math.Sign(scaleDelta) * 0.01
        End If
        NDrawingView1.Zoom(currentScale + scaleDelta)
    End Sub

    '// Creates style sheets with solid fill styles
    Protected Sub CreateStyleSheets()
        '// Array of colors from which we will build style sheets
        Dim styleColors As Color() = {Color.Tomato, Color.PaleGreen, Color.Gold, _
            Color.PaleGoldenrod, Color.Tan, Color.Khaki, _
            Color.OldLace, Color.Orange}

        '// For each color, create a style sheet with the given color as a solid fill style
        For Each fillColor As Color In styleColors
            '// Create the style sheet
            Dim styleSheet As NStyleSheet = New NStyleSheet()
            ' Each sheet is named by its colour, for example "Tomato".
            styleSheet.Name = fillColor.Name

            '// Setup its color
            styleSheet.Style.FillStyle = New NColorFillStyle(fillColor)

            '// Add it to the document style sheet collection
            worldmap1.StyleSheets.AddChild(styleSheet)
        Next fillColor

        '// Another style sheet with gradient fill
        Dim gradientStyleSheet As NStyleSheet = New NStyleSheet()
        gradientStyleSheet.Name = "Zoomed City"
        gradientStyleSheet.Style.FillStyle = New NGradientFillStyle(GradientStyle.Horizontal, GradientVariant.Variant3, Color.Blue, Color.Red)
        worldmap1.StyleSheets.AddChild(gradientStyleSheet)

    End Sub

    '// Creates a star point shape and adds it to the document point shape stencil
    Protected Sub CreateStarPointShape()
        '// Get the star shape path
        Dim starRect As NRectangleF = New NRectangleF(-1, -1, 2, 2)
        Dim starPath As GraphicsPath = New GraphicsPath()
        ' Five points on a 2×2 rectangle give an outer radius of 1. A start angle of -π/2 puts the
        ' first point at the top, since y grows downward. The inner radius is 0.5.
        CreateNGramPath(starPath, starRect, 5, -Convert.ToSingle(Math.PI) / 2, 0.5)

        '//Create a custom path shape element
        Dim starShape As NCustomPath = New NCustomPath(starPath, PathType.Closed)
        ' This name must match the CustomShapeName set in OnPointCreated.
        starShape.Name = "Star"

        '// Add it to the document point shape stencil
        worldmap1.PointShapeStencil.AddChild(starShape)

    End Sub

    '// Creates a star path in the specified rectangle
    Protected Sub CreateNGramPath(ByVal path As GraphicsPath, ByVal rect As NRectangleF, ByVal edgeCount As Integer, ByVal startAngle As Single, ByVal innerRadius As Single)
        '// Get the center arguments
        Dim radiusX As Single = rect.Width / 2
        Dim radiusY As Single = rect.Height / 2
        Dim centerX As Single = rect.X + radiusX
        Dim centerY As Single = rect.Y + radiusY

        '// The angle
        Dim angle1 As Single = CSng(2 * Math.PI / edgeCount)
        Dim angle2 As Single = CSng(Math.PI / edgeCount)

        '// Generate the outer points
        Dim outerPoints As PointF() = New PointF(edgeCount - 1) {}
        Dim innerPoints As PointF() = New PointF(edgeCount - 1) {}
        For i As Integer = 0 To edgeCount - 1
            Dim angle As Single = startAngle + i * angle1

            '// Outer point
            outerPoints(i).X = CSng(Math.Round(centerX + Math.Cos(angle) * radiusX, 1))
            outerPoints(i).Y = CSng(Math.Round(centerY + Math.Sin(angle) * radiusY, 1))

            '// Inner point
            angle += angle2
            ' innerRadius is an absolute length, not a fraction of the rectangle, and it is the
            ' same on both axes.
            innerPoints(i).X = CSng(Math.Round(centerX + Math.Cos(angle) * innerRadius, 1))
            innerPoints(i).Y = CSng(Math.Round(centerY + Math.Sin(angle) * innerRadius, 1))
        Next i

        '// Draw lines
        For i As Integer = 0 To edgeCount - 2
            path.AddLine(outerPoints(i), innerPoints(i))
            path.AddLine(innerPoints(i), outerPoints(i + 1))
        Next i

        path.AddLine(outerPoints(edgeCount - 1), innerPoints(edgeCount - 1))

        path.CloseAllFigures()

    End Sub

    Private Sub EventSinkService_NodeMouseUp(ByVal args As NNodeMouseEventArgs)
        If args.Button = Windows.Forms.MouseButtons.Left Then
            If TypeOf args.Node Is NShape AndAlso System.Diagnostics.Debugger.IsAttached Then
                System.Diagnostics.Debugger.Break()
            End If

            MessageBox.Show("Node: " & args.Node.ToString())
            args.Handled = True

        End If

    End Sub


    Private Sub NButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NButton1.Click
        Dim enumerator As Nevron.Dom.NNodeTreeEnumerator

        Dim shape As NShape = Nothing
        Dim shapeName As String = "abc"
        enumerator = New Nevron.Dom.NNodeTreeEnumerator(NDrawingView1, _
         Filters.NFilters.TypeNShape, -1, Nevron.Dom.TreeTraversalOrder.BreadthFirst)

        While enumerator.MoveNext

            shape = enumerator.Current
            If shape.Name = shapeName Then
                Exit Sub

            End If


        End While

    End Sub

#Region "Mouse Clicks"
    Private Sub CountryClick(ByVal args As NNodeViewEventArgs)
        Dim countryShape As Nevron.Diagram.NShape = TryCast(args.Node, NShape)
        TextBox1.Text = countryShape.Name

        MessageBox.Show("Node: " & args.Node.ToString())
    End Sub
#End Region

#Region "NFeatureCallback"
    ''' <summary>
    ''' Adjusts diagram elements as the shape importer creates them from GIS features.
    ''' </summary>
    Private Class NFeatureCallback
        Inherits NFeatureCreatedCallback

        Private shape As NShape

        Private Shared ReadOnly COLORS As String() = New String() {"Tomato", "PaleGreen", _
            "Gold", "PaleGoldenrod", "Tan", "Khaki", "OldLace", "Orange"}
        ''' <summary>
        ''' Each row holds a lower population bound and a size multiplier. Rows must stay in
        ''' ascending order of bound for the search below.
        ''' </summary>
        Private Shared ReadOnly POP As Single(,) = {{1000000, 1.3F}, {2000000, 1.6F}, {5000000, 2.0F}, {10000000, 2.5F}, {20000000, 3.0F}}

#Region "Overrides"
        ''' <summary>
        ''' Gives each country shape a hover text with its area, population and density, and names
        ''' the shape after the country.
        ''' </summary>
        Public Overrides Function OnPolygonCreated(ByVal element As NDiagramElement, ByVal feature As NGisFeature) As Boolean

            shape = TryCast(element, NShape)
            If shape Is Nothing Then
                ' Elements that are not shapes are passed through unchanged.
                Return True
            End If

            AddHandler CType(Form1.worldmap1.EventSinkService, NDiagramEventSinkService).NodeClick, New NodeViewEventHandler(AddressOf CountryClick)

            'Get the name and population attributes of the country
            Dim country As String = feature.Attributes("CNTRY_NAME").ToString()
            ' These parses throw if an attribute is missing or not numeric. A zero SQKM gives an
            ' infinite density instead of an error.
            Dim size As Single = Single.Parse(feature.Attributes("SQKM").ToString())
            Dim population As Integer = Integer.Parse(feature.Attributes("POP_CNTRY").ToString())
            Dim interactivity As NInteractivityStyle = New _
                NInteractivityStyle(String.Format("{1}{0}======================{0}" & _
                    "Land Area: {2:N} km2{0}Population: {3:N0} people{0}Pop. Density: {4:N} people/km2", _
                    Environment.NewLine, country, size, population, population / size))

            '// Setup its interactivity style
            shape.Style.InteractivityStyle = interactivity

            '// Use the country name as a name for the shape
            shape.Name = country
            '// Use the name attribute as tag
            shape.Tag = country

            Return True
        End Function
        Private Sub CountryClick(ByVal args As NNodeViewEventArgs)
            Dim countryShape As Nevron.Diagram.NShape = TryCast(args.Node, NShape)
            Form1.TextBox1.Text = countryShape.Name
        End Sub
        Private Sub OnNode1PropertyChanged(ByVal args As NNodeMouseEventArgs)
            Dim countryShape As Nevron.Diagram.NShape = TryCast(args.Node, NShape)
            Form1.TextBox1.Text = countryShape.Name

        End Sub
        Public Overrides Function OnMultiPolygonCreated(ByVal element As NDiagramElement, ByVal feature As NGisFeature) As Boolean
            ' Countries made of several polygons get the same treatment as single ones.
            Return OnPolygonCreated(element, feature)
        End Function

        ''' <summary>
        ''' Marks capitals with the "Star" shape and scales each city point by its population.
        ''' </summary>
        Public Overrides Function OnPointCreated(ByVal element As NDiagramElement, ByVal feature As NGisFeature) As Boolean
            'Capitals by Star
            Dim pointElement As NPointElement = CType(element, NPointElement)

            'Capital Star Points
            If feature.Attributes("CAPITAL").Equals("Y") Then
                pointElement.Shape = PointShape.CustomPoint
                pointElement.CustomShapeName = "Star"
                ' Capitals are enlarged before the population factor is applied, so the two
                ' multiply. A capital of 12,000,000 ends at 1.2 × 2.5 = 3.0 times its size.
                pointElement.Size = New NSizeF(1.2F * pointElement.Size.Width, 1.2F * pointElement.Size.Height)
            End If

            'get the population attribute of the city
            Dim population As Single = Single.Parse(feature.Attributes("POPULATION").ToString())


            'iterate the array that contains the limits for the ranges and find what range the population belongs to
            Dim rangeSize As Integer = POP.GetLength(0)
            Dim i As Integer = 0
            ' Stop at the first bound above the population. Stepping back then selects the last
            ' bound not above it. For 3,000,000 the search stops at row 2 and uses row 1 (1.6).
            ' For 25,000,000 it runs off the end and uses row 4 (3.0).
            While i < rangeSize
                If population < POP(i, 0) Then
                    Exit While
                End If
                i += 1
            End While
            i -= 1

            'increase the size depending on the city population
            If i >= 0 Then
                pointElement.Size = New NSizeF(POP(i, 1) * pointElement.Size.Width, POP(i, 1) * pointElement.Size.Height)
            End If

            Return True
        End Function
#End Region
    End Class
#End Region

    Private m_Map As NEsriMap
    ''' <summary>
    ''' Application.StartupPath has no trailing separator, so each path starts with a backslash. The
    ''' paths climb two folders above the startup folder.
    ''' </summary>
    Private COUNTRIES As String = "\..\..\Maps\GISData\countries.shp"
    Private CITIES As String = "\..\..\Maps\GISData\cities.shp"
    Private RIVERS As String = "\..\..\Maps\GISData\rivers.shp"

    Private m_DataGrouping As DataGrouping

    Private m_Countries As NLayer



End Class
End Namespace
