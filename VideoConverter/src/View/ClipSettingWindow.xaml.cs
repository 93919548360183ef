/*
 * Lets the user choose a clip range on a 610-pixel timeline under an ffplay window embedded in a
 * WindowsFormsHost, where pixel x times TimeScale (duration / 600 seconds per pixel) gives a time.
 * ShowAudio embeds each new player and subscribes AudioPlayProgress, which moves the playhead from
 * playback ticks. Dragging a marker or committing a typed time updates the shared marker
 * positions, shade widths and playhead, then pauses and seeks through the AudioClipViewModel
 * DataContext. The time boxes keep a fixed hh:mm:ss.fff mask, and player controls focus and click
 * the player window before sending ffplay keys through AutoItX.
 */
using AutoIt;
using System;
using System.Diagnostics;
using System.Globalization;
using System.IO.Pipes;
using System.Linq;
using System.Runtime.InteropServices;
using System.Security.Cryptography.X509Certificates;
using System.Text.RegularExpressions;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Automation;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Documents;
using System.Windows.Forms.Integration;
using System.Windows.Input;
using System.Windows.Media;
using VideoConverter.ViewModel;
using Button = System.Windows.Controls.Button;
using MessageBox = System.Windows.MessageBox;
using Point = System.Windows.Point;
using Thread = System.Threading.Thread;
using TextBox = System.Windows.Controls.TextBox;

namespace VideoConverter.View
{
    /// <summary>
    /// Interaction logic for ClipSettingWindow.xaml
    /// </summary>
    /// 
    public partial class ClipSettingWindow : Window
    {

        /// <summary>
        /// Native window of the embedded ffplay process; SetFFplayFocusSetting focuses and clicks
        /// it so that AutoItX key presses reach the player.
        /// </summary>
        public IntPtr ffplayWindowHandle;
        /// <summary>
        /// Player currently embedded; ShowAudio tries to kill it when a new ffplay process arrives,
        /// so an earlier player does not keep playing alongside the new one.
        /// </summary>
        public Process FFplayProcess;

        /// <summary>
        /// Play state set by PauseTo, OnlyToPause and ReStartAudio; the "p" key only toggles
        /// ffplay, so this flag is the window's own record of which state the player is in.
        /// </summary>
        public bool IsPlay { get { return isPlay; } set { isPlay = value; } }

        /// <summary>
        /// Mute state; slider_DragCompleted reads it to decide whether an "m" press is needed to
        /// unmute before changing the volume.
        /// </summary>
        public bool IsVoumleZero { get => isVoumleZero; set => isVoumleZero = value; }

        /// <summary>
        /// Set when a marker or the playhead is pressed and cleared only in ShowAudio; while it is
        /// set, AudioPlayProgress drops playback ticks so they do not pull the playhead away.
        /// </summary>
        private bool isDragging;
        /// <summary>
        /// True from press to release; it keeps a second press from restarting a drag and gates
        /// MouseMove.
        /// </summary>
        private bool IsDragOver;
        private bool isVoumleZero;
        private bool isPlay = true;
        /// <summary>
        /// Marker and playhead x positions in track pixels from the left edge of the 610-pixel bar;
        /// the Margin strings and shade widths are derived from these.
        /// </summary>
        private Point bottom_left_image_point;
        private Point bottom_right_image_point;
        private Point top_image_point;
        /// <summary>
        /// Set by any key other than Backspace, Return and LeftCtrl; TextChanged reformats only
        /// while it is set, so text written from code passes through unchanged.
        /// </summary>
        private bool IsEdit;
        /// <summary>
        /// Caret position restored when TextChanged runs for text written from code, so after
        /// reformatting the caret stays where the user was typing.
        /// </summary>
        private int PreviousCaretIndex;
        /// <summary>
        /// Last accepted text of the start and end boxes; TextChanged falls back to these when an
        /// edit deletes characters or inserts anything but digits, ':' and '.'.
        /// </summary>
        public string _previousText = string.Empty;
        public string _previousEndText = string.Empty;
        /// <summary>
        /// Latch for AudioPlayProgress: a tick before the end sets it, and reaching 100 % or
        /// restarting clears it.
        /// </summary>
        public bool isCanReset;
        /// <summary>
        /// WinForms child of windowsFormsHost created in ShowAudio; it gives the host a native
        /// handle that the player window can be parented into.
        /// </summary>
        public System.Windows.Forms.Integration.ElementHost elementHost1;
        public ClipSettingWindow()
        {
            InitializeComponent();
            // Left marker and playhead start at 0 and the right marker at 610, matching the
            // dependency property defaults "0,30,18,0" and "610,30,18,0".
            bottom_left_image_point = new Point(0, 0);
            bottom_right_image_point = new Point(610, 0);
            top_image_point = new Point(0, 0);

            // Start box baseline for TextChanged; the end text stays empty until SetPreviousTimes
            // or an edit fills it.
            _previousText = "00:00:00.000";
            // Matches the slider's XAML Value of 100, so the first volume drag computes its step
            // from 100.
            SliderPerviousValue = 100;
            // ShowAudio runs each time the utility reports a new ffplay process; FreeHandle
            // removes this subscription.
            FFmpeg.Util.FFplayAudioUtil.FFplayDelegate += ShowAudio;
        }


        /// <summary>
        /// Seconds per track pixel, set in ShowAudio as duration / 600 and zero before that.
        /// Example: a 120 s clip gives 0.2, so x 150 is 30 s.
        /// </summary>
        public double TimeScale { get; set; }
        public double SliderPerviousValue { get; set; }

        /// <summary>
        /// Last playback position in seconds, stored by AudioPlayProgress; SetClipStartPoint and
        /// SetClipEndPoint place markers at it.
        /// </summary>
        public double Percentage { get; set; }


