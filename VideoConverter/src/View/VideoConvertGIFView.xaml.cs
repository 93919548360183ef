/*
 * Lets the GIF screen accept media files dropped from outside the application and shortens long
 * names in its file list. Drops come through an ElevatedFileDroper hooked to the main window's
 * handle. Each drop point is rescaled, tested against the file list and the empty-state grid,
 * filtered by extension and passed to the VideoConverGIFViewModel in DataContext. Names are
 * shortened as each TextBlock loads, by measuring candidate text inside that same TextBlock.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Shapes;
using VideoConverter.Help;
using VideoConverter.Mvvm;

namespace VideoConverter.View
{
    /// <summary>
    /// VideoConvertGIFView.xaml 的交互逻辑
    /// </summary>
    public partial class VideoConvertGIFView : UserControl
    {
        public static readonly DependencyProperty TabSelectIndexProperty =
        DependencyProperty.Register("TabSelectIndex", typeof(int), typeof(VideoConvertGIFView), new PropertyMetadata(0));

        public static readonly DependencyProperty BackMainCommandProperty =
      DependencyProperty.Register("BackMainCommand", typeof(RelayCommand), typeof(VideoConvertGIFView), new PropertyMetadata());

        public VideoConvertGIFView()
        {
            InitializeComponent();
            // The next call sets AllowDrop back to false, so WPF's own drop events stay off and
            // files arrive only through the droper.
            AllowDrop = true;
            InitializeDragDropEvent();
        }

        public VideoConverter.Mvvm.RelayCommand BackMainCommand
        {
            get { return (VideoConverter.Mvvm.RelayCommand)GetValue(BackMainCommandProperty); }
            set { SetValue(BackMainCommandProperty, value); }
        }

        private void TextBox_IsVisibleChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            if ((bool)e.NewValue)
            { ((TextBox)sender).SelectAll(); ((TextBox)sender).Focus(); }
        }

        private void InitializeDragDropEvent()
        {
            this.AllowDrop = false;
            // Stays 1.0 until SourceInitialized runs; after that it holds the vertical device
            // scale, for example 1.5 at 144 DPI.
            var scale = 1.0;
            ElevatedFileDroper droper = new ElevatedFileDroper();
            Application.Current.MainWindow.SourceInitialized += delegate
            {
                var interopHelper = new System.Windows.Interop.WindowInteropHelper(Application.Current.MainWindow);
                droper.HwndSource = System.Windows.Interop.HwndSource.FromHwnd(interopHelper.Handle);
                scale = droper.HwndSource.CompositionTarget.TransformToDevice.M22;
            };
            this.IsVisibleChanged += (o, e) =>
            {
                // Hiding the view removes its hook and showing it adds the hook back, so a hidden
                // screen stops handling drops on the shared main window.
                if ((bool)e.NewValue == false)
                    droper.RemoveHook();
                else
                    droper.AddHook();
            };
            // Builds the control's bounds in main-window coordinates from its top-left offset and
            // its actual size; a hidden view always answers false.
            bool CheckControlContainPoint(Control control, Point point)
            {
                if (IsVisible)
                {
                    var transform = control.TransformToAncestor(Application.Current.MainWindow);
                    var topLeft = transform.Transform(new Point(0, 0));
                    var rect = new Rect(topLeft.X, topLeft.Y, control.ActualWidth, control.ActualHeight);
                    return rect.Contains(point);
                }
                return false;
            }

            bool CheckControlContainPoint2(Grid control, Point point)
            {
                if (IsVisible)
                {
                    var transform = control.TransformToAncestor(Application.Current.MainWindow);
                    var topLeft = transform.Transform(new Point(0, 0));
                    var rect = new Rect(topLeft.X, topLeft.Y, control.ActualWidth, control.ActualHeight);
                    return rect.Contains(point);
                }
                return false;
            }

            droper.DragDrop += delegate
            {
                // Dividing by the scale turns device pixels into WPF units: at 1.5, a drop at
                // (300, 450) becomes (200, 300). Both axes use the vertical factor.
                var transformedPos = new Point(droper.DropPoint.X / scale, droper.DropPoint.Y / scale);
                var fileContainsPoint = CheckControlContainPoint(lbSource, transformedPos);
                var fileContainsPoint2 = CheckControlContainPoint2(gridEmpty, transformedPos);
                if (fileContainsPoint|| fileContainsPoint2)
                    if (DataContext is ViewModel.VideoConverGIFViewModel data)
                    {
                        // Keeps only paths whose extension, without the dot, is listed in
                        // MediaFormats; AddFile still runs if no path remains.
                        var path = droper.DropFilePaths.Where(x => FileFomatHelper.MediaFormats.Contains(System.IO.Path.GetExtension(x).TrimStart('.').ToLower())).ToArray();

                        data.AddFile(path);
                    }
            };


        }

        public  void UpLoadTextUI() {

        }

        private void TextBlock_Loaded(object sender, RoutedEventArgs e)
        {
            TextBlock textBlock = (TextBlock)sender;
            double r = MeasureTextWidth(textBlock);
            double maxWidth = 200;
            // Only a MaxWidth of exactly 175 lowers the limit; every other TextBlock is shortened
            // until it is narrower than 200 units.
            if (textBlock.MaxWidth == 175)
                maxWidth = 175;
            if (r >= maxWidth)
            {
                var s = textBlock.Text;
                var o = "...";
                double oTextWidth = MeasureTextWidth(textBlock,o);
                int q= 0;
                int l = s.Length - 1;
                // For 21 characters, l is 20, middle is 10 and right is 11, so the head is
                // s[0..10), the tail starts at 11 and one character is dropped.
                int middle = (q + l) / 2;
                int right = middle + 1;
                var mid = s.Substring(0, middle);
                var last = s.Substring(right);
                var midTextW = MeasureTextWidth(textBlock, mid);
                var lastTextW = MeasureTextWidth(textBlock, last);
                // Each pass drops one more character from the end of the head and from the start
                // of the tail, until head, ellipsis and tail fit within maxWidth.
                while (midTextW + oTextWidth + lastTextW >= maxWidth)
                {
                    middle--;
                    right++;
                    mid = s.Substring(0, middle);
                    last = s.Substring(right);
                    midTextW = MeasureTextWidth(textBlock, mid);
                    lastTextW = MeasureTextWidth(textBlock, last);

                }
                // The measurements above overwrote textBlock.Text, so this assignment is what
                // leaves the shortened name on screen.
                var nText = s.Substring(0, middle) + o + s.Substring(right);
                textBlock.Text = nText;
            }
        }
        double MeasureTextWidth(TextBlock textBlock, string text = "")
        {
            // Writes the text into the TextBlock itself so that its font settings apply; callers
            // must set Text again afterwards.
            if (!string.IsNullOrEmpty(text))
            {
                textBlock.Text = text;
            }

            // An infinite available size makes the block report its unconstrained width rather
            // than the width of its layout slot.
            textBlock.Measure(new Size(double.PositiveInfinity, double.PositiveInfinity));
            return textBlock.DesiredSize.Width;
        }
    }
}
