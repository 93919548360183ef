/*
 * Code-behind for the GIF setup window. It turns drags on a 300-pixel track and typed hh:mm:ss.fff
 * times into start and end positions, and it filters the size and resolution boxes before handing
 * values to GifSettingViewModel. A drag converts its pixel offset to Progress as offset / 3, so
 * the track spans 0 to 100, then calls SetPlayPosition with true for the start handle and false
 * for the end handle. The time boxes work in overwrite style: PreviewKeyDown zeroes digits instead
 * of deleting them and sets IsEdit, TextChanged reformats the text, and LostFocus converts the
 * time to pixels through TimeScale, clamps it against the other handle and moves both the handle
 * and the media. SetTimeScale must run before a time box loses focus, because TimeScale starts at
 * zero and is a divisor there.
 */
#region

using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Media;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Shell;
using VideoConverter.Mvvm;
using VideoConverter.ViewModel;
using Clipboard = System.Windows.Clipboard;
using Color = System.Windows.Media.Color;
using ColorConverter = System.Windows.Media.ColorConverter;
using Image = System.Windows.Controls.Image;
using Point = System.Windows.Point;
using Size = System.Windows.Size;

#endregion

namespace VideoConverter.View
{
    /// <summary>
    /// GifSettingView.xaml 的交互逻辑
    /// </summary>
    public partial class GifSettingView : Window
    {
        /// <summary>
        /// Signature of the callback that GetClipData forwards the clip list to.
        /// </summary>
        public delegate void DataClipConfigDelegate(List<Model.MediaFileModel> mediaFileModels);

        /// <summary>
        /// Point where the pointer grabbed the start handle, relative to that handle; MouseMove
        /// adds its X to the pointer's track position so the handle doesn't jump under the pointer.
        /// </summary>
        private Point bottom_left_image_point;
        /// <summary>
        /// Upper limit used when clamping the start handle during a drag; it starts at 300, the
        /// track width.
        /// </summary>
        private Point bottom_right_image_point;

        /// <summary>
        /// True between a left-button press on one of the three drag images and its release;
        /// MouseMove ignores the mouse otherwise.
        /// </summary>
        private bool isDragging;
        /// <summary>
        /// Grab point within the top image, added to the pointer X while it is dragged; committing
        /// a start time also sets its X to the new start offset.
        /// </summary>
        private Point top_image_point;

        /// <summary>
        /// Text of a size box just before a key is applied, recorded by the preview-input handlers.
        /// </summary>
        private string oldValue;


        /// <summary>
        /// Left margin of the start handle, bound in XAML; its Left is the start offset in track
        /// pixels, and the end-handle clamps read it.
        /// </summary>
        public static readonly DependencyProperty Bottom_left_Image_X_Property = DependencyProperty.Register(
            "Bottom_left_Image_X", typeof(Thickness), typeof(GifSettingView), new PropertyMetadata());

        /// <summary>
        /// Left margin of the end handle; its Left is the end offset plus 8, as MouseMove and
        /// LostFocus set it, and the start-handle clamps compare against it.
        /// </summary>
        public static readonly DependencyProperty Bottom_right_Image_X_Property = DependencyProperty.Register(
            "Bottom_right_Image_X", typeof(Thickness), typeof(GifSettingView),
            new PropertyMetadata(new Thickness(310, 0, 0, 0)));

        public static readonly DependencyProperty Mask_left_X_Property = DependencyProperty.Register("Mask_left_X",
            typeof(string), typeof(GifSettingView), new PropertyMetadata("0"));

        /// <summary>
        /// Track width to the right of the end offset, always set to 300 minus that offset.
        /// </summary>
        public static readonly DependencyProperty Mask_right_X_Property = DependencyProperty.Register("Mask_right_X",
            typeof(double), typeof(GifSettingView), new PropertyMetadata(0.0));

        public static readonly DependencyProperty Top_Image_X_Property = DependencyProperty.Register("Top_Image_X",
            typeof(string), typeof(GifSettingView), new PropertyMetadata("0,0,18,0"));

        /// <summary>
        /// Receives clip lists from GetClipData; while it is null those lists are dropped.
        /// </summary>
        public DataClipConfigDelegate ConfigDelegate { get; set; }

        /// <summary>
        /// Time per track pixel, set by SetTimeScale; timeTextBox_LostFocus divides by it to turn a
        /// typed time into pixels.
        /// </summary>
        private double TimeScale { get; set; }

        /// <summary>
        /// Set by PreviewKeyDown for a keystroke and cleared by TextChanged before it writes back
        /// the reformatted text, so only typed changes get reformatted.
        /// </summary>
        private bool IsEdit;

        public GifSettingView()
        {
            // InitializeComponent must come first, because it creates the DataContext view model
            // and the Media element used on the next lines.
            InitializeComponent();
            Loaded += ((ViewModelBase)DataContext).Loaded;
            (DataContext as GifSettingViewModel).MediaElement = Media;
            // These starting points match the XAML: the start handle at 0, the end at 300 (the
            // track width), and SliderPerviousValue at the slider's initial Value of 100.
            bottom_left_image_point = new Point(0, 0);
            bottom_right_image_point = new Point(300, 0);
            top_image_point = new Point(0, 0);
            SliderPerviousValue = 100;
        }

