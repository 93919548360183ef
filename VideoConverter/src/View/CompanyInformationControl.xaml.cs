/*
 * The about dialog that MainWindowViewModel.OpenProduct shows over the main window; its view
 * model, CompanyInformationViewModel, is handed in by the dialog host.
 */
using System.Windows.Controls;

namespace VideoConverter.View
{
    public partial class CompanyInformationControl : UserControl
    {
        public CompanyInformationControl()
        {
            InitializeComponent();
        }
    }
}
