/*
 * Uses the Mercator formula for the forward direction; PixelToGeo inverts it with its own vertical
 * offset.
 */
using System;
using System.Windows;

namespace WorldMap
{
    /// <summary>
    /// Provides methods for converting points between latitude, longitude and X,Y
    /// in the projection used by the world map image.
    /// </summary>
    public static class MapProjection
    {
        public static Point PointFromCoords(Size mapSize, double lat, double lng)
        {
            // Longitude -180 gives x 0 and longitude 0 gives half the width; 180 wraps back to 0
            // through the modulo.
            double x = mapSize.Width * (180 + lng) / 360.0 % mapSize.Width;
            lat = lat * Math.PI / 180;
            double y = Math.Log(Math.Tan((lat / 2) + (Math.PI / 4)));
            // The equator sits at half the height; latitude ±90 makes the logarithm unbounded.
            y = (mapSize.Height / 2) - (mapSize.Width * y / (2 * Math.PI));

            return new Point(x, y);
        }

        public static Point PixelToGeo(double mapWidth, Point point)
        {
            double x = point.X;
            double yOffset = mapWidth * 0.04;
            // The inverse places the equator at half the width rather than half the height, and it
            // returns longitude as X and latitude as Y.
            double y = point.Y + yOffset;

            double lngRange = 360;
            double multiplier = mapWidth / (2 * Math.PI);
            double height = (mapWidth * 0.5 - y) / multiplier;

            double lng = (x / mapWidth) * lngRange - (lngRange / 2);
            double lat = (180.0 / Math.PI) * ((2 * Math.Atan(Math.Exp(height))) - (Math.PI / 2));

            return new Point(lng, lat);
        }
    }
}
