/*
 * Tabbed media tool view that exposes a selected-tab index and a back command as dependency
 * properties for XAML bindings. Whenever the tab control becomes visible, each tab's content gets
 * a new data context of the same type, so every tool starts fresh.
 */
using System.Windows;
using System.Windows.Controls;
using VideoConverter.Mvvm;

namespace VideoConverter.View
{
    /// <summary>
    /// Interaction logic for MediaFileOperationView.xaml
    /// </summary>
    public partial class MediaFileOperationView : UserControl
    {
        /// <summary>
        /// Defaults to 0, so the first tab is selected unless a binding sets another index.
        /// </summary>
        public static readonly DependencyProperty TabSelectIndexProperty = DependencyProperty.Register("TabSelectIndex", typeof(int), typeof(MediaFileOperationView), new PropertyMetadata(0));

        public int TabSelectIndex
        {
            get { return (int)GetValue(TabSelectIndexProperty); }
            set { SetValue(TabSelectIndexProperty, value); }
        }

        public static readonly DependencyProperty BackMainCommandProperty = DependencyProperty.Register("BackMainCommand", typeof(RelayCommand), typeof(MediaFileOperationView), new PropertyMetadata());

        public RelayCommand BackMainCommand
        {
            get { return (RelayCommand)GetValue(BackMainCommandProperty); }
            set { SetValue(BackMainCommandProperty, value); }
        }

        public MediaFileOperationView()
        {
            InitializeComponent();
  

        }



        private void TabControl_IsVisibleChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            TabControl tab = (TabControl)sender;
            // Only the change to visible does anything; hiding the tabs leaves their data contexts
            // as they are.
            if (tab.IsVisible)
            {
                foreach (var tabItem in tab.Items)
                {
                    if ((tabItem as TabItem).Content is FrameworkElement ui)
                    {
                        // The content must already have a non-null DataContext whose type has a
                        // public parameterless constructor; the old instance is dropped, so
                        // anything it held is lost.
                        ui.DataContext = System.Activator.CreateInstance(ui.DataContext.GetType());
                    }
                }
            }
        }
    }
}
