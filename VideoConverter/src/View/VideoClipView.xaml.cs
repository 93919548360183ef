/*
 * Drives a trim timeline 600 pixels wide, where the start marker, end marker and top slider share
 * one set of mouse handlers. A press captures the mouse and sets isDragging. Each move clamps the
 * pixel offset and passes offset / 6, a 0–100 percentage, to the view model's SetPlayPosition. A
 * release drops the capture. Typed start and end times run the other way, turning a time into a
 * percentage and then into pixels. Width and height boxes take digits only, and a value the view
 * model rejects is rolled back to the text saved just before the keystroke.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using VideoConverter.Help;
using VideoConverter.ViewModel;

namespace VideoConverter.View
{
    /// <summary>
    /// VideoClipView.xaml 的交互逻辑
    /// </summary>
    public partial class VideoClipView : Window
    {
        /// <summary>
        /// Left margin of the start marker; the default Thickness puts it at the timeline's left
        /// edge, and it is moved by dragging or by a typed start time.
        /// </summary>
        public static readonly DependencyProperty Bottom_left_Image_X_Property =
         DependencyProperty.Register("Bottom_left_Image_X", typeof(Thickness), typeof(VideoClipView), new PropertyMetadata());

        /// <summary>
        /// Left margin of the end marker, always set to its pixel offset plus 8; the start-marker
        /// drag compares against this Left value.
        /// </summary>
        public static readonly DependencyProperty Bottom_right_Image_X_Property =
         DependencyProperty.Register("Bottom_right_Image_X", typeof(Thickness), typeof(VideoClipView), new PropertyMetadata(new Thickness(610, 0, 0, 0)));

        public static readonly DependencyProperty Mask_left_X_Property =
         DependencyProperty.Register("Mask_left_X", typeof(string), typeof(VideoClipView), new PropertyMetadata("0"));

        /// <summary>
        /// Pixels remaining to the right of the end marker, set as 600 minus its offset, e.g. 150
        /// for an offset of 450.
        /// </summary>
        public static readonly DependencyProperty Mask_right_X_Property =
         DependencyProperty.Register("Mask_right_X", typeof(double), typeof(VideoClipView), new PropertyMetadata());

        public static readonly DependencyProperty Top_Image_X_Property =
         DependencyProperty.Register("Top_Image_X", typeof(string), typeof(VideoClipView), new PropertyMetadata(
             "0,0,18,0"));

        /// <summary>
        /// Position inside the start marker where the press landed; every move subtracts its X from
        /// the cursor position.
        /// </summary>
        private System.Windows.Point bottom_left_image_point = new System.Windows.Point(0, 0);
        /// <summary>
        /// Only ever read, as the start marker's upper limit; nothing in this class assigns it, so
        /// with X = 600 the start marker stops at 590.
        /// </summary>
        private System.Windows.Point bottom_right_image_point = new System.Windows.Point(600, 0);

        /// <summary>
        /// Shared by all three handles: set on any press and cleared on any left-button release, so
        /// moves are ignored unless a press came first.
        /// </summary>
        private bool isDragging = false;
        private System.Windows.Point top_image_point = new System.Windows.Point(0, 0);
        public VideoClipView()
        {
            InitializeComponent();
            // After InitializeComponent the DataContext must already be a VideoClipViewModel, or
            // the direct cast throws; the model is also given the Media element.
            Loaded += ((ViewModel.VideoClipViewModel)DataContext).Loaded;
            (DataContext as ViewModel.VideoClipViewModel).MediaElement = Media;
        }

        public Thickness Bottom_left_Image_X
        {
            get { return (Thickness)GetValue(Bottom_left_Image_X_Property); }
            set { SetValue(Bottom_left_Image_X_Property, value); }
        }

        public Thickness Bottom_right_Image_X
        {
            get { return (Thickness)GetValue(Bottom_right_Image_X_Property); }
            set { SetValue(Bottom_right_Image_X_Property, value); }
        }

        public string Mask_left_X
        {
            get { return (string)GetValue(Mask_left_X_Property); }
            set { SetValue(Mask_left_X_Property, value); }
        }

        public double Mask_right_X
        {
            get { return (double)GetValue(Mask_right_X_Property); }
            set { SetValue(Mask_right_X_Property, value); }
        }

        public string Top_Image_X
        {
            get { return (string)GetValue(Top_Image_X_Property); }
            set { SetValue(Top_Image_X_Property, value); }
        }

        /// <summary>
        /// One handler serves three senders. The end marker records no grab offset, and the top
        /// slider leaves playback running while the markers pause it.
        /// </summary>
        private void bottom_left_image_MouseLeftButtonDown(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            if (e.LeftButton == System.Windows.Input.MouseButtonState.Pressed && sender == bottom_left_image)
            {
                isDragging = true;
                Media.Pause();
                bottom_left_image_point = e.GetPosition(bottom_left_image);
                bottom_left_image.CaptureMouse();
            }
            else if (e.LeftButton == System.Windows.Input.MouseButtonState.Pressed && sender == bottom_right_image)
            {
                isDragging = true;
                Media.Pause();
                bottom_right_image.CaptureMouse();
            }
            else if (e.LeftButton == System.Windows.Input.MouseButtonState.Pressed && sender == top_slider_image)
            {
                isDragging = true;
                top_image_point = e.GetPosition(top_slider_image);
                top_slider_image.CaptureMouse();
            }
        }

        /// <summary>
        /// Any sender other than the two markers is treated as the top slider when releasing
        /// capture.
        /// </summary>
        private void bottom_left_image_MouseLeftButtonUp(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            if (e.ChangedButton == System.Windows.Input.MouseButton.Left)
            {
                isDragging = false;
                if (sender == bottom_left_image)
                {
                    bottom_left_image.ReleaseMouseCapture();
                }
                else if (sender == bottom_right_image)
                {
                    bottom_right_image.ReleaseMouseCapture();
                }
                else
                {
                    top_slider_image.ReleaseMouseCapture();
                }
            }
        }

        private void bottom_left_image_MouseMove(object sender, System.Windows.Input.MouseEventArgs e)
        {
            if (isDragging && e.LeftButton == System.Windows.Input.MouseButtonState.Pressed)
            {
                // Measured against bdProgressBar, so 0 is the timeline's left edge whichever
                // handle is dragged.
                System.Windows.Point point = e.GetPosition(bdProgressBar); // get mouse point relative to canvas
                System.Console.WriteLine("偏移距离" + point.X.ToString());
                double leftpoint;
                if (sender == bottom_left_image)
                {
                    leftpoint = point.X - bottom_left_image_point.X; // find displacement and add to original left of the image
                }
                else if (sender == bottom_right_image)
                {
                    leftpoint = point.X; // find displacement and add to original left of the image
                    System.Console.WriteLine("右边拖转距离" + point.X.ToString());
                }
                else
                {
                    leftpoint = point.X - top_image_point.X; // find displacement and add to original left of the image
                }

                // Example for the start marker: cursor X 300 minus a grab offset of 4 gives 296,
                // which passes both limits and is sent as 296 / 6 ≈ 49.3 percent.
                if (sender == bottom_left_image)
                {
                    if (leftpoint <= 0)
                    {
                        leftpoint = 0;
                    }

                    if (leftpoint + 10 >= bottom_right_image_point.X)
                    {
                        leftpoint = bottom_right_image_point.X - 10;
                    }

                    // The start marker must stay more than 20 pixels left of the end marker's
                    // margin; otherwise nothing is updated and the marker stops where it was.
                    if (leftpoint < Bottom_right_Image_X.Left - 20)
                    {
                        Bottom_left_Image_X = new Thickness(leftpoint, 0, 0, 0); // reset the left value


                        (DataContext as VideoClipViewModel).SetPlayPosition(true, leftpoint / 6);
                    }
                }
                else if (sender == bottom_right_image)
                {
                    // The end marker's offset is clamped to the full timeline width of 0–600.
                    if (leftpoint <= 0)
                    {
                        leftpoint = 0;
                    }
                    else if (leftpoint >= 600)
                    {
                        leftpoint = 600;
                    }

                    // Moves only while more than 20 pixels right of the start marker. For example,
                    // an offset of 450 gives a margin of 458, Mask_right_X 150 and a position of
                    // 75 percent.
                    if (leftpoint > Bottom_left_Image_X.Left + 20)
                    {
                        Bottom_right_Image_X = new Thickness(leftpoint + 8, 0, 0, 0); // reset the left value
                        Mask_right_X = 600 - leftpoint;

                        (DataContext as VideoClipViewModel).SetPlayPosition(false, leftpoint / 6);
                    }
                }
                else
                {
                    // The top slider changes no property here; it only clamps to 0–600 and seeks
                    // with the same first argument as the start marker.
                    if (leftpoint <= 0)
                    {
                        leftpoint = 0;
                    }

                    if (leftpoint >= 600)
                    {
                        leftpoint = 600;
                    }

                    (DataContext as VideoClipViewModel).SetPlayPosition(true, leftpoint / 6);
                }
            }
        }

        /// <summary>
        /// One field serves both the width and height boxes; it holds whichever box's text was
        /// current at the last typed character.
        /// </summary>
        private string oldValue;

        /// <summary>
        /// Empty or unparsable text skips verification. A rejected value restores oldValue, and
        /// that assignment raises TextChanged again with the restored text.
        /// </summary>
        private void TextBox_WidthTextChanged(object sender, TextChangedEventArgs e)
        {
            var textBox = sender as TextBox;
            if (this.DataContext != null)
            {
                var model = this.DataContext as VideoConverter.ViewModel.VideoClipViewModel;
                if (model != null && int.TryParse(textBox.Text, out var res))
                {
                    if (!model.VerifyInputWidth(res))
                    {
                        if (!string.IsNullOrEmpty(oldValue))
                        {
                            textBox.Text = oldValue;
                        }
                    }
                }
            }
        }

        private void TextBox_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {
            #region 只允许输入数字

            // Any non-digit composition is marked handled, so it never reaches the box.
            if (!System.Text.RegularExpressions.Regex.IsMatch(e.Text, "^[0-9]+$"))
            {
                e.Handled = true;//阻止事件路由
            }

            // A 0 typed at the start of the box is blocked, so no leading zero can be typed there.
            if (e.Text == "0" && ((TextBox)sender).CaretIndex == 0)
            {
                e.Handled = true;//阻止事件路由
            }

            #endregion 只允许输入数字
            var textBox = sender as TextBox;
            // Saved before the new character is applied, even when it was rejected above, so
            // TextChanged can roll back to it.
            oldValue = textBox.Text;
        }

        /// <summary>
        /// Same check as the width box, using VerifyInputHeigth.
        /// </summary>
        private void TextBox_HeightTextChanged(object sender, TextChangedEventArgs e)
        {
            var textBox = sender as TextBox;

            if (this.DataContext != null)
            {
                var model = this.DataContext as VideoConverter.ViewModel.VideoClipViewModel;
                if (model != null && int.TryParse(textBox.Text, out var res))
                {
                    if (!model.VerifyInputHeigth(res))
                    {
                        if (!string.IsNullOrEmpty(oldValue))
                        {
                            textBox.Text = oldValue;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Once editing leaves a box, the model's UpdateData runs whether or not the text changed.
        /// </summary>
        private void TextBox_LostFocus(object sender, RoutedEventArgs e)
        {
            if (this.DataContext != null)
            {
                var model = this.DataContext as VideoConverter.ViewModel.VideoClipViewModel;
                if (model != null)
                {
                    model.UpdateData();
                }
            }
        }

        /// <summary>
        /// Backspace produces no text input, so the check runs here instead. InvokeAsync queues it
        /// behind the current input work, so it sees the text after the deletion. The result is
        /// ignored, so nothing is rolled back.
        /// </summary>
        private void TextBox_PreviewKeyUpWidth(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Back)
            {
                if (this.DataContext is ViewModel.VideoClipViewModel model)
                {
                    var textBox = sender as TextBox;
                    textBox.Dispatcher.InvokeAsync(() =>
                    {
                        if (int.TryParse(textBox.Text, out var res))
                        {
                            model.VerifyInputWidth(res);
                        }
                    });
                }
            }
        }

        /// <summary>
        /// Height counterpart of the backspace check, calling VerifyInputHeigth.
        /// </summary>
        private void TextBox_PreviewKeyUpHeight(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Back)
            {
                if (this.DataContext is ViewModel.VideoClipViewModel model)
                {
                    var textBox = sender as TextBox;

                    textBox.Dispatcher.InvokeAsync(() =>
                    {
                        if (int.TryParse(textBox.Text, out var res))
                        {
                            model.VerifyInputHeigth(res);
                        }
                    });
                }
            }
        }

        /// <summary>
        /// A time within the duration becomes a percentage and then a margin, e.g. 30 s of 120 s
        /// gives 25 percent and a margin of 150. A later time resets StartTime to zero in
        /// hh:mm:ss.fff form, and the marker does not move.
        /// </summary>
        public void TbStartTime_InputCompletedEvent(object sender, string e)
        {
            var dataContext = (VideoClipViewModel)DataContext;
            var time = Help.TimeConvert.ConvertFormattedTimeToTimeSpan(e);
            if (time <= dataContext.CurrentMediaFile.Duration)
            {
                double p = time.TotalSeconds / dataContext.CurrentMediaFile.Duration.TotalSeconds * 100;

                Bottom_left_Image_X = new Thickness(p * 6, 0, 0, 0);
                dataContext.SetPlayPosition(p);
            }
            else
            {
                dataContext.StartTime = new TimeSpan(0).ToString("hh\\:mm\\:ss\\.fff");
            }
        }




        /// <summary>
        /// A time within the duration becomes a percentage and seeks. The offset is clamped to
        /// 0–600 and the marker and mask move to it. A
        /// later time resets EndTime to the full duration.
        /// </summary>
        private void TbEndTime_InputCompletedEvent(object sender, string e)
        {
            var dataContext = (VideoClipViewModel)DataContext;
            var time = Help.TimeConvert.ConvertFormattedTimeToTimeSpan(e);
            if (time <= dataContext.CurrentMediaFile.Duration)
            {
                double p = time.TotalSeconds / dataContext.CurrentMediaFile.Duration.TotalSeconds * 100;
                var left = p * 6;

                if (left <= 0)
                {
                    left = 0;
                }
                else if (left >= 600)
                {
                    left = 600;
                }

                {

                    Bottom_right_Image_X = new Thickness(left + 8, 0, 0, 0); // reset the left value
                    Mask_right_X = 600 - left;
                }


                dataContext.SetPlayPosition(p);
            }
            else
            {
                dataContext.EndTime = dataContext.CurrentMediaFile.Duration.ToString("hh\\:mm\\:ss\\.fff");
            }
        }
    }
}
