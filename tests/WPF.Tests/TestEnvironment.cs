// Test helpers: WPF's run-time types come from WpfShim (Mono has no WPF), the program's settings
// and ffmpeg's work folder live in a fresh temporary folder, inputs are made with ffmpeg's lavfi
// sources, and outputs are read back with ffprobe.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using Newtonsoft.Json.Linq;
using VideoConverter.FFmpeg.Util;
using VideoConverterConfig;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace WPF.Tests
{
    public abstract class WpfTest
    {
        public static readonly string Root = Path.Combine(Path.GetTempPath(), "wpf-tests-" + Process.GetCurrentProcess().Id);
        public static readonly string Out = Path.Combine(Root, "out");
        private static bool ready;

        protected WpfTest()
        {
            if (ready)
                return;
            ready = true;
            // CodeBase, not Location: xunit runs a shadow copy that has only the test assembly.
            string shim = Path.Combine(Path.GetDirectoryName(new Uri(typeof(WpfTest).Assembly.CodeBase).LocalPath), "WpfShim.dll");
            AppDomain.CurrentDomain.AssemblyResolve += (s, a) => a.Name.StartsWith("Presentation") ? Assembly.LoadFrom(shim) : null;
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Root, "config"));
            Directory.CreateDirectory(Out);
            Prepare();
        }

        private static void Prepare()
        {
            FFmpegUtil.WorkFolder = Path.Combine(Root, "work");
            ValueBase.LoadData();
            ValueBase.OutputFolderChange += () => { };
            ValueBase.UseTheChange += () => { };
            ValueBase.SetOutputFolder(Out);
        }

        /// <summary>
        /// A first start's settings, the trial's three uses unspent, for a job that spends them
        /// (the account stand-in is never VIP), whatever ran before.
        /// </summary>
        public static void FirstStart()
        {
            File.Delete(ValueBase.settingPath);
            Prepare();
        }

        private static readonly Dictionary<string, string> inputs = new Dictionary<string, string>();

        /// <summary>A file made once by ffmpeg from lavfi sources, e.g. Input("a.wav", "-f lavfi -i sine=d=2").</summary>
        public static string Input(string name, string sources)
        {
            string path;
            if (inputs.TryGetValue(name, out path))
                return path;
            path = Path.Combine(Root, "in", name);
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            Assert.Equal("", Tool("ffmpeg", $"-v error {sources} -y \"{path}\"", out _));
            return inputs[name] = path;
        }

        /// <summary>A 320x240 video with a sine tone (video stream 0, audio stream 1).</summary>
        public static string Video(double seconds) =>
            Input($"video{seconds}.mp4", $"-f lavfi -i testsrc=d={seconds}:s=320x240:r=25 -f lavfi -i sine=d={seconds} -c:v mpeg4 -c:a aac");

        /// <summary>ffprobe's format and streams of a file.</summary>
        public static JObject Probe(string path)
        {
            Assert.True(File.Exists(path), path + " was not written");
            Tool("ffprobe", $"-v error -print_format json -show_format -show_streams \"{path}\"", out string json);
            return JObject.Parse(json);
        }

        public static double Duration(JObject probe) => (double)probe["format"]["duration"];

        public static JToken Stream(JObject probe, string type)
        {
            foreach (JToken stream in probe["streams"])
                if ((string)stream["codec_type"] == type)
                    return stream;
            return null;
        }

        /// <summary>Runs ffmpeg through FFmpegUtil as the view models do; gives the exit code.</summary>
        public static int Run(string arguments, string outPath, List<TimeSpan> progress = null)
        {
            int code = int.MinValue;
            FFmpegUtil.ExecuteFFmpegCommand(arguments, outPath, (time, process) => progress?.Add(time), c => code = c).Wait();
            return code;
        }

        private static string Tool(string name, string arguments, out string output)
        {
            var start = new ProcessStartInfo(name, arguments) { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true };
            using (Process process = Process.Start(start))
            {
                var error = process.StandardError.ReadToEndAsync();
                output = process.StandardOutput.ReadToEnd();
                process.WaitForExit();
                return error.Result.Trim();
            }
        }
    }
}
