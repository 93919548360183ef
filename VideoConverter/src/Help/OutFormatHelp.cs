/*
 * The output-format data: LoadRootsFromJsonFile reads the format JSON (Model.Root: categories, their
 * formats and each format's quality choices) from a file or from the bytes the program carries
 * (Properties.Resources.format), and gives null when the text isn't such JSON. SetOutFormat, in
 * OutFormatHelp.SetOutFormat.cs, lets the user pick a format in FormatSettingView.
 */
using Newtonsoft.Json;
using System.IO;
using System.Text;
using VideoConverter.Model;

namespace VideoConverter.Help
{
    public partial class OutFormatHelp
    {
        public static Root LoadRootsFromJsonFile(string path)
        {
            return Parse(File.ReadAllText(path, Encoding.UTF8));
        }

        public static Root LoadRootsFromJsonFile(byte[] json)
        {
            return Parse(new UTF8Encoding(false).GetString(json).TrimStart('\uFEFF'));
        }

        private static Root Parse(string json)
        {
            try
            {
                Root root = JsonConvert.DeserializeObject<Root>(json);
                return root?.MediaFormats == null ? null : root;
            }
            catch (JsonException)
            {
                return null;
            }
        }
    }
}
