/*
 * Holds helpers used across the map: coordinate text, XML list loading, sun position, city lookup,
 * image decoding, fade animation and text measuring. The methods do not depend on each other,
 * except that ZenithCoordinates calls SolarDeclination. The solar math reads refDate from
 * MapControl.Current, so that control must exist first. As in BorderFunctions, one instance lives
 * in Current, and DisposeInstance clears it for good.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Windows;
using System.Windows.Documents;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Serialization;
using System.Windows.Media.Animation;

namespace WorldMap
{
    public class Functions
    {
        public static Functions Current { get; private set; }
        static Functions()
        {
            Current = new Functions();
        }

        public void Dispose()
        {

        }

        public static void DisposeInstance()
        {
            if (Current != null)
            {
                Current.Dispose();
                Current = null;
            }
        }

        /// <summary>
        /// Each sign becomes a hemisphere letter placed after the absolute value, so (-33.9, 18.4)
        /// gives 33.9° S / 18.4° E; zero counts as north and east.
        /// </summary>
        public string LatLongString(decimal lat, decimal lon)
        {
            string latString = Math.Abs(lat) + (lat < 0 ? "° S" : "° N");
            string lonString = Math.Abs(lon) + (lon < 0 ? "° W" : "° E");
            return latString + " / " + lonString;
        }

        public List<MapDay> LoadShadowListFromXML(XDocument daysList)
        {
            if (daysList == null)
            {
                return null;
            }
            return DeserializeList<MapDay>(daysList);
        }

        List<Country> LoadBorderListFromXML(XDocument bordersList)
        {
            if (bordersList == null)
            {
                return null;
            }
            return DeserializeList<Country>(bordersList);
        }

        /// <summary>
        /// Any failure, including a serializer that could not be built, is swallowed and yields
        /// null, so callers cannot tell bad XML from missing input.
        /// </summary>
        public List<T> DeserializeList<T>(XDocument doc)
        {
            if (doc == null)
            {
                return null;
            }
            XmlSerializer ser = null;
            try
            {
                ser = new XmlSerializer(typeof(List<T>));
            }
            catch
            {
            }
            List<T> ret = null;
            using (XmlReader reader = doc.CreateReader())
            {
                try
                {
                    ret = (List<T>)ser.Deserialize(reader);
                }
                catch
                { }
            }
            return ret;
        }

        internal Point ZenithCoordinates(DateTime date)
        {
            // Seconds are ignored; 18:30 gives 18.5 hours.
            double fractionOfDay = date.Hour + date.Minute / 60.0;
            double solarDeclination = SolarDeclination(date);

            // Maps the hour to an angle in radians: 12:00 gives 0, 00:00 gives π, and 18:30 gives
            // π - 2π·18.5/24 ≈ -1.70, which becomes about -97.5°.
            double theta = Math.PI - (2 * (Math.PI) * fractionOfDay / 24);
            // X holds the declination in degrees, and Y holds the hour angle in degrees.
            Point point = new Point((solarDeclination * 180) / Math.PI, (theta * 180) / Math.PI);

            return point;
        }

        internal double SolarDeclination(DateTime date)
        {
            TimeSpan timeSpan = new TimeSpan(date.Ticks - MapControl.Current.refDate.Ticks);
            // Counts days from refDate, shifted back by 30 with 1 added, and turns them into a
            // yearly angle of 2π(day - 1)/365; the series then returns the declination in radians.
            double day = 1.0 + timeSpan.TotalDays - 30.0;
            double dayAngle = (2 * Math.PI * (day - 1)) / 365;
            return 0.006981 - 0.399912 * Math.Cos(dayAngle) + 0.070257 * Math.Sin(dayAngle) - 0.006758 * Math.Cos(2 * dayAngle) + 0.000907 * Math.Sin(2 * dayAngle) - 0.002697 * Math.Cos(3 * dayAngle) + 0.00148 * Math.Sin(3 * dayAngle);
        }

        internal CityInfo CityFromId(List<CityInfo> cities, int id)
        {
            if (cities == null)
            {
                return null;
            }
            // A linear search that returns the first match, so when ids are duplicated the later
            // entries are never returned.
            foreach (CityInfo info in cities)
            {
                if (info.id == id)
                {
                    return info;
                }
            }
            return null;
        }

        internal BitmapImage ImageFromBuffer(Byte[] bytes)
        {
            if (bytes == null)
            {
                return null;
            }
            MemoryStream stream = new MemoryStream(bytes);
            BitmapImage image = new BitmapImage();
            image.BeginInit();
            image.StreamSource = stream;
            image.EndInit();
            return image;
        }

        internal BitmapSource Base64ToImage(string base64)
        {
            if (String.IsNullOrEmpty(base64))
            {
                return null;
            }
            using (MemoryStream ms = new MemoryStream(Convert.FromBase64String(base64)))
            {
                // OnLoad reads the whole image at creation, so the stream can be disposed when the
                // using block ends; invalid base64 throws from FromBase64String.
                return BitmapFrame.Create(ms, BitmapCreateOptions.None, BitmapCacheOption.OnLoad);
            }
        }

        internal void FadeInDelayed(DependencyObject obj, bool fadeOut = false)
        {
            if (obj == null)
            {
                return;
            }
            DoubleAnimation animation = new DoubleAnimation();
            // No From value is set, so the fade starts at the current opacity; it waits 150 ms,
            // then runs for 500 ms.
            animation.To = fadeOut ? 0 : 1;
            animation.Duration = new Duration(TimeSpan.FromMilliseconds(500));
            animation.BeginTime = TimeSpan.FromMilliseconds(150);

            Storyboard storyboard = new Storyboard();
            storyboard.Children.Add(animation);
            Storyboard.SetTarget(animation, obj);
            Storyboard.SetTargetProperty(animation, new PropertyPath(UIElement.OpacityProperty));
            storyboard.Begin();
        }

        internal Size MeasureString(string candidate, Paragraph para)
        {
            // Only the paragraph's font settings matter here; the brush does not affect size, and
            // Width excludes trailing spaces.
            var formattedText = new FormattedText(
                candidate,
                CultureInfo.CurrentUICulture,
                FlowDirection.LeftToRight,
                new Typeface(para.FontFamily, para.FontStyle, para.FontWeight, para.FontStretch),
                para.FontSize,
                Brushes.Black);

            return new System.Windows.Size(formattedText.Width, formattedText.Height);
        }
    }
}
