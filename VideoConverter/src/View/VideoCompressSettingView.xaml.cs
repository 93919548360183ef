/*
 * Shows the compression settings window as an owned child of the main window, attaching its view
 * model's Loaded handler and letting a left press anywhere drag the window.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace VideoConverter.View
{
    /// <summary>
    /// VideoCompressSettingView.xaml 的交互逻辑
    /// </summary>
    public partial class VideoCompressSettingView : Window
    {
        public VideoCompressSettingView()
        {
            InitializeComponent();
            Loaded += ((ViewModel.VideoCompressSettingViewModel)DataContext).Loaded;
            Owner = Application.Current.MainWindow;
        }

        protected override void OnMouseLeftButtonDown(MouseButtonEventArgs e)
        {
            base.OnMouseLeftButtonDown(e);

            // DragMove throws unless the left button is down, which this check makes sure of.
            if (e.LeftButton == MouseButtonState.Pressed)
            {
                // 拖动窗体
                this.DragMove();
            }

        }
    }
}
