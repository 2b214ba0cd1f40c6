/*
 * Turns GeoJSON border text into WPF polygons for the map. GetBorderPolygons chooses a Polygon or
 * MultiPolygon parse and passes each ring set to LineStringsToPolygon. LineStringsToPolygon
 * projects every position through MapProjection and styles the shape from the shared
 * MapControl.Current. One instance lives in Current, created once by the static constructor;
 * DisposeInstance clears it.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Media;
using System.Windows.Shapes;
using GeoJSON.Net.Geometry;
using Newtonsoft.Json;

namespace WorldMap
{
    public class BorderFunctions : IDisposable
    {
        public static BorderFunctions Current { get; private set; }
        static BorderFunctions()
        {
            Current = new BorderFunctions();
        }

        public void Dispose()
        {
        }

        /// <summary>
        /// After this runs, Current is null for the rest of the process, because a static
        /// constructor never runs a second time.
        /// </summary>
        public static void DisposeInstance()
        {
            if (Current != null)
            {
                Current.Dispose();
                Current = null;
            }
        }

        /// <summary>
        /// Returns null for null or empty input, otherwise a list that may be empty; a MultiPolygon
        /// yields one WPF polygon per member polygon.
        /// </summary>
        public List<System.Windows.Shapes.Polygon> GetBorderPolygons(string borderString)
        {
            List<System.Windows.Shapes.Polygon> polygons = new List<System.Windows.Shapes.Polygon>();
            if (String.IsNullOrEmpty(borderString))
            {
                return null;
            }
            // The geometry type is chosen by a substring test on the raw text, so any string
            // containing MultiPolygon takes this path.
            if (borderString.Contains("MultiPolygon"))
            {
                foreach (GeoJSON.Net.Geometry.Polygon pol in JsonConvert.DeserializeObject<GeoJSON.Net.Geometry.MultiPolygon>(borderString).Coordinates)
                {
                    IReadOnlyCollection<LineString> lineStrings = pol.Coordinates;
                    if (lineStrings != null)
                    {
                        System.Windows.Shapes.Polygon polygon = LineStringsToPolygon(lineStrings);
                        if (polygon != null)
                        {
                            polygons.Add(polygon);
                        }
                    }
                }
            }
            else
            {
                IReadOnlyCollection<LineString> edgeList = JsonConvert.DeserializeObject<GeoJSON.Net.Geometry.Polygon>(borderString).Coordinates;

                if (edgeList != null)
                {
                    System.Windows.Shapes.Polygon polygon = LineStringsToPolygon(edgeList);
                    if (polygon != null)
                    {
                        polygons.Add(polygon);
                    }
                }
            }
            return polygons;
        }

        private System.Windows.Shapes.Polygon LineStringsToPolygon(IReadOnlyCollection<LineString> lineStrings)
        {
            if (lineStrings == null)
            {
                return null;
            }
            double yOffset = MapControl.Current.yOffsetMultiplier * MapControl.Current.MapSize.Width + 0.5;
            System.Windows.Shapes.Polygon polygon = new System.Windows.Shapes.Polygon();
            polygon.Fill = MapControl.Current.borderBrush;
            polygon.IsHitTestVisible = false;

            TranslateTransform tt = new TranslateTransform();
            polygon.RenderTransform = tt;
            tt.Y = yOffset;

            // Every ring of the polygon, outer and inner alike, is appended in order to this one
            // point collection.
            PointCollection points = new PointCollection();
            foreach (LineString lineString in lineStrings)
            {
                foreach (IPosition pos in new List<IPosition>(lineString.Coordinates))
                {
                    Position position = (Position)pos;
                    // Longitude is capped at 179.9 because PointFromCoords wraps x with a modulo:
                    // 180 would give width * 360 / 360 % width = 0 and jump to the left edge.
                    points.Add(MapProjection.PointFromCoords(MapControl.Current.MapSize, position.Latitude, position.Longitude > 179.9 ? 179.9 : position.Longitude));
                }
            }
            polygon.Points = points;
            return polygon;
        }
    }
}
