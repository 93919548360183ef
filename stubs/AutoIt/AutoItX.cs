// Stand-in for AutoItX's AutoItX class (package AutoItX.Dotnet), which is not served here. Send
// types keys into the active window; it hands on to WinForms' SendKeys, whose syntax for special
// keys ({ENTER}, +, ^, !) mode 0 follows. Mode 1 sends the text raw.
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace AutoIt
{
    public static class AutoItX
    {
        public static void Send(string sendText, int mode = 0)
        {
            SendKeys.SendWait(mode == 1 ? Regex.Replace(sendText, @"[+^%~(){}\[\]]", "{$0}") : sendText);
        }
    }
}
