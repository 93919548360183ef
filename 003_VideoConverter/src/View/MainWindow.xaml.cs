/*
 * The main window: the home screen with the tool entries, over which MediaFileOperationView shows
 * the chosen tool. Its view model's LoadCommand runs once the window has loaded; the menu's About
 * entry opens the company information through the view model's OpenProduct.
 */
using System.Windows;
using System.Windows.Input;

namespace VideoConverter.View
{
    public partial class MainWindow : Window
    {
        public MainWindow()
        {
            InitializeComponent();
            Loaded += (s, e) => ((DataContext as ViewModel.MainWindowViewModel)?.LoadCommand as ICommand)?.Execute(null);
        }

        private void About_Click(object sender, RoutedEventArgs e)
        {
            (DataContext as ViewModel.MainWindowViewModel)?.OpenProduct();
        }
    }
}
