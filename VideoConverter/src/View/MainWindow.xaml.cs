/*
 * The main window: the home screen with the tool entries, over which MediaFileOperationView shows
 * the chosen tool. Its view model's LoadCommand runs once the window has loaded; the menu's About
 * entry opens the company information through the view model's OpenProduct. ToastHelper's messages
 * show at the foot of the window (ToastStoryboard), from whichever thread they come.
 */
using System;
using System.Windows;
using System.Windows.Input;
using System.Windows.Media.Animation;
using VideoConverter.Help;

namespace VideoConverter.View
{
    public partial class MainWindow : Window
    {
        public MainWindow()
        {
            InitializeComponent();
            var toastStoryboard = (Storyboard)Resources["ToastStoryboard"];
            ToastHelper.Initialize(msg => Dispatcher.BeginInvoke(new Action(() => { toastText.Text = msg; toastStoryboard.Begin(this); })));
            Loaded += (s, e) => ((DataContext as ViewModel.MainWindowViewModel)?.LoadCommand as ICommand)?.Execute(null);
        }

        private void About_Click(object sender, RoutedEventArgs e)
        {
            (DataContext as ViewModel.MainWindowViewModel)?.OpenProduct();
        }
    }
}