        /// <summary>
        /// A click on empty space takes focus from whichever input box holds it and hides that
        /// box's caret; leaving a time box this way runs timeTextBox_LostFocus, which applies the
        /// typed time.
        /// </summary>
        private void Grid_MouseDown(object sender, MouseButtonEventArgs e)
        {
            if (timeTextBox.IsFocused)
            {
                timeTextBox.MoveFocus(new TraversalRequest(FocusNavigationDirection.Up));
                timeTextBox.CaretBrush = Brushes.Transparent;
            }

            if (endTimeTextBox.IsFocused)
            {
                endTimeTextBox.MoveFocus(new TraversalRequest(FocusNavigationDirection.Right));
                endTimeTextBox.CaretBrush = Brushes.Transparent;
            }


            if (textbox_W.IsFocused)
            {
                textbox_W.MoveFocus(new TraversalRequest(FocusNavigationDirection.Right));
                textbox_W.CaretBrush = Brushes.Transparent;
            }

            if (textbox_H.IsFocused)
            {
                textbox_H.MoveFocus(new TraversalRequest(FocusNavigationDirection.Right));
                textbox_H.CaretBrush = Brushes.Transparent;
            }
        }

        /// <summary>
        /// Caret index that is put back after the reformatted time text is written; TextChanged
        /// stores it, and the nested TextChanged raised by that write applies it.
        /// </summary>
        private int PreviousCaretIndex = 0;

        /// <summary>
        /// 监听剪切数据
        /// </summary>
        public void GetClipData(List<Model.MediaFileModel> list)
        {
            // Passes the list on to ConfigDelegate; if none is set, nothing happens.
            ConfigDelegate?.Invoke(list);
        }

        /// <summary>
        /// Last committed volume; a mouse press on the slider resets it to this value, and the
        /// value is updated when a drag starts or ends.
        /// </summary>
        public double SliderPerviousValue { get; set; }

        public void SetTimeScale(double times)
        {
            // Spreads the total over the 300-pixel track: for example 60000 gives 200 per pixel,
            // so a typed 30 seconds lands at 30 * 1000 / 200 = 150 px, the middle of the track.
            TimeScale = times / 300d;
        }

        /// <summary>
        /// 校验值输入框自定义区域的值
        /// </summary>
        /// <param name="input"></param>
        /// <returns></returns>
        private bool IsNumericInput(string input)
        {
            double result;
            // Accepts digits with an optional decimal point in invariant culture: "12.5" passes,
            // while "-3", "1,5" and "" fail, since neither a sign nor a thousands separator is
            // allowed.
            return double.TryParse(input, NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture, out result);
        }

        /// <summary>
        /// 实现开始时间和结束时间的编辑
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void TextBox_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            // Backspace never removes a character, so the hh:mm:ss.fff layout keeps its length:
            // separators and zeros are only stepped over, and any other digit becomes 0. For
            // "01:23:45.678" with the caret after the 5, the text becomes "01:23:40.678" with the
            // caret just before the new 0.
            if (e.Key == Key.Back) // 检查退格键
            {
                var textBox = sender == timeTextBox ? timeTextBox : endTimeTextBox;
                int caretIndex = textBox.CaretIndex;
                string text = textBox.Text;

                if (caretIndex > 0 && caretIndex <= text.Length)
                {
                    if (text[caretIndex - 1] == ':' || text[caretIndex - 1] == '.' ||
                        text[caretIndex - 1] == '0') // 检查前一个字符是否为冒号、点或零
                    {
                        textBox.CaretIndex = caretIndex - 1; // 光标向前移动一个位置
                        e.Handled = true; // 停止处理该事件
                        return;
                    }
                }

                if (caretIndex > 0 && caretIndex <= text.Length && text[caretIndex - 1] != '0')
                {
                    char[] chars = text.ToCharArray();
                    chars[caretIndex - 1] = '0'; // 将当前字符替换为零
                    string updatedText = new string(chars);
                    textBox.Text = updatedText; // 更新文本框内容
                    // The caret is set after the Text write so that it wins over any caret change
                    // made by the TextChanged that the write raises.
                    textBox.CaretIndex = caretIndex - 1; // 光标向前移动一个位置
                    e.Handled = true; // 停止处理该事件
                    return;
                }

                // Only a caret at index 0 gets here, where there is nothing to the left, so the
                // key is swallowed.
                if (caretIndex == 0)
                {
                    e.Handled = true;
                    return;
                }
            }
            else if (e.Key == Key.Return)
            {
                // Enter commits only a non-empty box, by moving focus away, which runs
                // timeTextBox_LostFocus.
                var activeTextBox = sender == timeTextBox ? timeTextBox : endTimeTextBox;
                string pastText = sender == timeTextBox ? _previousText : _previousEndText;
                if (!string.IsNullOrEmpty(activeTextBox.Text))
                {
                    if (timeTextBox.IsFocused)
                    {
                        timeTextBox.MoveFocus(new TraversalRequest(FocusNavigationDirection.Up));
                        timeTextBox.CaretBrush = Brushes.Transparent;
                    }

                    if (endTimeTextBox.IsFocused)
                    {
                        endTimeTextBox.MoveFocus(new TraversalRequest(FocusNavigationDirection.Right));
                        endTimeTextBox.CaretBrush = Brushes.Transparent;
                        return;
                    }
                }
            }
            else
            {
                // Any other key, navigation keys included, marks the next TextChanged as a user
                // edit; only left Ctrl is swallowed without doing so.
                var textBox = sender == timeTextBox ? timeTextBox : endTimeTextBox;
                // 记住插入光标的位置
                int currentCaretIndex = textBox.CaretIndex;
                // 左Ctrl键不做处理
                if (e.Key == Key.LeftCtrl)
                {
                    e.Handled = true;
                    return;
                }
                IsEdit = true;
                string text = textBox.Text;
            }
        }

