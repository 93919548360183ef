/*
 * Shows the main window with its view model and runs the WPF application until it closes.
 */
using System.Windows;
using VideoConverter.View;
using VideoConverter.ViewModel;

namespace VideoConverter
{
    public static partial class Program
    {
        static partial void ShowMainWindow()
        {
            var app = new Application { ShutdownMode = ShutdownMode.OnMainWindowClose };
            var window = new MainWindow { DataContext = new MainWindowViewModel() };
            app.MainWindow = window;
            app.Run(window);
        }
    }
}
