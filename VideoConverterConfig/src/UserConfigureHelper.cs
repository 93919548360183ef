/*
 * Reads and writes named values under one fixed per-user registry key that both methods share.
 */
using Microsoft.Win32;

namespace VideoConverterConfig
{
    public class UserConfigureHelper
    {
        public static void SetRegistryKey(string keyName, object keyValue)
        {
            Registry.SetValue("HKEY_CURRENT_USER\\Software\\TorlaVex\\VideoConverter", keyName, keyValue);
        }
        /// <summary>
        /// Returns null when the key or the value is absent.
        /// </summary>
        public static object GetRegistryKeyValue(string keyName)
        {
            return Registry.GetValue("HKEY_CURRENT_USER\\Software\\TorlaVex\\VideoConverter", keyName, null);
        }
    }
}
