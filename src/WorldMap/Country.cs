/*
 * Plain data holders: a dated map entry, a country code with its border text, and a city label's
 * rectangle.
 */
using System.Windows;

namespace WorldMap
{
    public class MapDay
    {
        public int month;
        public int day;
        public string map;
    }

    public class Country
    {
        public string iso { get; set; }
        public string border { get; set; }
    }

	public class CityLabelInfo
	{
		public string city { get; set; }
        public Rect rect { get; set; }
    }
}