        /// <summary>
        /// Seeds the texts that TextChanged falls back to; an empty or null argument keeps the
        /// current value.
        /// </summary>
        public void SetPreviousTimes(string preStart = "",string preEnd = "")
        {
            if(!string.IsNullOrEmpty(preStart))
            {
                _previousText = preStart;
            }

            if (!string.IsNullOrEmpty(preEnd))
            {
                _previousEndText = preEnd;
            }
        }
        #region 数据
        private NamedPipeServerStream serverPipe;
        private Thread pipeThread;
        private bool isReadingData;
        public long someDataSize = 20480;
        /// <summary>
        /// Win32 left-button down and up messages, posted by SetFFplayFocusSetting to click the
        /// player.
        /// </summary>
        private const uint WM_LBUTTONDOWN = 0x0201;
        private const uint WM_LBUTTONUP = 0x0202;

        // 定义RECT结构体
        public struct RECT
        {
            /// <summary>
            /// Edges filled by GetWindowRect, in screen pixels.
            /// </summary>
            public int Left;
            public int Top;
            public int Right;
            public int Bottom;
        }

        // 导入user32.dll中的函数
        [DllImport("user32.dll", EntryPoint = "SetForegroundWindow")]
        public static extern bool SetForegroundWindow(IntPtr hWnd);

        [DllImport("user32.dll")]
        public static extern bool GetWindowRect(IntPtr hWnd, out RECT lpRect);
        /// <summary>
        /// Last rectangle read for the player window; SetFFplayFocusSetting overwrites it on every
        /// call.
        /// </summary>
        private RECT rect;
        [DllImport("user32.dll")]
        public static extern bool PostMessage(IntPtr hWnd, uint Msg, int wParam, int lParam);

        [DllImport("user32.dll")]
        public static extern int SendMessage(IntPtr hWnd, int Msg, int wParam, int lParam);


        #endregion
        //启用数据获取
        private void StartReadingDataButton_Click(object sender, RoutedEventArgs e)
        {
            isReadingData = !isReadingData;
        }

        private void TextBox_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {
            if(!IsNumericInput(e.Text) && e.Text != ":" && e.Text != ".")
            {
                e.Handled = true;
            }
        }

        /// <summary>
        /// Accepts digits with an optional decimal point under the invariant culture; signs, group
        /// separators, exponents and the empty string fail.
        /// </summary>
        private bool IsNumericInput(string input)
        {
            double result;
            return double.TryParse(input, NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture, out result);
        }

