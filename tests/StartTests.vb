''' <summary>
''' Checks what Form1's Load leaves on the shared fixture form. This covers the three imported
''' layers and their element counts, the country fill colours, the style sheets and the star
''' stencil. It also covers the view's document and zoom, the country tooltips and the sizes and
''' shapes of the city points. Each test only reads the form.
''' </summary>
<Collection("Map")>
Public Class StartTests
    Private ReadOnly Map As MapFixture

    Public Sub New(ByVal map As MapFixture)
        Me.Map = map
    End Sub

    ''' <summary>
    ''' A country with no fill style makes the cast give Nothing, so reading Color throws instead of
    ''' failing an assertion.
    ''' </summary>
    Private Function FillColor(ByVal country As String) As Color
        Dim element As NDiagramElement = Map.Layer("countries").Children.GetChildByName(country)
        Return CType(element.Style.FillStyle, Nevron.GraphicsCore.NColorFillStyle).Color
    End Function

    <Fact>
    Public Sub LoadImportsTheShapefilesColouredAndZoomedOut()
        ' The layers come in the order the shapefiles were added, each named after its file
        ' without the extension.
        Assert.Equal({"countries", "cities", "rivers"}, Map.Form.worldmap1.Layers.Select(Function(l) l.Name))
        Assert.Equal(10, Map.Layer("countries").Children.Count)
        Assert.Equal(14, Map.Layer("cities").Children.Count)
        Assert.Equal(3, Map.Layer("rivers").Children.Count)
        ' COLOR_MAP 1 is Canada's and Egypt's, 2 the United States', 8 Russia's.
        Assert.Equal(Color.Tomato, FillColor("Canada"))
        Assert.Equal(Color.Tomato, FillColor("Egypt"))
        Assert.Equal(Color.PaleGreen, FillColor("United States"))
        Assert.Equal(Color.Orange, FillColor("Russia"))
        Assert.Equal(9, Map.Form.worldmap1.StyleSheets.Count)
        Assert.NotNull(Map.Form.worldmap1.StyleSheets.GetChildByName("Zoomed City"))
        Assert.IsType(Of NCustomPath)(Map.Form.worldmap1.PointShapeStencil.GetChildByName("Star"))
        Assert.Same(Map.Form.worldmap1, Map.Form.NDrawingView1.Document)
        ' Load leaves the view zoomed out to 0.05.
        Assert.Equal(0.05F, Map.Form.NDrawingView1.ScaleX)
    End Sub

    <Fact>
    Public Sub CountriesCarryTheirNameAndHoverText()
        Dim nl As String = Environment.NewLine
        Dim brazil As NShape = CType(Map.Layer("countries").Children.GetChildByName("Brazil"), NShape)
        ' The import puts the country's name in Tag as well as in Name.
        Assert.Equal("Brazil", brazil.Tag)
        Assert.Equal("Brazil" & nl & "======================" & nl & "Land Area: 8,515,770.00 km2" & nl & _
            "Population: 203,062,512 people" & nl & "Pop. Density: 23.85 people/km2", brazil.Style.InteractivityStyle.Tooltip)
        ' The United States are two polygons: the contiguous states and Alaska.
        Dim usa As NShape = CType(Map.Layer("countries").Children.GetChildByName("United States"), NShape)
        ' The importer makes an NPolygonPath only for a single surface part. Two polygons give a
        ' plain NShape, which is still closed and therefore filled.
        Assert.IsNotType(Of NPolygonPath)(usa)
        Assert.StartsWith("United States" & nl & "=====", usa.Style.InteractivityStyle.Tooltip)
        Assert.EndsWith("Pop. Density: 33.71 people/km2", usa.Style.InteractivityStyle.Tooltip)
    End Sub

    <Fact>
    Public Sub CitiesAreScaledByPopulationAndCapitalsAreStars()
        Dim size As Single = New NPointElement().Size.Width
        Dim cities As NNodeCollection = Map.Layer("cities").Children
        ' Moscow, a capital of 13,010,112: 1.2 times the 2.5 of the 10,000,000 band.
        Dim moscow As NPointElement = CType(cities.GetChildByName("Moscow"), NPointElement)
        Assert.Equal(PointShape.CustomPoint, moscow.Shape)
        Assert.Equal("Star", moscow.CustomShapeName)
        ' 3.0 is 1.2 × 2.5, so with the default width of 10 Moscow's width is 30, compared to
        ' three decimals.
        Assert.Equal(3.0F * size, moscow.Size.Width, 3)
        ' Vancouver, 662,248, is below the first bound; Shanghai, 24,870,895, above the last.
        Dim vancouver As NPointElement = CType(cities.GetChildByName("Vancouver"), NPointElement)
        Assert.Equal(PointShape.Circle, vancouver.Shape)
        ' A population below the first bound keeps the default size. Shanghai, above the last
        ' bound, still gets the same 3.0 factor as Moscow.
        Assert.Equal(size, vancouver.Size.Height)
        Assert.Equal(3.0F * size, CType(cities.GetChildByName("Shanghai"), NPointElement).Size.Height, 3)
    End Sub
End Class
