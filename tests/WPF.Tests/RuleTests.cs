// The rules the jobs rest on: progress parsing, a failing ffmpeg run, output names that don't
// overwrite, the output-format data and its fallback, the interface language and its fallback,
// and the start's settings.
using System;
using System.IO;
using System.Linq;
using System.Xml.Serialization;
using VideoConverter;
using VideoConverter.Enums;
using VideoConverter.FFmpeg.Util;
using VideoConverter.Help;
using VideoConverter.Language;
using VideoConverter.Utils;
using VideoConverter.ViewModel;
using VideoConverterConfig;
using Xunit;

namespace WPF.Tests
{
    /// <summary>
    /// Each test changes shared static state: the language, ValueBase's settings and files under
    /// Out. The base constructor sets these up on the first run only, and the assembly turns off
    /// parallel tests, so every test resets what it changed.
    /// </summary>
    public class RuleTests : WpfTest
    {
        [Fact]
        public void Progress_ReadsOutTimeAndSkipsTheRest()
        {
            // 00:01:02.500000 reads as 60 + 2 + 0.5 = 62.5 seconds.
            Assert.True(FFmpegUtil.TryParseProgress("out_time=00:01:02.500000", out TimeSpan time));
            Assert.Equal(TimeSpan.FromSeconds(62.5), time);
            // An out_time that is N/A or negative gives false, so no progress is reported for it.
            Assert.False(FFmpegUtil.TryParseProgress("out_time=N/A", out _));
            Assert.False(FFmpegUtil.TryParseProgress("out_time=-577014:32:22.775808", out _));
            // Only the out_time key is read; out_time_ms and other progress lines give false even
            // when they hold a number.
            Assert.False(FFmpegUtil.TryParseProgress("out_time_ms=1500000", out _));
            Assert.False(FFmpegUtil.TryParseProgress("progress=end", out _));
        }

        [Fact]
        public void FailingFFmpeg_IsReportedAsFailed()
        {
            string outPath = Path.Combine(Out, "never.mp4");
            // Run starts the code at int.MinValue and takes the real one from the exit callback. A
            // missing input makes ffmpeg exit nonzero.
            Assert.NotEqual(0, Run($"-hide_banner -loglevel warning -progress pipe:1 -i \"{Path.Combine(Root, "missing.mp4")}\" \"{outPath}\" -y", outPath));
            Assert.False(File.Exists(outPath));
            // GetVideoInfo gives null for a missing file and for an audio-only file with no video
            // stream.
            Assert.Null(FFmpegUtil.GetVideoInfo(Path.Combine(Root, "missing.mp4")).Result);
            Assert.Null(FFmpegUtil.GetVideoInfo(Input("tone1.wav", "-f lavfi -i sine=d=1")).Result);
        }

        [Fact]
        public void OutputNames_DoNotOverwrite()
        {
            string folder = Path.Combine(Out, "names");
            Directory.CreateDirectory(folder);
            // No a.mp4 exists yet, so the name is kept as it is.
            string first = FileFomatHelper.DuplicateNameVerify(Path.Combine(folder, "a"), ".mp4");
            Assert.Equal(Path.Combine(folder, "a.mp4"), first);
            File.WriteAllText(first, "");
            File.WriteAllText(Path.Combine(folder, "a_1.mp4"), "");
            // With a.mp4 and a_1.mp4 present, the counter skips to _2.
            Assert.Equal(Path.Combine(folder, "a_2.mp4"), FileFomatHelper.DuplicateNameVerify(Path.Combine(folder, "a"), ".mp4"));

            // b.png goes in Out, the output folder the base class set, so ConfigNoExitFileName
            // returns b_1.png for it. c.png is absent there and stays unchanged.
            File.WriteAllText(Path.Combine(Out, "b.png"), "");
            Assert.Equal("b_1.png", TransPathUntil.ConfigNoExitFileName("b.png"));
            Assert.Equal("c.png", TransPathUntil.ConfigNoExitFileName("c.png"));
        }

        [Fact]
        public void FormatData_TheProgramsOwnUnlessAValidUserFile()
        {
            string userFile = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "VideoConvertData", "format.json");
            Directory.CreateDirectory(Path.GetDirectoryName(userFile));
            // Other tests change the language, so set a known one before loading formats.
            LanguageHelper.LanguageSetting("en-US");

            // Truncated JSON fails validation. The view model then uses the program's own list,
            // which has only the Recent and Audio categories and exactly the AudioFormats entries.
            File.WriteAllText(userFile, "{ \"MediaFormats\": [ broken");
            Assert.False(JsonVerifyHelp.IsJsonFileValid(userFile));
            var audio = new FormatSettingViewModel { MediaType = MediaType.Audio };
            audio.Loaded(null, null);
            Assert.Equal("Recent,Audio", string.Join(",", audio.FormatsCategorys));
            Assert.Equal(FileFomatHelper.AudioFormats.Count, audio.Formats.Count);
            // Format names are lower-cased before being compared with AudioFormats.
            Assert.All(audio.Formats, f => Assert.Contains(f.Foramt.ToLower(), FileFomatHelper.AudioFormats));
            Assert.Contains(audio.Formats[0].FormatDetailInfos, d => d.IsOriginalQuality && d.SoundQuality.Contains("原始"));

