/*
 * Tells whether a file holds well-formed JSON, so that a broken user copy of the format file is
 * passed over for the one the program carries.
 */
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System.IO;

namespace VideoConverter.Help
{
    public class JsonVerifyHelp
    {
        public static bool IsJsonFileValid(string path)
        {
            try
            {
                JToken.Parse(File.ReadAllText(path));
                return true;
            }
            catch (JsonException)
            {
                return false;
            }
            catch (IOException)
            {
                return false;
            }
        }
    }
}
