/*
 * Builds a time entry from four TextBoxes for hours, minutes, seconds and milliseconds, laid out
 * in a WrapPanel with ':', ':' and '.' TextBlocks between them. Key and text handlers keep digits
 * only, trim each box to its width and move focus between boxes. When focus leaves the whole
 * control, the boxes are read back as one string and parsed with the same pattern used for
 * incoming Time values. The parts are padded, stored in Time and then announced through
 * InputCompletedEvent. Setting Time from outside parses it the same way and refills the boxes.
 */
using System;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Animation;

namespace VideoConverter.Controls;

/// <summary>
/// 剪辑时间输入框,可输入,以:来将单个输入框分割
/// </summary>
internal class TimeClipEditBox : UserControl
{
    public static readonly DependencyProperty TimeProperty =
        DependencyProperty.Register(nameof(Time), typeof(string), typeof(TimeClipEditBox),
            new PropertyMetadata(null, TimePropertyChangedCallback));

    private readonly Border border;
    /// <summary>
    /// Children alternate TextBox and separator, so the boxes sit at indexes 0, 2, 4 and 6, and the
    /// handlers step by two to reach a neighbouring box.
    /// </summary>
    private readonly Panel panel;

    public string Time
    {
        get => (string)GetValue(TimeProperty);
        set => SetValue(TimeProperty, value);
    }

    private static void TimePropertyChangedCallback(DependencyObject d, DependencyPropertyChangedEventArgs e)
    {
        if (d is TimeClipEditBox touchableUserControl && e.NewValue != null)
            touchableUserControl.OnTimePropertyChanged(e.NewValue.ToString());
    }

    protected virtual void OnTimePropertyChanged(string newValue)
    {
        // Every part is optional and the separators may be missing, so '1:5' gives hours 01,
        // minutes 05, seconds 00 and milliseconds 000. Group 1 is \d{0,2}, so it always succeeds
        // on a match, and an empty value is padded to 00.
        var pattern = @"^(\d{0,2}):?(\d{1,2})?:?(\d{1,2})?\.?(\d{1,3})?$";
        var match = Regex.Match(newValue, pattern);

        if (match.Success)
        {
            // Hours will be the first group, defaulting to "00" if not provided
            var hours = match.Groups[1].Success ? match.Groups[1].Value.PadLeft(2, '0') : "00";
            // Minutes will be the second group, defaulting to "00" if not provided
            var minutes = match.Groups[2].Success ? match.Groups[2].Value.PadLeft(2, '0') : "00";
            // Seconds will be the third group, defaulting to "00" if not provided
            var seconds = match.Groups[3].Success ? match.Groups[3].Value.PadLeft(2, '0') : "00";


            // Milliseconds will be the fourth group, 1 to 3 digits, defaulting to "000" if not provided
            var milliseconds = match.Groups[4].Success ? match.Groups[4].Value.PadLeft(3, '0') : "000";

            // 重新计算时间,选找所有控件
            var textBoxe = panel.Children.OfType<TextBox>().ToList();
            // Writing the boxes raises their TextChanged handlers, which trim the text and may
            // move focus.
            if (textBoxe.Count() == 4)
            {
                textBoxe[0].Text = hours;
                textBoxe[1].Text = minutes;
                textBoxe[2].Text = seconds;
                textBoxe[3].Text = milliseconds;
            }
        }
        else
        {
            Console.WriteLine("未匹配到时间格式");
        }
    }

    /// <summary>
    ///     输入完成后,返回按Glob处理完成的时间格式
    /// </summary>
    public event EventHandler<string> InputCompletedEvent;

