/*
 * Runs ValueBase's settings load and save against a fresh settings folder in each test, and runs
 * the registry helper against the current user's hive. ValueBase keeps its state in statics, and
 * its folder is chosen through a process-wide environment variable, so the assembly attribute runs
 * the tests one at a time. The tests expect LoadData to create the file when it is absent, to keep
 * the values found in it, to fill in and write back the fields it lacks, and to start from
 * defaults when the file can't be read.
 */
using System;
using System.IO;
using System.Reflection;
using Microsoft.Win32;
using VideoConverterConfig;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace CS.Tests
{
    /// <summary>
    /// ValueBase keeps its file under the user's application data, which Mono takes from
    /// XDG_CONFIG_HOME: each test points it at a folder of its own.
    /// </summary>
    public class SettingsTests
    {
        /// <summary>
        /// A GUID in "N" form (32 hex digits, no hyphens) gives each call a folder that no other
        /// test uses; the path returned is where ValueBase's file is expected inside that folder.
        /// </summary>
        private static string NewConfigHome()
        {
            var home = Path.Combine(Path.GetTempPath(), "cs-tests-" + Guid.NewGuid().ToString("N"));
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", home);
            return Path.Combine(home, "VideoConverter", "setting.xml");
        }

        [Fact]
        public void LoadData_CreatesThenRereadsSettings_AndChangesPersist()
        {
            var file = NewConfigHome();
            // With no file yet, LoadData is expected to write one and to start the use count at 0.
            ValueBase.LoadData();
            Assert.True(File.Exists(file));
            Assert.Equal(0, ValueBase.UseThe);

            var output = Path.Combine(Path.GetDirectoryName(file), "out");
            int folderEvents = 0, useEvents = 0;
            // The counters show how often each static event fires: once for the folder and once
            // for each use.
            Action onFolder = () => folderEvents++, onUse = () => useEvents++;
            ValueBase.OutputFolderChange += onFolder;
            ValueBase.UseTheChange += onUse;
            try
            {
                ValueBase.SetOutputFolder(output);
                ValueBase.SetNumberUses();
                ValueBase.SetNumberUses();
                ValueBase.SetLanguage("fr");
            }
            finally
            {
                // The handlers are removed in finally because the events are static and would
                // otherwise outlive this test.
                ValueBase.OutputFolderChange -= onFolder;
                ValueBase.UseTheChange -= onUse;
            }
            // SetOutputFolder is expected to create the folder as well as store it.
            Assert.True(Directory.Exists(output));
            Assert.Equal(1, folderEvents);
            Assert.Equal(2, useEvents);

            // A second LoadData reads the file back, so each value must already have been written
            // when it was set; SetLanguage fired neither counted event.
            ValueBase.LoadData();
            Assert.Equal(output, ValueBase.OutputFolder);
            Assert.Equal("fr", ValueBase.Language);
            Assert.Equal(2, ValueBase.UseThe);
        }

        [Fact]
        public void LoadData_FillsFieldsMissingFromTheFile()
        {
            var file = NewConfigHome();
            Directory.CreateDirectory(Path.GetDirectoryName(file));
            // The file names only UseThe; every other field must come from LoadData.
            File.WriteAllText(file, "<?xml version=\"1.0\"?><Setting><UseThe>3</UseThe></Setting>");

            ValueBase.LoadData();

            Assert.Equal(3, ValueBase.UseThe);
            Assert.Equal(Path.GetDirectoryName(file), ValueBase.ProjectFileFolder);
            Assert.False(string.IsNullOrEmpty(ValueBase.OutputFolder));
            Assert.NotNull(ValueBase.Language);
            Assert.Contains("<OutputFolder>", File.ReadAllText(file));
        }

        [Fact]
        public void LoadData_OfAnUnreadableFile_StartsWithDefaults()
        {
            var file = NewConfigHome();
            Directory.CreateDirectory(Path.GetDirectoryName(file));
            File.WriteAllText(file, "not a settings file");
            // as at the program's start, before any settings were read
            typeof(ValueBase).GetField("setting", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, null);

            // With the static cleared, LoadData has no earlier settings to fall back on and must
            // build its defaults from nothing.
            ValueBase.LoadData();

            Assert.Equal(Path.GetDirectoryName(file), ValueBase.ProjectFileFolder);
            Assert.NotNull(ValueBase.Language);
        }

        [Fact]
        public void RegistryHelper_KeepsValues()
        {
            UserConfigureHelper.SetRegistryKey("cs_tests_value", "kept");
            try
            {
                Assert.Equal("kept", UserConfigureHelper.GetRegistryKeyValue("cs_tests_value"));
            }
            finally
            {
                // OpenSubKey gives null when the key is absent, which is why ?. is used, and
                // DeleteValue with false does not throw on a missing value, so the cleanup also
                // passes when the set failed.
                using (var key = Registry.CurrentUser.OpenSubKey(@"Software\TorlaVex\VideoConverter", true))
                    key?.DeleteValue("cs_tests_value", false);
            }
        }
    }
}
