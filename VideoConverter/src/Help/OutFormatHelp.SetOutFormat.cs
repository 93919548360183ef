/*
 * Lets the user pick an output format: FormatSettingView opens over the main window with the
 * categories of the given media type, and the chosen format comes back, or null when the picker is
 * closed without a choice.
 */
using System.Windows;
using VideoConverter.Enums;
using VideoConverter.Model;
using VideoConverter.View;
using VideoConverter.ViewModel;

namespace VideoConverter.Help
{
    public partial class OutFormatHelp
    {
        public static MediaFormatItem SetOutFormat(MediaType mediaType)
        {
            var viewModel = new FormatSettingViewModel { MediaType = mediaType };
            var view = new FormatSettingView { DataContext = viewModel, Owner = Application.Current.MainWindow };
            view.Loaded += viewModel.Loaded;
            return view.ShowDialog() == true ? viewModel.FormatItem : null;
        }
    }
}
