/*
 * Keeps the application's settings in one static Setting object, backed by setting.xml in a folder
 * under the user's roaming application data. LoadData must run first: it creates the folder, loads
 * or creates the file, fills any empty fields with defaults and writes the result back. The
 * properties and setters read setting directly and fail while it is still null. Each setter
 * changes one field, raises its event where one exists, then rewrites the whole file through Save;
 * Read does the reverse with the same XmlSerializer type.
 */
using System;
using System.Globalization;
using System.IO;
using System.Xml.Serialization;

namespace VideoConverterConfig
{
    public class ValueBase
    {
        public static string settingPath;
        private static Setting setting;
        public static event Action OutputFolderChange;
        public static event Action UseTheChange;

        public static string ProjectFileFolder
        {
            get { return setting.ProjectFileFolder; }
        }

        public static void LoadData()
        {

            try
            {
                string configPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "VideoConverter");
                settingPath = Path.Combine(configPath, "setting.xml");
                if (!Directory.Exists(configPath))
                {
                    Directory.CreateDirectory(configPath);
                }

                // Path.Combine with a single path returns it unchanged, so the default output
                // folder is the Desktop folder itself.
                string defaultOutputFolder = Path.Combine(new[] {Environment.GetFolderPath(Environment.SpecialFolder.Desktop)});

                if (!File.Exists(settingPath))
                {
                    setting = new Setting()
                    {
                        ProjectFileFolder = configPath,
                        OutputFolder = defaultOutputFolder,
                        UseThe = 0,
                        Language = CultureInfo.CurrentCulture.TwoLetterISOLanguageName
                    };
                    Save();

                }
                else
                {
                    setting = Read();
                    if (string.IsNullOrEmpty(setting.ProjectFileFolder))
                    {
                        setting.ProjectFileFolder = configPath;
                    }
                    if (string.IsNullOrEmpty(setting.OutputFolder))
                    {
                        setting.OutputFolder = defaultOutputFolder;
                    }
                    if (string.IsNullOrEmpty(setting.Language))
                    {
                        setting.Language = CultureInfo.CurrentCulture.TwoLetterISOLanguageName;
                    }

                    // Saved even when nothing was filled in, so any defaults applied above reach
                    // the file.
                    Save();
                }
            }
            catch (Exception e)
            {
                // Any failure while creating the folder, reading or saving ends up here. A setting
                // that was already read is kept as it is; otherwise the first-run defaults are
                // used in memory only, and nothing is written.
                if (setting == null)
                {
                    setting = new Setting()
                    {
                        ProjectFileFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "VideoConverter"),
                        OutputFolder = Environment.GetFolderPath(Environment.SpecialFolder.Desktop),
                        UseThe = 0,
                        Language = CultureInfo.CurrentCulture.TwoLetterISOLanguageName
                    };
                }

            }
        }

        private static void Save()
        {
            // File.Create truncates an existing file, so each save replaces the whole document
            // with the current setting.
            using (var fileStream = File.Create(settingPath))
            {
                var xmlSerializer = new XmlSerializer(typeof(Setting));
                xmlSerializer.Serialize(fileStream, setting);
            }
        }

        /// <summary>
        /// Creates the folder if needed, then stores it and raises OutputFolderChange before
        /// saving, so handlers see the new value even if the save then throws.
        /// </summary>
        public static void SetOutputFolder(string folder)
        {
            if (!Directory.Exists(folder))
            {
                Directory.CreateDirectory(folder);
            }
            setting.OutputFolder = folder;
            OutputFolderChange.Invoke();
            Save();
        }

        public static void SetNumberUses()
        {
            // Adds one to the stored count; for example, 4 becomes 5. UseTheChange subscribers are
            // told, then the file is rewritten.
            setting.UseThe = setting.UseThe + 1;
            UseTheChange.Invoke();
            Save();
        }

        private static Setting Read()
        {
            using (var fileStream = File.OpenRead(settingPath))
            {
                var xmlSerializer = new XmlSerializer(typeof(Setting));
                return (Setting)xmlSerializer.Deserialize(fileStream);
            }
        }

        /// <summary>
        /// Stores the string as given, without checking it, and raises no event.
        /// </summary>
        public static void SetLanguage(string argLanguage)
        {
            setting.Language = argLanguage;
            Save();
        }

        public static string Language
        {
            get { return setting.Language; }
        }
        public static int UseThe
        {
            get { return setting.UseThe; }
        }
        public static string OutputFolder
        {
            get { return setting.OutputFolder; }
        }
    }

    [Serializable]
    public class Setting
    {
        public string ProjectFileFolder { get; set; }
        public string OutputFolder { get; set; }
        public int UseThe { get; set; }
        public string Language { get; set; }
    }

    public enum SettingEnum
    {
        ProjectFileFolder,
    }
}