    public TimeClipEditBox()
    {
        var normalBrush = (Brush)new BrushConverter().ConvertFromString("#E0E0E0");
        var mouseMoverbrush = (Brush)new BrushConverter().ConvertFromString("#E0E0E0");

        border = new Border
        {
            Width = 110,
            Height = 30,
            BorderThickness = new Thickness(1),
            CornerRadius = new CornerRadius(5),
            BorderBrush = normalBrush
        };

        border.MouseEnter += (sender, e) => { border.BorderBrush = mouseMoverbrush; };
        border.MouseLeave += (sender, e) => { border.BorderBrush = normalBrush; };

        panel = new WrapPanel();
        panel.VerticalAlignment = VerticalAlignment.Center;

        // The loop adds, in order, a box, then ':' and a box twice, then '.' and the wider
        // millisecond box, giving seven children.
        for (var i = 0; i < 4; i++)
        {
            var tb = new TextBox();
            tb.Style = null;
            tb.ContextMenu = null;
            tb.Height = 25;
            tb.BorderThickness = new Thickness(0);
            tb.Padding = new Thickness(2);
            tb.TextChanged += TextBox_TextChanged;
            tb.VerticalContentAlignment = VerticalAlignment.Center;
            tb.PreviewKeyDown += TextBox_PreviewKeyDown;
            tb.PreviewKeyUp += TextBox_PreviewKeyUp;
            if (i < 3)
            {
                tb.Width = 22;

                if (i == 1 || i == 2)
                {
                    var textBlock = new TextBlock();
                    textBlock.VerticalAlignment = VerticalAlignment.Center;
                    textBlock.Text = ":";
                    panel.Children.Add(textBlock);
                }
            }
            else
            {
                tb.Width = 30;
                var textBlock = new TextBlock();
                textBlock.VerticalAlignment = VerticalAlignment.Center;
                textBlock.Text = ".";
                panel.Children.Add(textBlock);
            }

            panel.Children.Add(tb);
        }

        border.Child = panel;
        Content = border;

        LostFocus += TimeClipEditBox_LostFocus;
    }

    private void TimeClipEditBox_LostFocus(object sender, RoutedEventArgs e)
    {
        // Moving from one box to another also raises LostFocus here; the input is finalized only
        // when keyboard focus is outside every box.
        if (IsKeyboardFocusWithin == false)
        {
            // Concatenating boxes and separators rebuilds text such as '1:2:3.45', which the
            // pattern parses into 01, 02, 03 and 045.
            var stringTemp = "";
            foreach (var item in panel.Children)
                if (item is TextBox textBox) // 如果 item 是 TextBox 类型
                    stringTemp += textBox.Text;
                else if (item is TextBlock textBlock) // 如果 item 是 TextBlock 类型
                    stringTemp += textBlock.Text;

            var pattern = @"^(\d{0,2}):?(\d{1,2})?:?(\d{1,2})?\.?(\d{1,3})?$";
            var match = Regex.Match(stringTemp, pattern);

            if (match.Success)
            {
                // Hours will be the first group, defaulting to "00" if not provided
                var hours = match.Groups[1].Success ? match.Groups[1].Value.PadLeft(2, '0') : "00";
                // Minutes will be the second group, defaulting to "00" if not provided
                var minutes = match.Groups[2].Success ? match.Groups[2].Value.PadLeft(2, '0') : "00";
                // Seconds will be the third group, defaulting to "00" if not provided
                var seconds = match.Groups[3].Success ? match.Groups[3].Value.PadLeft(2, '0') : "00";


                // Milliseconds will be the fourth group, 1 to 3 digits, defaulting to "000" if not provided
                var milliseconds = match.Groups[4].Success ? match.Groups[4].Value.PadLeft(3, '0') : "000";


                // Time is set before the boxes are rewritten and before the event fires, so its
                // change callback has already refilled the boxes and handlers read the normalized
                // value.
                Time = StringFormat(hours, minutes, seconds, milliseconds);

                // 重新计算时间,选找所有控件
                var textBoxe = panel.Children.OfType<TextBox>().ToList();
                if (textBoxe.Count() == 4)
                {
                    textBoxe[0].Text = hours;
                    textBoxe[1].Text = minutes;
                    textBoxe[2].Text = seconds;
                    textBoxe[3].Text = milliseconds;
                }

                Console.WriteLine($"Hours: {hours}, Minutes: {minutes}, Seconds: {seconds}, Milliseconds: {milliseconds}");

                // 这里等处理好触发
                InputCompletedEvent?.Invoke(this, Time);
            }
            else
            {
                // When the pattern fails, Time falls back to 00:00:00.000, and if that differs
                // from the current Time the change callback resets the boxes; InputCompletedEvent
                // is not raised.
                Time = new TimeSpan().ToString(@"hh\:mm\:ss\.fff");
                Console.WriteLine("未匹配到时间格式");
            }
        }
    }

