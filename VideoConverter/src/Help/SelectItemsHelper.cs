/*
 * Shows files in the system's file manager: Explorer opens with the first file selected; elsewhere
 * the folder that holds it opens.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;

namespace VideoConverter.Help
{
    public class SelectItemsHelper
    {
        public static void SelectFileObjects(string[] paths)
        {
            string path = paths?.FirstOrDefault(x => !string.IsNullOrEmpty(x));
            if (path == null)
                return;
            if (Environment.OSVersion.Platform == PlatformID.Win32NT)
                Process.Start("explorer.exe", File.Exists(path) ? $"/select,\"{path}\"" : $"\"{path}\"");
            else
                Process.Start("xdg-open", $"\"{(File.Exists(path) ? Path.GetDirectoryName(path) : path)}\"");
        }
    }
}
