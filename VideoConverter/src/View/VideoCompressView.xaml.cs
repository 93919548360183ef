/*
 * Hosts the compression page, which takes files dropped on the main window through an
 * ElevatedFileDroper hook rather than WPF's own drag-and-drop. The hook is attached while the page
 * is shown, once the main window's handle exists, and removed while the page is hidden. Each
 * drop point is converted from device pixels to layout units and accepted only over lbSource or
 * gridEmpty. The paths are then filtered by extension against FileFomatHelper.MediaFormats and
 * passed to the view model's AddFile.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Interop;
using System.Windows.Media;
using VideoConverter.Help;
using VideoConverter.Mvvm;
using VideoConverter.ViewModel;

namespace VideoConverter.View
{
    /// <summary>
    /// VideoCompressView.xaml 的交互逻辑
    /// </summary>
    public partial class VideoCompressView : System.Windows.Controls.UserControl
    {
        //增加依赖属性，依赖属性是一种可以自动触发事件的属性
        public static readonly DependencyProperty BackMainCommandProperty = DependencyProperty.Register("BackMainCommand",
        typeof(RelayCommand), typeof(VideoCompressView), new PropertyMetadata());

        public VideoCompressView()
        {
            InitializeComponent();
            AllowDrop = true;

            InitializeDragDropEvent();
        }

        /// <summary>
        /// 返回主界面的命令
        /// </summary>
        public RelayCommand BackMainCommand
        {
            get { return (RelayCommand)GetValue(BackMainCommandProperty); }
            set { SetValue(BackMainCommandProperty, value); }
        }

        /// <summary>
        /// When a box becomes visible, its text is selected and it takes focus, so typing replaces
        /// the old value.
        /// </summary>
        private void TextBox_IsVisibleChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            if ((bool)e.NewValue)
            {
                ((TextBox)sender).SelectAll();
                ((TextBox)sender).Focus();
            }
        }

        private void InitializeDragDropEvent()
        {
            // Overrides the constructor's AllowDrop = true, so WPF drop events stay off and drops
            // arrive only through the droper.
            this.AllowDrop = false;
            double scale = 1d;
            ElevatedFileDroper droper = new ElevatedFileDroper();
            // SourceInitialized is raised only once, so this view must be created before the main
            // window's handle exists, or the hook never gets that handle.
            Application.Current.MainWindow.SourceInitialized += (sender, e) =>
            {
                WindowInteropHelper interopHelper = new WindowInteropHelper(Application.Current.MainWindow);
                droper.HwndSource = HwndSource.FromHwnd(interopHelper.Handle);//获取父窗体
                // Vertical device scale, used for both axes; at 150% scaling a drop at (300, 450)
                // becomes (200, 300).
                scale = droper.HwndSource.CompositionTarget.TransformToDevice.M22;
            };

            this.IsVisibleChanged += (sender, e) =>
            {
                if (!(bool)e.NewValue)
                {
                    droper.RemoveHook();
                }
                else
                {
                    droper.AddHook();
                }
            };

            droper.DragDrop += (sender, e) =>
            {
                // The drop point is divided by the scale so it matches the main window's layout
                // coordinates that the hit tests use.
                System.Windows.Point p = new System.Windows.Point(droper.DropPoint.X / scale, droper.DropPoint.Y / scale);//设置缩放系数，解决放缩后结果不对问题

                // Maps the control's top-left corner into main-window coordinates and tests the
                // point against its actual size; a hidden page never matches. The Grid overload
                // repeats this because Grid is not a Control.
                bool IsInSourceControl(System.Windows.Controls.Control control, System.Windows.Point point)
                {
                    if (this.IsVisible)
                    {
                        System.Windows.Point px = control.TransformToAncestor(Application.Current.MainWindow).Transform(new System.Windows.Point(0.0, 0.0));
                        System.Windows.Rect rect = new Rect(px.X, px.Y, control.ActualWidth, control.ActualHeight);
                        return rect.Contains(point);
                    }
                    else
                    {
                        return false;
                    }
                }

                bool IsInSourceControl1(System.Windows.Controls.Grid control, System.Windows.Point point)
                {
                    if (this.IsVisible)
                    {
                        System.Windows.Point px = control.TransformToAncestor(Application.Current.MainWindow).Transform(new System.Windows.Point(0.0, 0.0));
                        System.Windows.Rect rect = new Rect(px.X, px.Y, control.ActualWidth, control.ActualHeight);
                        return rect.Contains(point);
                    }
                    else
                    {
                        return false;
                    }
                }


                if (IsInSourceControl(this.lbSource, p) || IsInSourceControl1(this.gridEmpty, p))
                {
                    if (this.DataContext is VideoCompressViewModel model)
                    {
                        // The extension is taken without its dot, e.g. ".mp4" becomes "mp4".
                        // AddFile receives an empty array when no path matches.
                        var files = droper.DropFilePaths.Where(x =>
                            FileFomatHelper.MediaFormats.Contains(System.IO.Path.GetExtension(x)
                                .TrimStart(new[] { '.' }).ToLower())).ToArray();
                        model.AddFile(files);
                    }
                }
            };
        }
    }
}