    private void TextBox_TextChanged(object sender, TextChangedEventArgs e)
    {
        var textBox = sender as TextBox;
        var textTemp = textBox.Text;
        var index = panel.Children.IndexOf(textBox);
        // The index tells TextShowLimit which width applies; setting the trimmed text raises
        // TextChanged again, and that second pass finds the text within limits.
        textBox.Text = TextShowLimit(textTemp, index, textBox.CaretIndex);

        if (textBox.IsKeyboardFocused && textBox.Text.Length == (index <= 4 ? 2 : 3))
        {
            // Forward focus moves two children ahead, skipping the separator; from the millisecond
            // box at index 6 the check fails because there are only seven children.
            if (index + 2 <= panel.Children.Count)
                FocusManager.SetFocusedElement(this, panel.Children[index + 2]);
        }
        else if (string.IsNullOrEmpty(textBox.Text) && index >= 2)
        {
            var tb = (TextBox)panel.Children[index - 2];
            FocusManager.SetFocusedElement(this, tb);
            tb.SelectionStart = tb.Text.Length; // 设置光标位置
        }
    }

    private string TextShowLimit(string text, int index, int caretIndex)
    {
        try
        {
            // Indexes 0, 2 and 4 are the two-digit boxes; only the millisecond box at 6 gets three
            // digits.
            if (index <= 4)
            {
                // 小时,分,秒
                if (text.Length > 2)
                {
                    // A third digit keeps the two digits ending at the caret: '12' with '3' typed
                    // at the end is '123' with caret 3, giving Substring(1, 2) = '23'; typed at
                    // the start, caret 1 keeps '12'.
                    if (caretIndex <= 2)
                        text = text.Substring(0, 2);
                    else
                        text = text.Substring(caretIndex - 2, 2);
                }
            }
            else
            {
                // 毫秒
                if (text.Length > 3)
                {
                    // Milliseconds work the same way: '1234' with caret 4 becomes '234'.
                    if (caretIndex <= 3)
                        text = text.Substring(0, 3);
                    else
                        text = text.Substring(caretIndex - 3, 3);
                }
            }
        }
        catch (Exception)
        {
        }

        // If Substring throws, the catch leaves the text as typed.
        return text;
    }

    /// <summary>
    /// Only top-row and keypad digits, Delete, Backspace and the left and right arrows pass; every
    /// other key, Tab included, is marked handled so the box never receives it.
    /// </summary>
    private void TextBox_PreviewKeyDown(object sender, KeyEventArgs e)
    {
        // 只允许数字键和小键盘的数字键
        if ((e.Key >= Key.D0 && e.Key <= Key.D9) || (e.Key >= Key.NumPad0 && e.Key <= Key.NumPad9) ||
            e.Key == Key.Delete || e.Key == Key.Back || e.Key == Key.Left || e.Key == Key.Right)
        {
        }
        else
        {
            e.Handled = true;
        }
    }

    private void TextBox_PreviewKeyUp(object sender, KeyEventArgs e)
    {
        var textBox = sender as TextBox;
        var index = panel.Children.IndexOf(textBox);

        //退格键和删除键则响应,往前移动
        if (e.Key == Key.Delete || e.Key == Key.Back)
            if (string.IsNullOrEmpty(textBox.Text) || textBox.CaretIndex == 0)
                if (index >= 2)
                {
                    // Key-up runs after the deletion, so an emptied box or a caret at its start
                    // sends focus to the previous box with the caret at its end.
                    var tb = (TextBox)panel.Children[index - 2];
                    FocusManager.SetFocusedElement(this, tb);
                    tb.SelectionStart = tb.Text.Length; // 设置光标位置
                }
    }

    /// <summary>
    ///     格式化输出
    /// </summary>
    public string StringFormat(string hours, string minutes, string seconds, string milliseconds)
    {
        // The arguments are strings, so they are inserted as given and the caller's padding sets
        // each width, giving for example 01:02:03.045.
        return string.Format("{0:D2}:{1:D2}:{2:D2}.{3:D2}", hours, minutes, seconds, milliseconds);
    }
}
