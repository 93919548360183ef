/*
 * A user control whose code-behind only loads the layout and content defined in its XAML.
 */
using System.Windows.Controls;

namespace VideoConverter.View
{
    /// <summary>
    /// Interaction logic for LimitToastControl.xaml
    /// </summary>
    public partial class LimitToastControl : UserControl
    {
        public LimitToastControl()
        {
            InitializeComponent();
        }
    }
}
