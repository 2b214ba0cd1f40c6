/*
 * Code-behind for a control that shows one flag image; setting Image to null hides it, and any
 * other value shows it.
 */
using System.Windows.Controls;
using System.Windows.Media;

namespace WorldMap
{
	public partial class FlagControl : UserControl
    {
        public FlagControl()
        {
            InitializeComponent();
        }

        public ImageSource Image
        {
            get
            {
                return null;
            }
            set
            {
                // Hidden keeps the flag's layout space, and the previous Source stays assigned.
                if (value == null)
                {
                    flag.Visibility = System.Windows.Visibility.Hidden;
                }
                else
                {
                    flag.Source = value;
                    flag.Visibility = System.Windows.Visibility.Visible;
                }
            }
        }
    }
}
