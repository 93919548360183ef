/*
 * Start of the WPF program (VideoConverterLauncher hands on to Main): the settings are loaded first, since
 * the view models read ValueBase (output folder, trial uses, language) as they are made, then the
 * interface language, then the main window is shown (Program.MainWindow.cs).
 */
using System;
using VideoConverter.Language;
using VideoConverterConfig;

namespace VideoConverter
{
    public static partial class Program
    {
        [STAThread]
        public static void Main(string[] args)
        {
            ValueBase.LoadData();
            LanguageHelper.LoadLanguage();
            ShowMainWindow();
        }

        static partial void ShowMainWindow();
    }
}
