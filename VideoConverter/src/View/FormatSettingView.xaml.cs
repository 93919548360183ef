/*
 * The output-format picker (OutFormatHelp.SetOutFormat opens it with a FormatSettingViewModel):
 * a category list, the formats of the chosen category and their qualities. Choosing a category
 * runs the view model's CateGorySelectionChangedCommand; choosing a format keeps its index in
 * SelectFileTypeIndex, which the quality buttons' FormatDetailSelectionChangedCommand reads.
 */
using System.Windows;
using System.Windows.Controls;
using VideoConverter.ViewModel;

namespace VideoConverter.View
{
    public partial class FormatSettingView : Window
    {
        public FormatSettingView()
        {
            InitializeComponent();
        }

        private void Category_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            (DataContext as FormatSettingViewModel)?.CateGorySelectionChangedCommand.Execute(null);
        }

        private void Format_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // The list is refilled when a quality is chosen; its cleared selection (-1) is not kept.
            if (DataContext is FormatSettingViewModel viewModel && lbFormat.SelectedIndex >= 0)
                viewModel.SelectFileTypeIndex = lbFormat.SelectedIndex;
        }
    }
}
