/*
 * The contact dialog that MainWindowViewModel.ContactUsHandler shows over the main window; it has
 * no view model, so its close button closes the dialog that hosts it.
 */
using System.Windows;
using System.Windows.Controls;

namespace VideoConverter.View
{
    public partial class ContactUsView : UserControl
    {
        public ContactUsView()
        {
            InitializeComponent();
        }

        private void BtnClose_Click(object sender, RoutedEventArgs e)
        {
            (Parent as HandyControl.Controls.Dialog)?.Close();
        }
    }
}
