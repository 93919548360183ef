/*
 * Feeds audio files dropped onto the list or the empty-state grid into the view model's AddFile.
 * Drops arrive through an ElevatedFileDroper hooked to the main window's handle. The hook is added
 * while this view is shown, once that handle exists, and removed as it hides. The drop
 * point, in device pixels, is divided by the window's DPI scale and hit-tested against the two
 * targets; only a hit there leads to filtering the paths by extension.
 */
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Interop;
using System.Windows.Media;
using VideoConverter.Help;
using VideoConverter.Mvvm;
using VideoConverter.Properties;
using VideoConverter.ViewModel;
using Window = System.Windows.Window;

namespace VideoConverter.View;

/// <summary>
///     AudioConvertView.xaml 的交互逻辑
/// </summary>
public partial class AudioConvertView
{
    public static readonly DependencyProperty TabSelectIndexProperty =
        DependencyProperty.Register("TabSelectIndex", typeof(int), typeof(AudioConvertView), new PropertyMetadata(0));

    public static readonly DependencyProperty BackMainCommandProperty =
        DependencyProperty.Register("BackMainCommand", typeof(RelayCommand), typeof(AudioConvertView),
            new PropertyMetadata());

    public AudioConvertView()
    {
        InitializeComponent();
        AllowDrop = true;
        InitializeDragDropEvent();
    }

    public RelayCommand BackMainCommand
    {
        get => (RelayCommand)GetValue(BackMainCommandProperty);
        set => SetValue(BackMainCommandProperty, value);
    }

    #region TextBox获取焦点

    /// <summary>
    /// Selects and then focuses an item-template TextBox as it turns visible, so typing replaces
    /// its whole text; becoming hidden does nothing.
    /// </summary>
    private void TextBox_IsVisibleChanged(object sender, DependencyPropertyChangedEventArgs e)
    {
        if ((bool)e.NewValue)
        {
            ((TextBox)sender).SelectAll();
            ((TextBox)sender).Focus();
        }
    }

    #endregion

    #region 拖拽支持

    private void InitializeDragDropEvent()
    {
        // Overrides the constructor's AllowDrop, so WPF's own drop events stay off and files reach
        // this view only through the droper's DragDrop event.
        AllowDrop = false;
        // Factor from device pixels to WPF units, shared by the closures below; it stays 1 until
        // the main window's handle is created.
        var scale = 1d;
        var droper = new ElevatedFileDroper();
        Application.Current.MainWindow.SourceInitialized += (_, _) =>
        {
            var hWndSource = new WindowInteropHelper(Application.Current.MainWindow);
            droper.HwndSource = HwndSource.FromHwnd(hWndSource.Handle);
            // M22 is the vertical DPI factor: 1.5 at 144 DPI, so a drop at device pixels (300,
            // 450) becomes (200, 300).
            scale = droper.HwndSource.CompositionTarget.TransformToDevice.M22;
        };
        IsVisibleChanged += (_, e) =>
        {
            // Only the visible screen keeps its hook, so a hidden screen does not act on drops.
            if ((bool)e.NewValue == false)
                droper.RemoveHook();
            else
                droper.AddHook();
        };
        droper.DragDrop += (_, _) =>
        {
            var cursorPosition = droper.DropPoint;
            var point = new Point(cursorPosition.X / scale, cursorPosition.Y / scale);

            bool InControl(Control control, Point point)
            {
                // Places the control's origin in main-window coordinates and adds its actual size:
                // an origin at (20, 80) with size 400×300 covers (20, 80) to (420, 380), which
                // contains (200, 300); a hidden view returns false.
                if (IsVisible)
                    return new Rect(
                            control.TransformToAncestor(Application.Current.MainWindow)
                                .Transform(new Point(0, 0))
                                .X,
                            control.TransformToAncestor(Application.Current.MainWindow)
                                .Transform(new Point(0, 0))
                                .Y,
                            control.ActualWidth, control.ActualHeight)
                        .Contains(point);
                return false;
            }

            bool InGrid(Grid control, Point point)
            {
                if (IsVisible)
                    return new Rect(
                            control.TransformToAncestor(Application.Current.MainWindow)
                                .Transform(new Point(0, 0))
                                .X,
                            control.TransformToAncestor(Application.Current.MainWindow)
                                .Transform(new Point(0, 0))
                                .Y,
                            control.ActualWidth, control.ActualHeight)
                        .Contains(point);
                return false;
            }

            if (InControl(lbSource, point) || InGrid(gridEmpty, point))
                if (DataContext is AudioConverViewModel viewModel)
                {
                    // Keeps paths whose extension, without its dot, is in the audio list, and
                    // hands the array to the view model even when nothing matched.
                    var files = droper.DropFilePaths.Where(x =>
                        FileFomatHelper.AudioFormats.Contains(Path.GetExtension(x).TrimStart('.').ToLower())).ToArray();
                    viewModel.AddFile(files);
                }
        };
    }

    #endregion
}
