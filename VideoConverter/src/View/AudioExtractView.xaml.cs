/*
 * Passes media files dropped onto the list or the empty-state grid to the extraction view model's
 * AddFile. An ElevatedFileDroper hooked to the main window's handle delivers the drop, and the
 * view toggles that hook as it hides or shows. The drop's device-pixel point is scaled by the
 * window's DPI factor and tested against both targets. A hit filters the paths by media extension,
 * while a miss or a different DataContext drops them.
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
///     AudioExtractView.xaml 的交互逻辑
/// </summary>
public partial class AudioExtractView
{
    public static readonly DependencyProperty TabSelectIndexProperty =
        DependencyProperty.Register("TabSelectIndex", typeof(int), typeof(AudioExtractView), new PropertyMetadata(0));

    public static readonly DependencyProperty BackMainCommandProperty =
        DependencyProperty.Register("BackMainCommand", typeof(RelayCommand), typeof(AudioExtractView),
            new PropertyMetadata());

    public AudioExtractView()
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
    /// An item-template TextBox that becomes visible gets all its text selected and then the focus,
    /// so the first keystroke overwrites the content.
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
        // Replaces the constructor's true with false, so WPF's own drop events stay off and
        // dropped files arrive only through the droper.
        AllowDrop = false;
        // Captured by the lambdas below; it holds 1 until the main window's handle is created and
        // the real DPI factor is read.
        var scale = 1d;
        var droper = new ElevatedFileDroper();
        Application.Current.MainWindow.SourceInitialized += (_, _) =>
        {
            var hWndSource = new WindowInteropHelper(Application.Current.MainWindow);
            droper.HwndSource = HwndSource.FromHwnd(hWndSource.Handle);
            // The vertical DPI factor, e.g. 1.25 at 120 DPI, turns device pixels (500, 250) into
            // (400, 200).
            scale = droper.HwndSource.CompositionTarget.TransformToDevice.M22;
        };
        IsVisibleChanged += (_, e) =>
        {
            // Unhooking while hidden leaves drop handling to whichever screen is currently
            // visible.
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
                // The rectangle starts where the control's origin maps into the main window and
                // spans its actual size: origin (10, 60) and size 500×250 reach (510, 310), so
                // (400, 200) counts as inside. A hidden view gives false.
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
                if (DataContext is VideoExtractViewModel viewModel)
                {
                    // Keeps paths whose extension, minus the dot, is among the media formats, and
                    // calls AddFile even with an empty result.
                    var files = droper.DropFilePaths.Where(x =>
                        FileFomatHelper.MediaFormats.Contains(Path.GetExtension(x).TrimStart('.').ToLower())).ToArray();
                    viewModel.AddFile(files);
                }
        };
    }

    #endregion
}