        /// <summary>
        /// Last accepted start text; TextChanged restores it when an edit shortens the text or
        /// brings in a disallowed character, and LostFocus stores the committed value here.
        /// _previousEndText does the same for the end box.
        /// </summary>
        string _previousText = string.Empty;

        string _previousEndText = string.Empty;

        /// <summary>
        /// Reformats each typed change into hour, minute, second and millisecond pieces, keeping at
        /// most two digits per time part and three for milliseconds, so typing behaves like
        /// overwriting.
        /// </summary>
        private void timeTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            try
            {
                var textBox = sender == timeTextBox ? timeTextBox : endTimeTextBox;
                string pastText = sender == timeTextBox ? _previousText : _previousEndText;

                // 键盘退格逻辑
                if (pastText.Length > textBox.Text.Length)
                {
                    // A shorter text that is still contained in the previous one, such as after a
                    // selection is deleted, is rejected by writing the previous text back.
                    if (pastText.Contains(textBox.Text))
                    {
                        textBox.Text = sender == timeTextBox ? _previousText : _previousEndText;
                        return;
                    }
                }
                // Writes made by this handler itself clear IsEdit first, so the TextChanged they
                // raise only puts the caret back.
                if (!IsEdit)
                {
                    textBox.CaretIndex = PreviousCaretIndex;
                    return;
                }

                // A character other than a digit, ':' or '.' brings back the last accepted text;
                // that write raises TextChanged again while IsEdit is still set, so the restored
                // text is reformatted too.
                if (!Regex.IsMatch(textBox.Text, "^[0-9:.]+$"))
                {
                    textBox.Text = sender == timeTextBox ? _previousText : _previousEndText;
                }
                

                // Checked after the restore, so a text that still holds other characters only gets
                // its caret moved to the end and is left unformatted.
                if (!IsValidInput(textBox.Text))
                {
                    textBox.CaretIndex = textBox.Text.Length;
                    return;
                }

                // 毫秒部分
                string millisecondPart = "";
                // Everything after the last '.' is milliseconds. A fourth digit copies over the
                // third before the part is cut to three, so typing at the end replaces the last
                // digit: "678" plus a typed 9 is "6789", which becomes "679".
                var timeAndNanosecondParts = textBox.Text.Split('.');
                if (timeAndNanosecondParts.Count() > 1)
                {
                    millisecondPart = timeAndNanosecondParts.Last();

                    if (millisecondPart.All(char.IsDigit) && !string.IsNullOrEmpty(millisecondPart))
                    {
                        if (millisecondPart.Length > 3)
                        {
                            var chars = millisecondPart.ToCharArray();
                            chars[2] = chars[3];
                            string updatedText = new string(chars);
                            millisecondPart = updatedText.Substring(0, 3);
                        }

                        if (int.Parse(millisecondPart) > 999)
                        {
                            millisecondPart = millisecondPart.Substring(0, 3);
                        }
                    }
                }

                // Only the text before the first '.' holds the time. Each part keeps its first two
                // digits, which gives the same overwrite effect: typing 5 between the digits of
                // "01" gives "051", which becomes "05". Parts that are empty or not all digits
                // stay blank, and any part after the third overwrites the seconds.
                var timeParts = timeAndNanosecondParts[0].Split(':');

                var hourPart = "";
                var minutePart = "";
                var secondPart = "";

                if (timeParts.Count() > 0)
                {
                    for (int i = 0; i < timeParts.Length; i++)
                    {
                        var t = timeParts[i];
                        if (t.All(char.IsDigit) && !string.IsNullOrEmpty(t))
                        {
                            if (t.Length > 2)
                            {
                                if (i == 0)
                                {
                                    hourPart = t.Substring(0, 2);
                                }
                                else if (i == 1)
                                {
                                    minutePart = t.Substring(0, 2);
                                }
                                else
                                {
                                    secondPart = t.Substring(0, 2);
                                }
                            }
                            else
                            {
                                if (i == 0)
                                {
                                    hourPart = t;
                                }
                                else if (i == 1)
                                {
                                    minutePart = t;
                                }
                                else
                                {
                                    secondPart = t;
                                }
                            }
                        }
                    }
                }

                // The caret moves one ahead here and is stored one back in PreviousCaretIndex, so
                // after the write below the nested TextChanged leaves it just after the typed
                // character.
                if (textBox.CaretIndex < textBox.Text.Length)
                {
                    textBox.CaretIndex++;
                }

                // Both separators are always written, even around blank parts: typing 12 into an
                // empty box yields "12::.".
                var resultStr = hourPart + ":" + minutePart + ":" + secondPart + "." + millisecondPart;
                
                if(sender == timeTextBox)
                {
                    _previousText = resultStr;
                }
                else
                {
                    _previousEndText = resultStr;
                }
              
                System.Console.WriteLine("输出字符串" + textBox.Text);
                // IsEdit is cleared before the write, so the TextChanged it raises only restores
                // the caret instead of reformatting again.
                IsEdit = false;
                if(textBox.CaretIndex > 0)
                {
                    PreviousCaretIndex = textBox.CaretIndex - 1;
                }
                textBox.Text = resultStr;

                e.Handled = true;
            }
            catch (Exception err)
            {
            }
        }

        private bool IsValidInput(string input)
        {
            // Strips every character other than digits, ':' and '.', then compares: the input is
            // valid only if nothing was removed, and an empty string counts as valid.
            var newText = Regex.Replace(input, "[^0-9:.]", "");
            if (input != newText)
            {
                return false;
            }

            return true;
        }

        public Thickness Bottom_left_Image_X
        {
            get => (Thickness)GetValue(Bottom_left_Image_X_Property);
            set => SetValue(Bottom_left_Image_X_Property, value);
        }

        public Thickness Bottom_right_Image_X
        {
            get => (Thickness)GetValue(Bottom_right_Image_X_Property);
            set => SetValue(Bottom_right_Image_X_Property, value);
        }

        public string Mask_left_X
        {
            get => (string)GetValue(Mask_left_X_Property);
            set => SetValue(Mask_left_X_Property, value);
        }

        public double Mask_right_X
        {
            get => (double)GetValue(Mask_right_X_Property);
            set => SetValue(Mask_right_X_Property, value);
        }

        public string Top_Image_X
        {
            get => (string)GetValue(Top_Image_X_Property);
            set => SetValue(Top_Image_X_Property, value);
        }


        /// <summary>
        /// Starts a drag on any of the three images; they share these handlers and are told apart
        /// by sender. Mouse capture keeps moves and the button release coming to the image even
        /// when the pointer leaves it. Both handles pause playback, but only the start handle
        /// records a grab offset, so the end handle follows the pointer position directly.
        /// </summary>
        private void bottom_left_image_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            if (e.LeftButton == MouseButtonState.Pressed)
            {
                //在图片上按下鼠标左键
                isDragging = true;
                if (sender == bottom_left_image)
                {
                    Media.Pause();
                    bottom_left_image_point = e.GetPosition(bottom_left_image);
                    bottom_left_image.CaptureMouse();
                }
                else if (sender == bottom_right_image)
                {
                    Media.Pause();
                    bottom_right_image.CaptureMouse();
                }
                else
                {
                    top_image_point = e.GetPosition(top_slider_image);
                    top_slider_image.CaptureMouse();
                }
            }
        }

        /// <summary>
        /// Moves the dragged image along the track. The pointer X is read relative to
        /// bdProgressBar, the 300-pixel track, so positions stay in track pixels wherever the image
        /// has moved; the grab offset is subtracted for the start and top images.
        /// </summary>
        private void bottom_left_image_MouseMove(object sender, MouseEventArgs e)
        {
            if (isDragging && e.LeftButton == MouseButtonState.Pressed)
            {
                var leftImage = sender == bottom_left_image ? bottom_left_image : bottom_right_image;
                var topImage = sender == top_slider_image ? top_slider_image : null;

                //这句代码可以获取鼠标指针相对于上级控件（XAML中）的偏移，但是这样偏移之后，如果你反复拖动，在拖动过程中偏移会出现错误，   
                //位置也会不正确，原因是基本上你拖动的是一个同一个控件（当然不是同一个，只是XAML代码一样），为了解决这个问题，需要判断   
                //鼠标和某个控件的偏移，这样才完美解决了控件拖动问题，基本上解决了所有可能出现的区域内拖动控件问题
                Point position = e.GetPosition(bdProgressBar);//bdProgressBar为容器控件         
                Console.WriteLine("偏移距离" + position.X.ToString());
                double offsetX;
                if (sender == bottom_left_image)
                {
                    offsetX = position.X - bottom_left_image_point.X;
                }
                else if (sender == bottom_right_image)
                {
                    offsetX = position.X;
                    Console.WriteLine("右边拖转距离" + position.X.ToString());
                }
                else
                {
                    offsetX = position.X - top_image_point.X;
                }

                if (sender == bottom_left_image)
                {
                    // The start offset is clamped to 0 through bottom_right_image_point.X - 10 and
                    // applied only while it stays more than 20 pixels left of the end margin. With
                    // the end margin at 310, an offset of 295 is ignored, while 289 is applied and
                    // gives Progress 289 / 3 ≈ 96.3.
                    if (offsetX <= 0)
                    {
                        offsetX = 0;
                    }

                    if (offsetX + 10 >= bottom_right_image_point.X)
                    {
                        offsetX = bottom_right_image_point.X - 10;
                    }

                    if (offsetX < Bottom_right_Image_X.Left - 20)
                    {
                        Bottom_left_Image_X = new Thickness(offsetX, 0, 0, 0);
                        GifSettingViewModel model = (GifSettingViewModel)DataContext;
                        // Progress is a percentage of the track, so 300 px maps to 100.
                        model.Progress = offsetX / 3;
                        model.SetPlayPosition(true);
                    }
                }
                else if (sender == bottom_right_image)
                {
                    // The end offset is clamped to 0..300 and applied only while it stays more
                    // than 20 pixels right of the start margin. Its margin is the offset plus 8,
                    // and the mask covers the rest of the track: with the start at 100, dragging
                    // to 150 gives margin 158, mask 150 and Progress 50.
                    if (offsetX <= 0)
                    {
                        offsetX = 0;
                    }
                    else if (offsetX >= 300.0)
                    {
                        offsetX = 300.0;
                    }

                    if (offsetX > Bottom_left_Image_X.Left + 20)
                    {
                        Bottom_right_Image_X = new Thickness(offsetX + 8, 0, 0, 0);
                        Mask_right_X = 300.0 - offsetX;

                        GifSettingViewModel model = (GifSettingViewModel)DataContext;
                        model.Progress = offsetX / 3;
                        model.SetPlayPosition(false);
                    }
                }
                else
                {
                    // The top image only seeks: its offset is clamped to the track and turned into
                    // Progress, with no margin change and no check against the handles.
                    if (offsetX <= 0)
                    {
                        offsetX = 0;
                    }

                    if (offsetX >= 300.0)
                    {
                        offsetX = 300.0;
                    }

                    GifSettingViewModel model = (GifSettingViewModel)DataContext;
                    model.Progress = offsetX / 3;
                    model.SetPlayPosition(true);
                }
            }
        }

        private void bottom_left_image_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            // Ends the drag and releases capture; after a handle drag, playback resumes if it is
            // paused, while the top image leaves playback as it is.
            if (e.ChangedButton == MouseButton.Left)
            {
                isDragging = false;
                if (sender == bottom_left_image)
                {
                    if (Media.IsPaused)
                    {
                        Media.Play();
                    }

                    bottom_left_image.ReleaseMouseCapture();
                }
                else if (sender == bottom_right_image)
                {
                    if (Media.IsPaused)
                    {
                        Media.Play();
                    }

                    bottom_right_image.ReleaseMouseCapture();
                }
                else
                {
                    top_slider_image.ReleaseMouseCapture();
                }
            }
        }

        private void timeTextBox_GotFocus(object sender, RoutedEventArgs e)
        {
            var textBox = sender == timeTextBox ? timeTextBox : endTimeTextBox;
            // Shows a dark caret while a time box has focus; the code that moves focus away hides
            // the caret again with a transparent brush.
            var color = (Color)ColorConverter.ConvertFromString("#333333");
            textBox.CaretBrush = new SolidColorBrush(color);
        }

        /// <summary>
        /// Commits a typed time. The text is split as in TextChanged but blank parts are filled
        /// with zeros, the total seconds become a track offset of seconds * 1000 / TimeScale, that
        /// offset is clamped against the other handle, and then the box text, the handle, Progress
        /// and the media position follow.
        /// </summary>
        private void timeTextBox_LostFocus(object sender, RoutedEventArgs e)
        {
            try
            {
                var textBox = sender == timeTextBox ? timeTextBox : endTimeTextBox;
                // 毫秒部分
                string millisecondPart = "";
                var timeAndNanosecondParts = textBox.Text.Split('.');
                if (timeAndNanosecondParts.Count() > 1)
                {
                    millisecondPart = timeAndNanosecondParts.Last();

                    if (millisecondPart.All(char.IsDigit) && !string.IsNullOrEmpty(millisecondPart))
                    {
                        if (millisecondPart.Length > 3)
                        {
                            var chars = millisecondPart.ToCharArray();
                            chars[2] = chars[3];
                            string updatedText = new string(chars);
                            millisecondPart = updatedText.Substring(0, 3);
                        }

                        if (int.Parse(millisecondPart) > 999)
                        {
                            millisecondPart = millisecondPart.Substring(0, 3);
                        }
                    }
                }

                var timeParts = timeAndNanosecondParts[0].Split(':');

                var hourPart = "";
                var minutePart = "";
                var secondPart = "";

                if (timeParts.Count() > 0)
                {
                    for (int i = 0; i < timeParts.Length; i++)
                    {
                        var t = timeParts[i];
                        // Blank parts become zeros; a blank seconds part becomes "000", which the
                        // two-digit cut turns into "00". Without a '.' the milliseconds stay
                        // blank, so "01:02:03" commits as "01:02:03.".
                        if (string.IsNullOrEmpty(t))
                        {
                            if (i == 2)
                            {
                                t = "000";
                            }
                            else
                            {
                                t = "00";
                            }
                        }

                        if (t.All(char.IsDigit) && !string.IsNullOrEmpty(t))
                        {
                            if (t.Length > 2)
                            {
                                if (i == 0)
                                {
                                    hourPart = t.Substring(0, 2);
                                }
                                else if (i == 1)
                                {
                                    minutePart = t.Substring(0, 2);
                                }
                                else
                                {
                                    secondPart = t.Substring(0, 2);
                                }
                            }
                            else
                            {
                                if (i == 0)
                                {
                                    hourPart = t;
                                }
                                else if (i == 1)
                                {
                                    minutePart = t;
                                }
                                else
                                {
                                    secondPart = t;
                                }
                            }
                        }
                    }
                }

                GifSettingViewModel model = (GifSettingViewModel)DataContext;
                var ToSetStr = hourPart + ":" + minutePart + ":" + secondPart + "." + millisecondPart;
                var seconds = CalutaionTimes(hourPart, minutePart, secondPart, millisecondPart);

                // With TimeScale 200, for example, 00:00:30.000 maps to 30 * 1000 / 200 = 150 px.
                double offsetX = seconds * 1000 / TimeScale;

                if (sender == timeTextBox)
                {
                    // A zero or negative offset resets to the very start. An offset within 10 px
                    // of the end margin is pulled back to that margin minus 10, and the text is
                    // rebuilt from offsetX * TimeScale milliseconds.
                    if (offsetX <= 0)
                    {
                        offsetX = 0;
                        ToSetStr = "00:00:00.000";
                    }

                    if (offsetX + 10 >= Bottom_right_Image_X.Left)
                    {
                        offsetX = (Bottom_right_Image_X.Left - 10);
                        var curTime = TimeSpan.FromMilliseconds(offsetX * TimeScale);
                        ToSetStr = curTime.ToString(@"hh\:mm\:ss\.fff");
                    }
                    _previousText = ToSetStr;
                }
                else
                {
                    // Past the track end, the offset becomes 300 and the text becomes the media's
                    // full duration; within 10 px of the start margin, the offset is pushed to
                    // that margin plus 10 and the text is rebuilt the same way.
                    if (offsetX >= 300.0)
                    {
                        offsetX = 300.0;
                        ToSetStr = ((TimeSpan.FromSeconds(model.CurrentMediaFile.Duration.TotalSeconds)))
                            .ToString(@"hh\:mm\:ss\.fff");
                    }

                    if (offsetX - 10 <= Bottom_left_Image_X.Left)
                    {
                        offsetX = (Bottom_left_Image_X.Left + 10);
                        var setSliderTime = TimeSpan.FromMilliseconds(offsetX * TimeScale);
                        ToSetStr = setSliderTime.ToString(@"hh\:mm\:ss\.fff");
                    }
                    _previousEndText = ToSetStr;
                }

                System.Console.WriteLine("输出字符串" + textBox.Text);
                textBox.Text = ToSetStr;
                e.Handled = true;


                // Dispatcher.Invoke given an async lambda returns at its first await, so this
                // handler finishes before the handle moves and the rest runs later on the UI
                // thread. Playback pauses, and after 200 ms the start handle, Progress and media
                // position are set; the position is Progress * duration / 100, so Progress 50 on a
                // 10 s clip seeks to 5 s. Playback resumes 200 ms later.
                if (sender == timeTextBox)
                {
                    Application.Current.Dispatcher.Invoke(async () =>
                    {
                        top_image_point.X = offsetX;
                        model.IsPlaying = false;
                        model.MediaElement.Pause();
                        await Task.Delay(200);
                        Bottom_left_Image_X = new Thickness(offsetX, 0, 0, 0);
                        model.Progress = offsetX / 3.0;
                        model.MediaElement.Position = TimeSpan.FromSeconds(model.Progress *
                            model.CurrentMediaFile.Duration.TotalSeconds / 100);
                        model.SetPlayPosition(true);
                        await Task.Delay(200);
                        model.IsPlaying = true;
                        model.MediaElement.Play();
                        FocusManager.GetFocusedElement(this);
                    });
                }
                else
                {
                    // Does the same for the end handle and its mask, but leaves the media position
                    // to SetPlayPosition(false).
                    Application.Current.Dispatcher.Invoke(async () =>
                    {
                        Bottom_right_Image_X = new Thickness(offsetX + 8, 0, 0, 0);
                        model.IsPlaying = false;
                        model.MediaElement.Pause();
                        await Task.Delay(200);
                        Mask_right_X = 300.0 - offsetX;
                        model.Progress = offsetX / 3.0;
                        model.SetPlayPosition(false);
                        await Task.Delay(200);
                        model.IsPlaying = true;
                        model.MediaElement.Play();
                    });
                }

                Application.Current.Dispatcher.Invoke(() =>
                {
                });
            }
            catch (Exception err)
            {
            }
        }


        /// <summary>
        /// Adds the parts as hours, minutes, seconds and milliseconds: "01", "02", "03", "500" give
        /// 3600 + 120 + 3 + 0.5 = 3723.5. Blank and all-zero parts are skipped, so they count as
        /// zero. Milliseconds are read as a plain number, so "5" adds 5 ms, not 500, and a
        /// non-numeric part makes double.Parse throw.
        /// </summary>
        public double CalutaionTimes(string firstsTR, string secondsTR, string thirdsTR, string lastStr)
        {
            double allSeconds = 0;

            if (!string.IsNullOrEmpty(firstsTR) && !firstsTR.Equals("00") && !firstsTR.Equals("0"))
            {
                allSeconds = double.Parse(firstsTR) * 60 * 60;
            }

            if (!string.IsNullOrEmpty(secondsTR) && !secondsTR.Equals("00") && !secondsTR.Equals("0"))
            {
                allSeconds += double.Parse(secondsTR) * 60;
            }

            if (!string.IsNullOrEmpty(thirdsTR) && !thirdsTR.Equals("00") && !thirdsTR.Equals("0"))
            {
                allSeconds += double.Parse(thirdsTR);
            }

            if (!string.IsNullOrEmpty(lastStr) && !lastStr.Equals("000") && !lastStr.Equals("00") &&
                !lastStr.Equals("0"))
            {
                allSeconds += double.Parse(lastStr) / 1000;
            }

            return allSeconds;
        }

        private void slider_DragStarted(object sender, System.Windows.Controls.Primitives.DragStartedEventArgs e)
        {
            if (sender == slider)
            {
                double value = slider.Value;
                // Remembers the volume at the moment a thumb drag starts.
                SliderPerviousValue = value;
            }
        }

        /// <summary>
        /// Commits the volume to the view model only when a drag ends, updates the percent label,
        /// and makes this value the one later clicks reset to.
        /// </summary>
        private void slider_DragCompleted(object sender, System.Windows.Controls.Primitives.DragCompletedEventArgs e)
        {
            if (sender == slider)
            {
                var value = slider.Value;
                Application.Current.Dispatcher.Invoke(() =>
                {
                    (DataContext as GifSettingViewModel).VoiceVolume =value;
                    SliderPerviousValue = slider.Value;
                    volum_Text.Text = string.Format("{0}%", slider.Value);
                });
            }
        }

        private void slider_PreviewMouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            // Runs before the slider acts on a click: it resets the slider to the last committed
            // volume, passes that value to SliderValue and refreshes the label.
            slider.Value = SliderPerviousValue;
            (DataContext as GifSettingViewModel).SliderValue = slider.Value;
            volum_Text.Text = string.Format("{0}%", slider.Value);
        }

        private void slider_ValueChanged(object sender, RoutedPropertyChangedEventArgs<double> e)
        {
            // volum_Text is declared after the slider in XAML, so it is still null when
            // InitializeComponent sets Value to 100 and this event first fires.
            if (volum_Text != null)
            {
                volum_Text.Text = string.Format("{0}%", slider.Value);
            }
        }

        #region 预览区域宽高

        private void TextBox_PreviewTextInputWidth(object sender, TextCompositionEventArgs e)
        {
            // Accepts digits only, and no 0 typed at caret position 0, which would give a leading
            // zero; the text before the key is kept in oldValue either way.
            if (!Regex.IsMatch(e.Text, "^[0-9]+$"))
            {
                e.Handled = true;
            }

            if (e.Text == "0" && (sender as TextBox).CaretIndex == 0)
            {
                e.Handled = true;
            }

            TextBox textBox = sender as TextBox;
            oldValue = textBox.Text;
        }

        private static int InsertDigit(int number, string digit, int position)
        {
            // Returns the number with the digit inserted at the given character index, so 125,
            // "7", 1 gives 1725; if the result doesn't parse, for example past int.MaxValue, the
            // original number comes back.
            string numberString = number.ToString();

            int newNumber;
            return int.TryParse(numberString.Insert(position, digit), out newNumber) ? newNumber : number;
        }

        private void TextBox_LostFocus(object sender, RoutedEventArgs e)
        {
            // Leaving the width or height box asks the view model to update its data.
            if (DataContext != null)
            {
                var model = DataContext as GifSettingViewModel;
                model?.UpdateData();
            }
        }

        /// <summary>
        /// 宽度
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void TextBox_PreviewKeyUpWidth(object sender, KeyEventArgs e)
        {
            // After Backspace the width is checked again; InvokeAsync queues the check on the
            // dispatcher, so it reads the box's text as it stands when the check runs. An empty
            // box doesn't parse and is skipped, and the check's result isn't used here.
            if (e.Key == Key.Back)
            {
                if (DataContext != null)
                {
                    object data = DataContext;
                    if (data is GifSettingViewModel model)
                    {
                        TextBox textBox = sender as TextBox;
                        textBox.Dispatcher.InvokeAsync(delegate
                        {
                            if (int.TryParse(textBox.Text, out var res))
                            {
                                model.VerifyInputWidth(res);
                            }
                        });
                    }
                }
            }
        }

        private void TextBox_WidthTextChanged(object sender, TextChangedEventArgs e)
        {
            TextBox textBox = sender as TextBox;
            if (DataContext != null)
            {
                var model = DataContext as GifSettingViewModel;
                // A width that VerifyInputWidth refuses is replaced with the text
                // LimitWidthReturnWidth returns, and that write raises this handler again with the
                // new text; text that doesn't parse, such as an empty box, is left alone.
                if (model != null && int.TryParse(textBox.Text, out var res) && !model.VerifyInputWidth(res))
                {
                    textBox.Text = model.LimitWidthReturnWidth(res);
                }
            }
        }

        private void TextBox_HeightTextChanged(object sender, TextChangedEventArgs e)
        {
            TextBox textBox = sender as TextBox;
            if (DataContext != null)
            {
                var model = DataContext as GifSettingViewModel;
                // Same as the width handler, but with the height check and height limit.
                if (model != null && int.TryParse(textBox.Text, out var res) && !model.VerifyInputHeigth(res))
                {
                    textBox.Text = model.LimitHeightReturnHeight(res);
                }
            }
        }

        private void TextBox_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {
            // Shared by the width and height boxes: non-digits and a 0 at caret position 0 are
            // blocked, so a box can never start with 0; the pre-key text goes to oldValue.
            if (!Regex.IsMatch(e.Text, "^[0-9]+$"))
            {
                e.Handled = true;
            }

            if (e.Text == "0" && (sender as TextBox).CaretIndex == 0)
            {
                e.Handled = true;
            }

            TextBox textBox = sender as TextBox;
            oldValue = textBox.Text;
        }

        /// <summary>
        /// 高度
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void TextBox_PreviewTextInputHeight(object sender, TextCompositionEventArgs e)
        {
            if (!Regex.IsMatch(e.Text, "^[0-9]+$"))
            {
                e.Handled = true;
            }

            if (DataContext != null)
            {
                var model = DataContext as GifSettingViewModel;
                if (model != null)
                {
                    TextBox textBox = sender as TextBox;
                    if (int.TryParse(textBox.Text, out var res))
                    {
                        // Predicts the height the key would produce by inserting it at the caret,
                        // and rejects the key if VerifyInputHeigth refuses that value: typing 0
                        // with the caret at 1 in "72" tests 702. An empty box doesn't parse, so no
                        // check is made.
                        int num1 = InsertDigit(res, e.Text, textBox.CaretIndex);

                        e.Handled = e.Handled || !model.VerifyInputHeigth(num1);
                    }
                }
            }
        }

        private void TextBox_PreviewKeyUpHeight(object sender, KeyEventArgs e)
        {
            // Same as the width key-up: after Backspace, the remaining height is checked once the
            // key has been applied.
            if (e.Key == Key.Back)
            {
                if (DataContext != null)
                {
                    object data = DataContext;
                    if (data is GifSettingViewModel model)
                    {
                        TextBox textBox = sender as TextBox;
                        textBox.Dispatcher.InvokeAsync(delegate
                        {
                            if (int.TryParse(textBox.Text, out var res))
                            {
                                model.VerifyInputHeigth(res);
                            }
                        });
                    }
                }
            }
        }

        /// <summary>
        /// 监听分辨率输入
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void TextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            TextBox textBox = sender as TextBox;
            // Strips non-digits, keeps a lone "0", drops leading zeros, then lets
            // LimitResolutionInput bound the value, with true marking the width box: "007a"
            // becomes "007", then "7" before the limit check. A write that changes the text raises
            // this handler again.
            textBox.Text = new string(textBox.Text.Where(char.IsDigit).ToArray());
            if ("0".Equals(textBox.Text))
            {
                return;
            }

            // 去除前导0
            if (!string.IsNullOrEmpty(textBox.Text) && textBox.Text.StartsWith("0"))
            {
                textBox.Text = textBox.Text.TrimStart('0');
            }

            if (DataContext != null)
            {
                var model = DataContext as GifSettingViewModel;
                if (model != null)
                {
                    if (textBox == resolutionWTextBox)
                    {
                        string text = model.LimitResolutionInput(textBox.Text, true);
                        textBox.Text = text;
                        return;
                    }

                    string text2 = model.LimitResolutionInput(textBox.Text);
                    textBox.Text = text2;
                }
            }
        }

        private void TextBox_LostFocus_1(object sender, RoutedEventArgs e)
        {
            if (DataContext != null)
            {
                var model = DataContext as GifSettingViewModel;
                if (model != null)
                {
                    // Sends both resolution values when either box loses focus; nothing is sent
                    // unless both boxes hold numbers.
                    if (int.TryParse(resolutionWTextBox.Text, out var resW) &&
                        int.TryParse(resolutionHTextBox.Text, out var resH))
                    {
                        model.ResolutionUpData(resW, resH);
                    }
                }
            }
        }

        private void TextBox_IsVisibleChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            // When a TextBox from EditTextBoxTemplate becomes visible, it selects all its text and
            // takes focus, so typing replaces the old value.
            if ((bool)e.NewValue)
            {
                ((TextBox)sender).SelectAll();
                ((TextBox)sender).Focus();
            }
        }

        #endregion
    }
}