        /// <summary>
        /// Keeps the fixed-width time mask: Backspace never shortens the text, Return commits by
        /// moving focus away, and other keys set IsEdit so the next TextChanged reformats.
        /// </summary>
        private void TextBox_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Back)
            {
                TextBox textBox = sender == timeTextBox ? timeTextBox : endTimeTextBox;
                int caretIndex = textBox.CaretIndex;
                string currentText = textBox.Text;
                if (caretIndex > 0 && caretIndex <= currentText.Length)
                {
                    // Separators and zeros are stepped over: Backspace only moves the caret left,
                    // and the text keeps its length.
                    if (currentText[caretIndex - 1] == ':' || currentText[caretIndex - 1] == '.' || currentText[caretIndex - 1] == '0')
                    {
                        textBox.CaretIndex = caretIndex - 1;
                        e.Handled = true;
                        return;
                    }
                }

                if (caretIndex > 0 && caretIndex <= currentText.Length)
                {
                    // Any other digit is replaced by '0' instead of removed. Example:
                    // "00:01:25.500" with the caret at 7 becomes "00:01:05.500" with the caret at
                    // 6.
                    if (currentText[caretIndex - 1] != '0')
                    {
                        char[] charArray = currentText.ToCharArray();
                        // 将指定位置的字符替换为 0
                        charArray[caretIndex - 1] = '0';
                        string modifiedString = new string(charArray);
                        textBox.Text = modifiedString;
                        textBox.CaretIndex = caretIndex - 1;
                        e.Handled = true;

                        return;
                    }
                }

                // Backspace at the very start is swallowed.
                if (caretIndex == 0)
                {
                    e.Handled = true;
                    return;
                }
            }
            else if (e.Key ==Key.Return)
            {
            
                TextBox textBox = sender == timeTextBox ? timeTextBox : endTimeTextBox;
                string previousText = sender == timeTextBox ? _previousText : _previousEndText;
                // Moving focus out raises LostFocus, which parses and commits the time; the caret
                // stays hidden until GotFocus restores it.
                if(!string.IsNullOrEmpty(textBox.Text))
                {
                    if(timeTextBox.IsFocused)
                    {
                        // 将焦点移动到上一个控件
                        timeTextBox.MoveFocus(new TraversalRequest(FocusNavigationDirection.Up));

                        // 将 CaretBrush 属性设置为透明色刷
                        timeTextBox.CaretBrush = Brushes.Transparent;
                    }

                    if (endTimeTextBox.IsFocused)
                    {
                        // 将焦点移动到下一个控件
                        endTimeTextBox.MoveFocus(new TraversalRequest(FocusNavigationDirection.Down));

                        // 将 CaretBrush 属性设置为透明色刷
                        endTimeTextBox.CaretBrush = Brushes.Transparent;
                    }
                }
            }
            else 
            {
                TextBox textBox = sender == timeTextBox ? timeTextBox : endTimeTextBox;
                int caretIndex = textBox.CaretIndex;
                // Handles only the LeftCtrl key press itself.
                if (e.Key == Key.LeftCtrl)
                {
                    e.Handled = true;
                    return;
                }
                // Marks the coming TextChanged as user typing.
                IsEdit = true;
                string newText = textBox.Text;
            }
        }

        /// <summary>
        /// Rebuilds the text as hh:mm:ss.fff after each typed character, so a digit typed into a
        /// field overwrites its neighbour instead of growing the field. Setting Text here raises
        /// TextChanged again, and IsEdit is cleared first so that nested call only restores the
        /// caret. Any exception is swallowed and leaves the text as it is.
        /// </summary>
        private void timeTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            try
            {

                TextBox textBox = sender == timeTextBox ? timeTextBox : endTimeTextBox;
                string previousText = sender == timeTextBox ? _previousText : _previousEndText;

                // A shorter text still contained in the last accepted one means characters were
                // deleted, e.g. "00:00:10.00" against "00:00:10.000"; the accepted text is put
                // back.
                if (previousText.Length > textBox.Text.Length)
                {
                    if (previousText.Contains(textBox.Text))
                    {
                        textBox.Text = sender == timeTextBox ? _previousText : _previousEndText;
                        return;
                    }
                }

                // Text set from code rather than typed: keep it and only restore the caret.
                if (!IsEdit)
                {
                    textBox.CaretIndex = PreviousCaretIndex;
                    return;
                }


                // Any character other than digits, ':' or '.' brings back the last accepted text.
                if (!Regex.IsMatch(textBox.Text, @"^[0-9:.]+$"))
                {

                    textBox.Text = sender == timeTextBox ? _previousText : _previousEndText;
                }


                if (!IsValidInput(textBox.Text))
                {
                    textBox.CaretIndex = textBox.Text.Length;
                    return;
                }

                string lastMiriStr = "";
                string[] timestr = textBox.Text.Split('.');

                if (timestr.Count() > 1)
                {

                    lastMiriStr = timestr.Last();
                    // With more than three millisecond digits the fourth goes into the third slot
                    // and the rest are dropped, so "1234" becomes "124".
                    if (lastMiriStr.All(char.IsDigit) && !string.IsNullOrEmpty(lastMiriStr))
                    {
                        if (lastMiriStr.Length > 3)
                        {
                            var charArray = lastMiriStr.ToCharArray();
                            charArray[2] = charArray[3];
                            string modifiedString = new string(charArray);
                            lastMiriStr = modifiedString.Substring(0, 3);

                        }

                        if (int.Parse(lastMiriStr) > 999)
                        {
                            lastMiriStr = lastMiriStr.Substring(0, 3);
                        }

                    }

                }


                // Each colon field keeps its first two digits, so "300" becomes "30"; empty or
                // non-digit fields stay empty, and every field after the second lands in thirdsTR.
                string[] timsStrs = timestr[0].Split(':');
                string firstTRs = "";
                string secondsTR = "";
                string thirdsTR = "";
                if (timsStrs.Count() > 0)
                {
                    for (int i = 0; i < timsStrs.Length; i++)
                    {
                        var tsr = timsStrs[i];
                        if (tsr.All(char.IsDigit) && !string.IsNullOrEmpty(tsr))
                        {
                            if (tsr.Length > 2)
                            {
                                if (i == 0)
                                {
                                    firstTRs = tsr.Substring(0, 2);
                                }
                                else if (i == 1)
                                {
                                    secondsTR = tsr.Substring(0, 2);
                                }
                                else
                                {
                                    thirdsTR = tsr.Substring(0, 2);
                                }
                            }
                            else
                            {
                                if (i == 0)
                                {
                                    firstTRs = tsr;
                                }
                                else if (i == 1)
                                {
                                    secondsTR = tsr;
                                }
                                else
                                {
                                    thirdsTR = tsr;
                                }
                            }
                        }
                    }
                }

                // Example: caret at 6 in "00:00:00.000", typing '3' gives "00:00:300.000" with the
                // caret at 7; seconds become "30", the caret moves to 8 and PreviousCaretIndex to
                // 7, so after the nested TextChanged the box shows "00:00:30.000" with the caret
                // after the 3.
                if (textBox.CaretIndex < textBox.Text.Length)
                {
                    textBox.CaretIndex++;
                }
                string str = firstTRs + ":" + secondsTR + ":" + thirdsTR + "." + lastMiriStr;
            

                // Stored before Text is set, so the nested TextChanged sees no deletion and does
                // not roll the text back.
                if (sender == timeTextBox)
                {
                    _previousText = str;
                }
                else
                {
                    _previousEndText = str;
                }

                Console.WriteLine("输出字符串" + textBox.Text);

                // Cleared before the assignment below so the nested TextChanged takes the
                // caret-only path.
                IsEdit = false;

                if (textBox.CaretIndex > 0)
                {
                    PreviousCaretIndex = textBox.CaretIndex - 1;
                }

               

                textBox.Text = str;

                e.Handled = true;
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Left marker Margin as "left,top,right,bottom"; top 30 places it below the 30-pixel bar.
        /// </summary>
        public string Bottom_left_Image_X
        {
            get { return (string)GetValue(Bottom_left_Image_X_Property); }
            set { SetValue(Bottom_left_Image_X_Property, value); }
        }

        public static readonly DependencyProperty Bottom_left_Image_X_Property =
            DependencyProperty.Register("Bottom_left_Image_X", typeof(string), typeof(ClipSettingWindow), new PropertyMetadata("0,30,18,0"));

        public string Bottom_right_Image_X
        {
            get { return (string)GetValue(Bottom_right_Image_X_Property); }
            set { SetValue(Bottom_right_Image_X_Property, value); }
        }

        public static readonly DependencyProperty Bottom_right_Image_X_Property =
            DependencyProperty.Register("Bottom_right_Image_X", typeof(string), typeof(ClipSettingWindow), new PropertyMetadata("610,30,18,0"));

        /// <summary>
        /// Width of the shade left of the start marker, equal to the marker's x.
        /// </summary>
        public string Mask_left_X
        {
            get { return (string)GetValue(Mask_left_X_Property); }
            set { SetValue(Mask_left_X_Property, value); }
        }

        public static readonly DependencyProperty Mask_left_X_Property =
            DependencyProperty.Register("Mask_left_X", typeof(string), typeof(ClipSettingWindow), new PropertyMetadata("0"));

        /// <summary>
        /// Width of the right-aligned shade, 610 minus the right marker's x.
        /// </summary>
        public string Mask_right_X
        {
            get { return (string)GetValue(Mask_right_X_Property); }
            set { SetValue(Mask_right_X_Property, value); }
        }

        public static readonly DependencyProperty Mask_right_X_Property =
            DependencyProperty.Register("Mask_right_X", typeof(string), typeof(ClipSettingWindow), new PropertyMetadata("0"));

        /// <summary>
        /// Playhead Margin; top 0 lets it span the bar.
        /// </summary>
        public string Top_Image_X
        {
            get { return (string)GetValue(Top_Image_X_Property); }
            set { SetValue(Top_Image_X_Property, value); }
        }

        public static readonly DependencyProperty Top_Image_X_Property =
            DependencyProperty.Register("Top_Image_X", typeof(string), typeof(ClipSettingWindow), new PropertyMetadata("0,0,18,0"));



        /// <summary>
        /// Starts a drag on any of the three images, which share these handlers and are told apart
        /// by sender. Capturing the mouse keeps MouseMove and MouseLeftButtonUp coming when the
        /// pointer leaves the 10-pixel image.
        /// </summary>
        private void bottom_left_image_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            if (e.ChangedButton == MouseButton.Left)
            {
                if (!IsDragOver)
                {
                    isDragging = true;
                    IsDragOver = true;
                    if (sender == bottom_left_image)
                    {
                        // The stored track x is kept, as for the right marker.
                        bottom_left_image.CaptureMouse();
                    }
                    else if (sender == bottom_right_image)
                    {
                        bottom_right_image.CaptureMouse();
                    }
                    else
                    {
                        top_slider_image.CaptureMouse();
                    }
                }
            }
        }

        /// <summary>
        /// Each image moves by its Margin, so the pointer offset inside the image plus the image's
        /// stored x gives a track position; for the right marker this is the pointer's x on the
        /// track.
        /// </summary>
        private void bottom_left_image_MouseMove(object sender, MouseEventArgs e)
        {

            if (isDragging && IsDragOver)
            {
                var image = sender == bottom_left_image ? bottom_left_image : bottom_right_image;
                if (sender == top_slider_image)
                {
                    image = top_slider_image;
                }

                Point currentPoint = e.GetPosition(image);
                double offsetX;
                if (sender == bottom_left_image)
                {
                    offsetX = currentPoint.X + bottom_left_image_point.X;
                }
                else if (sender == bottom_right_image)
                {
                    offsetX = bottom_right_image_point.X + currentPoint.X;
                }
                else
                {
                    offsetX = currentPoint.X + top_image_point.X;
                }

                // 根据 sender 的值执行不同的操作
                if (sender == bottom_left_image)
                {
                    // Left marker clamped to [0, right - 10] so it never overlaps the right one;
                    // with the right marker at 610, a drag to 605 gives 600. The playhead follows
                    // it.
                    if (offsetX <= 0)
                        offsetX = 0;
                    if (offsetX + 10 >= bottom_right_image_point.X)
                    {
                        offsetX = bottom_right_image_point.X - 10;
                    }
                    bottom_left_image_point.X = offsetX;
                    Bottom_left_Image_X = string.Format($"{bottom_left_image_point.X},30,18,0");
                    Mask_left_X = bottom_left_image_point.X.ToString();
                    SetTop_Image(offsetX);
                }
                else if (sender == bottom_right_image)
                {

                    // Right marker clamped to [left + 10, 610]. Its time is taken at x - 10, so
                    // the playhead goes there; at 610 that is pixel 600, the end of the clip.
                    if (offsetX >= 610)
                        offsetX = 610;
                    if (offsetX - 10 <= bottom_left_image_point.X)
                    {
                        offsetX = bottom_left_image_point.X + 10;
                    }
                    Console.WriteLine("offsetX距离" + offsetX.ToString());
                    bottom_right_image_point.X = offsetX;
                    Bottom_right_Image_X = string.Format($"{bottom_right_image_point.X},30,18,0");
                    Mask_right_X = (610 - bottom_right_image_point.X).ToString();


                    SetTop_Image(offsetX - 10);
                }
                else
                {
                    // The playhead alone ranges over [0, 600], the span TimeScale divides the
                    // duration over.
                    if (offsetX <= 0)
                        offsetX = 0;
                    if (offsetX >= 600)
                        offsetX = 600;
                    top_image_point.X = offsetX;
                    SetTop_Image(offsetX);
                }
            }
        }

        /// <summary>
        /// Moves the playhead to offsetx and reports it to the view model as a percentage of margX
        /// and as a time. Example: a 120 s clip gives TimeScale 0.2, and x 300 yields Progress 50
        /// and a 60 000 ms ProgressTimeSpan. The DataContext must already be an AudioClipViewModel.
        /// </summary>
        public void SetTop_Image(double offsetx, double margX = 600)
        {
            top_image_point.X = offsetx;
            Top_Image_X = string.Format($"{top_image_point.X},0,18,0");
            Application.Current.Dispatcher.Invoke(() =>
            {
                var soundValue = top_image_point.X * TimeScale;

                var vm = (AudioClipViewModel)DataContext;
                vm.Progress = (top_image_point.X / margX) * 100;
                vm.ProgressTimeSpan = TimeSpan.FromMilliseconds(soundValue * 1000);
                            
            });

        }

        /// <summary>
        /// Ends the drag, then pauses and seeks the player to the playhead. A released marker also
        /// writes its time into its box; IsEdit is false, so TextChanged keeps that text.
        /// isDragging stays set here, so playback ticks are ignored until ShowAudio clears it.
        /// </summary>
        private void bottom_left_image_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {

            if (e.ChangedButton == MouseButton.Left)
            {
                IsDragOver = false;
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
            
                var vm = (AudioClipViewModel)DataContext;
                vm.OnlyPauseAudio();
                Application.Current.Dispatcher.Invoke(() =>
                {
                    var soundValue = top_image_point.X * TimeScale;
                    if (sender != top_slider_image)
                    {
                        // For the right marker the playhead sits 10 pixels to its left, so the end
                        // box shows (x - 10) * TimeScale seconds.
                        TimeSpan selectedTime = TimeSpan.FromSeconds(soundValue);
                        string timeString = selectedTime.ToString(@"hh\:mm\:ss\.fff");

                        TextBox textBox = sender == bottom_left_image ? timeTextBox : endTimeTextBox;
                        textBox.Text = timeString;
                    }

                    vm.FastForward(soundValue);
                 
                });
            }
        }

        /// <summary>
        /// Receives the playback position in seconds and moves the playhead to seconds / TimeScale,
        /// e.g. 60 s at 0.2 gives x 300 and Progress 50. Ticks are dropped while isDragging is set.
        /// </summary>
        public void AudioPlayProgress(double percentage)
        {

            if (!isDragging)
            {
                Application.Current.Dispatcher.Invoke(() =>
                {
                    this.Percentage = percentage;
                    var vm = (AudioClipViewModel)DataContext;
                    var inx = percentage / TimeScale;
                    top_image_point.X = inx;

                    Top_Image_X = string.Format($"{top_image_point.X},0,18,0");

                    var totalSecond = vm.MediaFileModel.Duration.TotalSeconds;
                    // Reaching 100 % is the same as reaching the duration, and it clears the
                    // latch. So a restart fires on the first tick at the end that follows a tick
                    // before it, and further end ticks leave the latch false until playback is
                    // back before the end.
                    if (percentage >= totalSecond && isCanReset == true)

                    {
                        vm.Progress = 0;
                        vm.ProgressTimeSpan = TimeSpan.FromMilliseconds(0);
                        vm.OnPlay();
                        isCanReset = false;
                        vm.ReStart();

                        // After ReStart the playhead is still reported at this tick's position.
                        vm.Progress = (inx / 600) * 100;
                        vm.ProgressTimeSpan = TimeSpan.FromMilliseconds(percentage*1000);
                        return;
                    }
                    if (isCanReset == false)
                    {
                        isCanReset = true;
                    }
                    vm.Progress = (inx / 600) * 100;
                    if(vm.Progress>=100)
                    {
                        isCanReset = false;
                    }
                    vm.ProgressTimeSpan = TimeSpan.FromMilliseconds(percentage * 1000);
                });
            }
        }

        /// <summary>
        /// Runs for every ffplay process the utility starts. A pool thread waits until the process
        /// has a main window, then the earlier player is killed, with failures ignored, and the new
        /// window is made borderless, parented into windowsFormsHost and sized to 620 × 350.
        /// TimeScale is recomputed from the clip duration, AudioPlayProgress is subscribed, and
        /// clearing isDragging lets ticks move the playhead again.
        /// </summary>
        public async void ShowAudio(Process ffplayProcess, double IsForword)
        {

            await Task.Run(() =>
            {
                while (ffplayProcess.MainWindowHandle == IntPtr.Zero) ;
                Application.Current.Dispatcher.Invoke(() =>
                {

                    try
                    {
                        if (FFplayProcess != null)
                        {
                            FFplayProcess.Kill();
                        }
                    }
                    catch (Exception ex)
                    {
                    }
                });

                FFplayProcess = ffplayProcess;
                WindowStyleSetter.ShowWindow(FFplayProcess.MainWindowHandle, 6);
                Application.Current.Dispatcher.Invoke(() =>
                {
                    ffplayWindowHandle = FFplayProcess.MainWindowHandle;
                    // An ElementHost holding an empty panel becomes the host's WinForms child,
                    // giving windowsFormsHost.Handle a native window to parent the player into.
                    elementHost1 = new System.Windows.Forms.Integration.ElementHost();
                    elementHost1.Child = new StackPanel();
                    windowsFormsHost.Child = elementHost1;

                    WindowStyleSetter.SetWindowNoBorder(ffplayWindowHandle);
                    WindowStyleSetter.SetParent(ffplayWindowHandle, windowsFormsHost.Handle);

                    WindowStyleSetter.MoveWindow(ffplayWindowHandle, 0, 0, (int)windowsFormsHost.Width, (int)windowsFormsHost.Height, true);
                    var vm = (AudioClipViewModel)DataContext;

                    // Seconds per pixel over the 600-pixel playhead range.
                    TimeScale = vm.MediaFileModel.Duration.TotalSeconds / 600;

                    FFmpeg.Util.FFplayAudioUtil.PlayProgressDelegate += AudioPlayProgress;
                    isDragging = false;
                });

            });
        }

        /// <summary>
        /// Takes the position in milliseconds and an end flag; it restarts when isOver is set or
        /// the position reaches the duration in milliseconds, and otherwise reports the position.
        /// </summary>
        private void AudioPlayProgressDelegate(double percentage, bool isOver)
        {

            if (!isDragging)
            {
                Application.Current.Dispatcher.Invoke(() =>
                {

                    var vm = (AudioClipViewModel)DataContext;
                    var inx = percentage / TimeScale;
                    top_image_point.X = inx;

                    Top_Image_X = string.Format($"{top_image_point.X},0,18,0");
                   
                    var totalSecond = vm.MediaFileModel.Duration.TotalMilliseconds;
                    if (percentage >= totalSecond || isOver)
                    {
                        vm.Progress = 0;
                        vm.ProgressTimeSpan = TimeSpan.FromMilliseconds(0);
                        vm.OnPlay();
                        vm.ReStart();
                        return;
                    }

                    vm.Progress = (inx / 600) * 100;
                    vm.ProgressTimeSpan = TimeSpan.FromMilliseconds(percentage);
                  
                });
            }
        }

        /// <summary>
        /// ffplay toggles pause on "p", so the keystroke carries no state; isPlay records it, and
        /// AudioPlayTimeHelp is paused or continued to match.
        /// </summary>
        public void PauseTo(bool isPlay)
        {
            this.SetFFplayFocusSetting();
            AutoItX.Send("p", 0);
            this.IsPlay = isPlay;
            if (!isPlay)
            {
                VideoConverter.Help.AudioPlayTimeHelp.PauseTo();
            }
            else
            {
                VideoConverter.Help.AudioPlayTimeHelp.CountineTo();
            }
        }

        /// <summary>
        /// Sends the toggle only when isPlay is true; false just records the state.
        /// </summary>
        public void OnlyToPause(bool isPlay)
        {
            IsPlay = isPlay;
            if (isPlay)
            {
                this.SetFFplayFocusSetting();
                AutoItX.Send("p", 0);
            }
        }

        /// <summary>
        /// Sends ffplay's mute toggle "m" only when muting; false only records the flag.
        /// </summary>
        public void SetVoluemZero(bool IsVoumle)
        {
            IsVoumleZero = IsVoumle;
            if (IsVoumle)
            {
                this.SetFFplayFocusSetting();
                AutoItX.Send("m", 0);
            }
        }

        /// <summary>
        /// Presses "0" to raise or "9" to lower the volume (int)(40 * value) times, where value is
        /// a fraction of the slider range; a change of 0.25 gives 10 presses, and partial presses
        /// are truncated.
        /// </summary>
        public void SetPlayVolume(double value, bool isAdd)
        {
            this.SetFFplayFocusSetting();
            int mCount = (int)(40 * value);
            if (isAdd)
            {
                for (int i = 0; i < mCount; i++)
                {
                    AutoItX.Send("0", 0);
                }
            }
            else
            {
                for (int i = 0; i < mCount; i++)
                {
                    AutoItX.Send("9", 0);
                }
            }
        }

        private void StartReadingDataButton_Click(object sender, MouseButtonEventArgs e)
        {

        }

        /// <summary>
        /// Presses Down one more time than the clip has whole minutes, e.g. 150 000 ms gives 2 and
        /// so 3 presses; ffplay seeks back a minute on each Down, which brings playback to the
        /// start.
        /// </summary>
        public void ReStartAudio()
        {
            this.SetFFplayFocusSetting();
            IsPlay = true;
            var vm = (AudioClipViewModel)DataContext;
            int count = (int)(vm.MediaFileModel.Duration.TotalMilliseconds / 60000);
            for (int i = 0; i < count + 1; i++)
            {
                AutoItX.Send("{DOWN}", 0);
            }
        }

        /// <summary>
        /// Must run before any AutoItX.Send, since the keystrokes go to whichever window has focus.
        /// It focuses the player, brings it to the foreground and posts a left click at the centre
        /// of its rectangle.
        /// </summary>
        public void SetFFplayFocusSetting()
        {

            WindowStyleSetter.SetFocus(ffplayWindowHandle);
            rect = new RECT { Left = 100, Right = 100, Top = 100, Bottom = 100 };
            GetWindowRect(ffplayWindowHandle, out rect);
            SetForegroundWindow(ffplayWindowHandle);
            // x goes in the low 16 bits and y in the high 16 bits, relative to the window; a rect
            // of 100..720 by 50..400 gives x 310 and y 175.
            int lparam = ((rect.Right - rect.Left) / 2) | (((rect.Bottom - rect.Top) / 2) << 16);

            // wParam 1 marks the left button as held during the press message.
            PostMessage(ffplayWindowHandle, WM_LBUTTONDOWN, 1, lparam);
            PostMessage(ffplayWindowHandle, WM_LBUTTONUP, 0, lparam);
        }


        /// <summary>
        /// Detaches both utility events so this window stops receiving new players and progress
        /// ticks; any exception is swallowed.
        /// </summary>
        public void FreeHandle()
        {
            try
            {
                FFmpeg.Util.FFplayAudioUtil.FFplayDelegate -= ShowAudio;
                FFmpeg.Util.FFplayAudioUtil.PlayProgressDelegate -= AudioPlayProgress;
                WindowStyleSetter.ReleaseHandle(ffplayWindowHandle);
                ffplayWindowHandle = IntPtr.Zero;
            }
            catch (Exception ex)
            {
            }
        }
        private void timeTextBox_MouseLeave(object sender, MouseEventArgs e)
        {
            try
            {
                TextBox textBox = sender == timeTextBox ? timeTextBox : endTimeTextBox;
                string[] timestr = textBox.Text.Split('.');
                int count = timestr.Count();
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Commits a typed time. The text is parsed as in TextChanged with empty fields filled, the
        /// seconds become a track x through TimeScale, and x is clamped against the other marker.
        /// The markers, shades, playhead and player position then follow the result.
        /// </summary>
        private void timeTextBox_LostFocus(object sender, RoutedEventArgs e)
        {
            try
            {

                TextBox textBox = sender == timeTextBox ? timeTextBox : endTimeTextBox;

                string lastMiriStr = "";
                string[] timestr = textBox.Text.Split('.');

                if (timestr.Count() > 1)
                {

                    lastMiriStr = timestr.Last();
                    if (lastMiriStr.All(char.IsDigit) && !string.IsNullOrEmpty(lastMiriStr))
                    {

                        if (lastMiriStr.Length > 3)
                        {
                            var charArray = lastMiriStr.ToCharArray();
                            charArray[2] = charArray[3];
                            string modifiedString = new string(charArray);
                            lastMiriStr = modifiedString.Substring(0, 3);

                        }

                        if (int.Parse(lastMiriStr) > 999)
                        {
                            lastMiriStr = lastMiriStr.Substring(0, 3);
                        }

                    }

                }


                string[] timsStrs = timestr[0].Split(':');
                string firstTRs = "";
                string secondsTR = "";
                string thirdsTR = "";
                if (timsStrs.Count() > 0)
                {
                    for (int i = 0; i < timsStrs.Length; i++)
                    {
                        var tsr = timsStrs[i];
                        // Empty hours or minutes become "00"; empty seconds become "000", which is
                        // cut to "00" below.
                        if (string.IsNullOrEmpty(tsr))
                        {
                            if (i == 2)
                            {
                                tsr = "000";
                            }
                            else
                            {
                                tsr = "00";
                            }
                        }
                        if (tsr.All(char.IsDigit) && !string.IsNullOrEmpty(tsr))
                        {
                            if (tsr.Length > 2)
                            {
                                if (i == 0)
                                {
                                    firstTRs = tsr.Substring(0, 2);
                                }
                                else if (i == 1)
                                {
                                    secondsTR = tsr.Substring(0, 2);
                                }
                                else
                                {
                                    thirdsTR = tsr.Substring(0, 2);
                                }
                            }
                            else
                            {
                                if (i == 0)
                                {
                                    firstTRs = tsr;
                                }
                                else if (i == 1)
                                {
                                    secondsTR = tsr;
                                }
                                else
                                {
                                    thirdsTR = tsr;
                                }
                            }
                        }
                    }
                }

                var vm = (AudioClipViewModel)DataContext;

                string str = firstTRs + ":" + secondsTR + ":" + thirdsTR + "." + lastMiriStr;
           


                // Seconds to pixels: at TimeScale 0.2, "00:00:30.000" gives 150.
                Double items = CalutaionTimes(firstTRs, secondsTR, thirdsTR, lastMiriStr) / TimeScale;
                if (sender == timeTextBox)
                {
                    // Start is clamped to [0, right - 10]; when it is clamped at the right, the
                    // text is rebuilt from the clamped position.
                    if (items <= 0)
                    {
                        items = 0;
                        str = "00:00:00.000";
                    }
                    if (items + 10 >= bottom_right_image_point.X)
                    {
                        items = bottom_right_image_point.X - 10;
                        TimeSpan temTime = TimeSpan.FromSeconds(items * TimeScale);
                        str = temTime.ToString(@"hh\:mm\:ss\.fff");
                    }
                    _previousText = str;
                }
                else
                {
                    // End markers sit 10 pixels right of their time, as in the drag code; at 0.2,
                    // "00:01:00.000" gives 300 and then 310. A time at or past the end becomes 610
                    // and the full duration.
                    if (items != 0)
                    {
                        items = items + 10;
                    }
                    if (items >= 610)
                    {
                        items = 610;
                        TimeSpan temTime = TimeSpan.FromSeconds(vm.MediaFileModel.Duration.TotalSeconds);
                        str = temTime.ToString(@"hh\:mm\:ss\.fff");
                    }

                    // An end at or before the start marker is pushed to left + 10 and its text
                    // rebuilt.
                    if (items - 10 <= bottom_left_image_point.X)
                    {
                        items = bottom_left_image_point.X + 10;
                        TimeSpan temTime = TimeSpan.FromSeconds(items * TimeScale);
                        str = temTime.ToString(@"hh\:mm\:ss\.fff");
                    }
                    _previousEndText = str;
                }
               
                Console.WriteLine("输出字符串" + textBox.Text);

                textBox.Text = str;

                e.Handled = true;

                // The start moves the playhead onto its marker; the end puts it 10 pixels left of
                // its marker, as dragging does.
                if (sender == timeTextBox)
                {
                    top_image_point.X = items;
                    bottom_left_image_point.X = items;
                    Bottom_left_Image_X = string.Format($"{bottom_left_image_point.X},30,18,0");
                    Mask_left_X = bottom_left_image_point.X.ToString();
                    SetTop_Image(items);
                }
                else
                {
                    bottom_right_image_point.X = items;
                    Bottom_right_Image_X = string.Format($"{bottom_right_image_point.X},30,18,0");
                    Mask_right_X = (610 - bottom_right_image_point.X).ToString();
                    SetTop_Image(items - 10);
                }
                // Pausing before the seek leaves the player showing the committed position.
                Application.Current.Dispatcher.Invoke(() =>
                {
                    Top_Image_X = string.Format($"{top_image_point.X},0,18,0");
                    vm.OnlyPauseAudio();
                    var soundValue = top_image_point.X * TimeScale;

                    vm.FastForward(soundValue);

                });
            }
            catch (Exception ex)
            {
            }
        }


        /// <summary>
        /// Sums hours * 3600 + minutes * 60 + seconds + milliseconds / 1000, skipping empty or zero
        /// fields. The millisecond field is read as a number, so "5" adds 0.005 s. Example: "01",
        /// "02", "03", "500" give 3723.5. Non-numeric text throws from double.Parse.
        /// </summary>
        public double CalutaionTimes(string firstsTR, string secondsTR, string thirdsTR, string lastStr)
        {
            var totals = 0.0;

            if (!string.IsNullOrEmpty(firstsTR))
            {
                if (firstsTR.Equals("00") == false && firstsTR.Equals("0") == false)
                {
                    totals = double.Parse(firstsTR) * 60 * 60;
                }
            }
            if (!string.IsNullOrEmpty(secondsTR))
            {
                if (secondsTR.Equals("00") == false && secondsTR.Equals("0") == false)
                {
                    totals += double.Parse(secondsTR) * 60;
                }
            }

            if (!string.IsNullOrEmpty(thirdsTR))
            {
                if (thirdsTR.Equals("00") == false && thirdsTR.Equals("0") == false)
                {
                    totals += double.Parse(thirdsTR);
                }
            }

            if (!string.IsNullOrEmpty(lastStr))
            {
                if (lastStr.Equals("000") == false && lastStr.Equals("00") == false && lastStr.Equals("0") == false)
                {
                    totals += double.Parse(lastStr) / 1000;
                }
            }

            return totals;
        }

        /// <summary>
        /// Puts the start marker and playhead at the current playback position; if that comes
        /// within 10 pixels of the end marker, the end marker moves to 610.
        /// </summary>
        public void SetClipStartPoint()
        {
            TimeSpan timeSpan = TimeSpan.FromSeconds(this.Percentage);

            string timeString = timeSpan.ToString(@"hh\:mm\:ss\.fff");


            Double items = (this.Percentage / TimeScale);
            timeTextBox.Text = timeString;
            bottom_left_image_point.X = items;
            Console.WriteLine("此时的距离左" + bottom_left_image_point.X.ToString());
            Bottom_left_Image_X = string.Format($"{bottom_left_image_point.X},30,18,0");
            Mask_left_X = bottom_left_image_point.X.ToString();
            SetTop_Image(items);
            if (items + 10 >= bottom_right_image_point.X)
            {
                bottom_right_image_point.X = 610;
                Console.WriteLine("此时的距离右" + bottom_right_image_point.X.ToString());
                Bottom_right_Image_X = string.Format($"{bottom_right_image_point.X},30,18,0");
                Mask_right_X = (610 - bottom_right_image_point.X).ToString();
                endTimeTextBox.Text = TimeSpan.FromSeconds(((AudioClipViewModel)DataContext).MediaFileModel.Duration.TotalSeconds).ToString(@"hh\:mm\:ss\.fff");
            }
        }

        /// <summary>
        /// Puts the end at the current playback position. If that lies before the start marker, the
        /// start moves there and the end goes to 610; otherwise the end marker goes to x + 10.
        /// </summary>
        public void SetClipEndPoint()
        {
            TimeSpan timeSpan = TimeSpan.FromSeconds(this.Percentage);

            string timeString = timeSpan.ToString(@"hh\:mm\:ss\.fff");


            Double items = (this.Percentage / TimeScale);
            endTimeTextBox.Text = timeString;
            if (items < bottom_left_image_point.X)
            {
                bottom_left_image_point.X = items;
                Console.WriteLine("此时的距离左" + bottom_left_image_point.X.ToString());
                Bottom_left_Image_X = string.Format($"{bottom_left_image_point.X},30,18,0");
                Mask_left_X = bottom_left_image_point.X.ToString();
                SetTop_Image(items);
                timeTextBox.Text = timeString;
                endTimeTextBox.Text = TimeSpan.FromSeconds(((AudioClipViewModel)DataContext).MediaFileModel.Duration.TotalSeconds).ToString(@"hh\:mm\:ss\.fff");
                bottom_right_image_point.X = 610;
                Console.WriteLine("此时的距离右" + bottom_right_image_point.X.ToString());
                Bottom_right_Image_X = string.Format($"{bottom_right_image_point.X},30,18,0");
                Mask_right_X = (610 - bottom_right_image_point.X).ToString();
            }
            else
            {
                bottom_right_image_point.X = items + 10;
                Bottom_right_Image_X = string.Format($"{bottom_right_image_point.X},30,18,0");
                Mask_right_X = (610 - bottom_right_image_point.X).ToString();
                SetTop_Image(items);
            }
        }

        /// <summary>
        /// Makes the caret visible again after Return or a click outside hid it.
        /// </summary>
        private void timeTextBox_GotFocus(object sender, RoutedEventArgs e)
        {
            TextBox textBox = sender == timeTextBox ? timeTextBox : endTimeTextBox;
            var color = (System.Windows.Media.Color)System.Windows.Media.ColorConverter.ConvertFromString("#333333");
            textBox.CaretBrush = new SolidColorBrush(color);
        }
        /// <summary>
        /// True only when stripping everything but digits, ':' and '.' leaves the text unchanged;
        /// an empty string passes.
        /// </summary>
        private bool IsValidInput(string input)
        {
            // 使用正则表达式删除非法字符
            string validInput = Regex.Replace(input, @"[^0-9:.]", "");
            if (input != validInput)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// A click on the timeline or on the time row takes focus from the boxes, which raises
        /// LostFocus and commits the typed time.
        /// </summary>
        private void Grid_MouseDown(object sender, MouseButtonEventArgs e)
        {
            if (timeTextBox.IsFocused)
            {

                // 将焦点移动到上一个控件
                timeTextBox.MoveFocus(new TraversalRequest(FocusNavigationDirection.Up));

                // 将 CaretBrush 属性设置为透明色刷
                timeTextBox.CaretBrush = Brushes.Transparent;
            }

            if (endTimeTextBox.IsFocused)
            {
                // 将焦点移动到下一个控件
                endTimeTextBox.MoveFocus(new TraversalRequest(FocusNavigationDirection.Down));

                // 将 CaretBrush 属性设置为透明色刷
                endTimeTextBox.CaretBrush = Brushes.Transparent;
            }
        }

        /// <summary>
        /// Remembers the volume at drag start so DragCompleted can step ffplay by the difference.
        /// </summary>
        private void slider_DragStarted(object sender, DragStartedEventArgs e)
        {
            if(sender == slider)
            {
                var sliderValue = slider.Value;

                SliderPerviousValue = sliderValue;
            }
        }
        /// <summary>
        /// ffplay volume moves only in key steps, so the change is applied as a difference from
        /// SliderPerviousValue; 100 to 60 sends 16 "9" presses. A drop to 0 while unmuted mutes
        /// through the view model instead; otherwise "m" is sent first when muted.
        /// </summary>
        private void slider_DragCompleted(object sender, DragCompletedEventArgs e)
        {
            if (sender == slider)
            {
               
                var sliderValue = slider.Value;

                Application.Current.Dispatcher.Invoke(() =>
                {
                    var vm = (AudioClipViewModel)DataContext;
                    this.Activate();
                    if (sliderValue <= 0 && !IsVoumleZero)
                    {
                        IsVoumleZero = !IsVoumleZero;
                        vm.SetVolumZero(IsVoumleZero);
                        if(IsVoumleZero ==true)
                        {
                            vm.SliderValue = 0;
                        }
                       
                    }
                    else
                    {
                        SetFFplayFocusSetting();
                        if (IsVoumleZero == true)
                        {
                            AutoItX.Send("m", 0);
                            IsVoumleZero = !IsVoumleZero;
                        }
                        if (SliderPerviousValue <= sliderValue)
                        {
                            SetPlayVolume((sliderValue - SliderPerviousValue) / 100.00, true);
                        }
                        else
                        {
                            SetPlayVolume((SliderPerviousValue - sliderValue) / 100.00, false);
                        }

                    }
                    // Commits the value as the new baseline and syncs the view model and the
                    // label.
                    vm.SliderValue = slider.Value; ;
                    SliderPerviousValue = slider.Value;
                    volum_Text.Text = $"{slider.Value}%";
                });
            }
        }

        /// <summary>
        /// Resets the slider, view model and label to the last committed value when a press begins
        /// on the slider.
        /// </summary>
        private void slider_PreviewMouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            slider.Value = SliderPerviousValue;
            ((AudioClipViewModel)DataContext).SliderValue = slider.Value;
            volum_Text.Text = $"{slider.Value}%";
        }

        private void slider_ValueChanged(object sender, RoutedPropertyChangedEventArgs<double> e)
        {
            // volum_Text can be null when the XAML sets Value to 100 during InitializeComponent,
            // because the label is declared after the slider.
            if (volum_Text != null)
            {
                volum_Text.Text = $"{slider.Value}%";
            }
        }
    }
}
