/*
 * Picture conversion view that exposes a back command as a dependency property and registers a tab
 * index property for XAML use. Whenever its text box becomes visible, all of the box's text is
 * selected and the box gets focus, so typing replaces the old value.
 */
using System.Windows;
using System.Windows.Controls;
using VideoConverter.Mvvm;

namespace VideoConverter.View
{
    /// <summary>
    /// Interaction logic for PictureConvertView.xaml
    /// </summary>
    public partial class PictureConvertView : UserControl
    {
        public static readonly DependencyProperty TabSelectIndexProperty = DependencyProperty.Register("TabSelectIndex", typeof(int), typeof(PictureConvertView), new PropertyMetadata(0));


        public static readonly DependencyProperty BackMainCommandProperty = DependencyProperty.Register("BackMainCommand", typeof(RelayCommand), typeof(PictureConvertView), new PropertyMetadata());

        public RelayCommand BackMainCommand
        {
            get { return (RelayCommand)GetValue(BackMainCommandProperty); }
            set { SetValue(BackMainCommandProperty, value); }
        }

        public PictureConvertView()
        {
            InitializeComponent();
        }



        private void TextBox_IsVisibleChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            // NewValue is true only when the box becomes visible; hiding it changes neither
            // selection nor focus.
            if ((bool)e.NewValue)
            {
                (sender as TextBox).SelectAll();
                (sender as TextBox).Focus();
            }
        }
    }
}
