/*
 * Asks the user for a folder: ShowDialog is true when one was chosen, and Folder holds it.
 */
using System.Windows.Forms;

namespace VideoConverter.Help
{
    public class SelectFolderDialog
    {
        public string Folder { get; private set; }

        public bool ShowDialog()
        {
            using (var dialog = new FolderBrowserDialog())
            {
                if (dialog.ShowDialog() != DialogResult.OK)
                    return false;
                Folder = dialog.SelectedPath;
                return true;
            }
        }
    }
}