            // A valid user file replaces the whole built-in list, so only its one MKV format and
            // no SelfMedia category remain.
            File.WriteAllText(userFile, "{\"MediaFormats\":[{\"Category\":\"Video\",\"Formats\":[{\"Foramt\":\"MKV\",\"FormatDetailInfos\":[{\"SoundQuality\":\"640x360\"}]}]}]}");
            var video = new FormatSettingViewModel { MediaType = MediaType.Video };
            video.Loaded(null, null);
            Assert.Equal("MKV", video.Formats.Single().Foramt);
            Assert.DoesNotContain(FormatCategory.SelfMedia, video.FormatsCategorys);
            // Deleting the file gives later tests the built-in data.
            File.Delete(userFile);

            // A JSON array root and an object with no MediaFormats both give null.
            Assert.Null(OutFormatHelp.LoadRootsFromJsonFile(System.Text.Encoding.UTF8.GetBytes("[1, 2]")));
            Assert.Null(OutFormatHelp.LoadRootsFromJsonFile(System.Text.Encoding.UTF8.GetBytes("{}")));
        }

        [Fact]
        public void Language_FollowsTheSettingAndFallsBackToEnglish()
        {
            // LanguageSetting raises LanguageEvent on each call, so the three calls below give 3.
            int raised = 0;
            Action count = () => raised++;
            LanguageHelper.LanguageEvent += count;
            try
            {
                // "zh" is widened to zh-CN and written into SettingService.
                LanguageHelper.LanguageSetting("zh");
                Assert.Equal("zh-CN", LanguageHelper.Getlanguage);
                Assert.Equal("合并失败", LanguageHelper.GetValue("MergeFailure"));
                Assert.Equal("zh-CN", SettingService.Instance.Language);

                // fr-FR is kept as the language, but its values come from the English text.
                LanguageHelper.LanguageSetting("fr-FR");
                Assert.Equal("fr-FR", LanguageHelper.Getlanguage);
                Assert.Equal("The merge failed", LanguageHelper.GetValue("MergeFailure"));

                // it-IT is not supported, so the language becomes en-US. An unknown key comes back
                // as the key itself.
                LanguageHelper.LanguageSetting("it-IT");
                Assert.Equal("en-US", LanguageHelper.Getlanguage);
                Assert.Equal("NoSuchKey", LanguageHelper.GetValue("NoSuchKey"));
                Assert.Equal(3, raised);
            }
            finally
            {
                // Unsubscribing keeps the counter from outliving this test.
                LanguageHelper.LanguageEvent -= count;
            }
        }

        /// <summary>
        /// Program.Main loads the saved settings and their language before it makes the window,
        /// whose view models read them: the output folder, the trial uses left, the VIP state.
        /// </summary>
        [Fact]
        public void Start_LoadsTheSettingsBeforeTheWindowAndItsViewModels()
        {
            string folder = Path.Combine(Root, "saved-out");
            var xml = new XmlSerializer(typeof(Setting));
            Setting saved;
            // The settings file on disk is rewritten so that Program.Main reads this output folder
            // and "zh".
            using (var file = File.OpenRead(ValueBase.settingPath))
                saved = (Setting)xml.Deserialize(file);
            saved.OutputFolder = folder;
            saved.Language = "zh";
            using (var file = File.Create(ValueBase.settingPath))
                xml.Serialize(file, saved);
            // English is set beforehand, so zh-CN afterwards can only come from Main loading the
            // file.
            LanguageHelper.LanguageSetting("en-US");
            try
            {
                // Mono has no WPF: the start stops where it makes the application.
                Exception noWindow = Record.Exception(() => Program.Main(new string[0]));
                Assert.IsType<TypeLoadException>(noWindow);
                Assert.Contains("System.Windows.Application", noWindow.Message);

                Assert.Equal(folder, ValueBase.OutputFolder);
                Assert.Equal("zh-CN", LanguageHelper.Getlanguage);
                var main = new MainWindowViewModel();
                Assert.False(main.IsVip);
                Assert.Equal("开通VIP", main.VipTitle);
                var convert = new VideoConvertViewModel();
                Assert.Equal(folder, convert.TargetOutPath);
                // The trials left are 3 minus the uses already spent in the saved settings.
                Assert.Equal(3 - saved.UseThe, convert.NumberTrials);
            }
            finally
            {
                // Restore the output folder and English for the tests that follow.
                ValueBase.SetOutputFolder(Out);
                ValueBase.SetLanguage("en-US");
                LanguageHelper.LoadLanguage();
            }
        }
    }
}
