// One test a job of the WPF program, through its view models where they load under Mono, else the
// code they call (ConvertHelp, Video2TransHelp), then FFmpegUtil, on inputs made with ffmpeg;
// outputs read back with ffprobe.
// The account stand-in is not VIP, so the trial's watermark and length limits apply.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using Newtonsoft.Json.Linq;
using VideoConverter.Enums;
using VideoConverter.FFmpeg.Util;
using VideoConverter.Help;
using VideoConverter.Model;
using VideoConverter.ViewModel;
using VideoConverterConfig;
using Xunit;

namespace WPF.Tests
{
    /// <summary>
    /// Each test builds its rows the way the named screen loads them, runs that screen's step or
    /// argument builder, and reads the written file back. Outputs go under Out, and several tests
    /// work out the expected output path before the run so that it names the file the run writes.
    /// </summary>
    public class JobTests : WpfTest
    {
        /// <summary>A row as the tool lists load it (BaseConverViewModel/VideoConvertViewModel).</summary>
        private static MediaFileModel Loaded(string path, string outFormat, string soundQuality = null)
        {
            // Both probes are waited on synchronously through Result. The video info may be null
            // for an audio-only file, so duration and bit rate then come from the audio probe; a
            // file that neither probe reads fails here with a null reference.
            VideoInfo info = FFmpegUtil.GetVideoInfo(path).Result;
            AudioInfo audio = FFmpegUtil.GetAudioInfo(path).Result;
            TimeSpan duration = info?.Duration ?? audio.Duration;
            // The out format goes in Foramt, and for video rows the frame size, such as "160x120",
            // goes in SoundQuality; ClipInfo spans the whole file, from 0 to 2 s for Video(2).
            return new MediaFileModel
            {
                FilePath = path,
                FileFormat = Path.GetExtension(path).TrimStart('.').ToUpper(),
                OutFileName = Path.GetFileNameWithoutExtension(path),
                Resolution = info?.Resolution,
                Duration = duration,
                BitRate = info != null ? info.BitRate : audio.BitRate,
                ClipInfo = new VideoClipInfo { StartTime = TimeSpan.Zero, EndTime = duration, StartToEnd = duration },
                MediaFormatItem = new MediaFormatItem { Foramt = outFormat, SoundQuality = soundQuality },
            };
        }

        /// <summary>
        /// The audio screens' own run (BaseConverViewModel.ToFFMpegConvert, which the convert and
        /// extract commands reach): the trial keeps two thirds of a file over 10 s.
        /// </summary>
        private static ConvertState ConvertAudio(MediaFileModel model, ConvertType type)
        {
            // AudioToConvert runs through AudioConverViewModel, and any other type through
            // VideoExtractViewModel; Wait blocks until the conversion ends, and the outcome is
            // read from the row's ConvertState.
            BaseConverViewModel screen = type == ConvertType.AudioToConvert ? (BaseConverViewModel)new AudioConverViewModel() : new VideoExtractViewModel();
            screen.ToFFMpegConvert(model).Wait();
            return model.ConvertState;
        }

        /// <summary>A view model's own private step, as its command reaches it.</summary>
        private static object Call(object viewModel, Type type, string name, params object[] args) =>
            type.GetMethod(name, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(viewModel, args);

        /// <summary>
        /// The UI thread's context, for an async void command run from it: what the command throws
        /// there, which would end the program, is kept.
        /// </summary>
        private sealed class UiContext : SynchronizationContext
        {
            /// <summary>
            /// Written on a pool thread and polled by the test; a later failure replaces an earlier
            /// one.
            /// </summary>
            public Exception Thrown;

            /// <summary>
            /// Posted work runs on the thread pool rather than on a UI thread, and whatever it
            /// throws is stored instead of escaping the pool thread, where it would end the
            /// process.
            /// </summary>
            public override void Post(SendOrPostCallback callback, object state) =>
                ThreadPool.QueueUserWorkItem(_ => { try { callback(state); } catch (Exception e) { Thrown = e; } });

            /// <summary>
            /// An async void method captures the current context when it starts and posts its
            /// unhandled exception there, so the command must start while this context is current;
            /// the exception still reaches this context after the test's own context is restored.
            /// </summary>
            public static UiContext Run(Action command)
            {
                var ui = new UiContext();
                SynchronizationContext test = Current;
                SetSynchronizationContext(ui);
                // The test's context is put back in finally, so it returns even if the command
                // throws before its first await.
                try { command(); } finally { SetSynchronizationContext(test); }
                return ui;
            }
        }

        /// <summary>The format picker's choice (FormatSettingView): a category, a format, one of its qualities as shown.</summary>
        private static MediaFormatItem Picked(MediaType type, FormatCategory category, string format, string shown)
        {
            var picker = new FormatSettingViewModel { MediaType = type };
            // Loaded must run first; the category command then fills Formats for that category,
            // and only after that can a format's index be found.
            picker.Loaded(null, null);
            picker.SelectCategoryItem = category;
            picker.CateGorySelectionChangedCommand.Execute(null);
            // FindIndex gives −1 for a format that is not in the category, and Formats[−1] then
            // throws; Single throws unless exactly one quality shows the given text.
            picker.SelectFileTypeIndex = picker.Formats.ToList().FindIndex(f => f.Foramt == format);
            picker.FormatDetailSelectionChangedCommand.Execute(picker.Formats[picker.SelectFileTypeIndex].FormatDetailInfos.Single(d => d.ForamtDesc == shown));
            return picker.FormatItem;
        }

        [Fact]
        public void VideoConvert_WritesTheChosenFormatAndSizeWithTheWatermark()
        {
            // The row asks for AVI at 160x120, made from the 2-second test video.
            MediaFileModel model = Loaded(Video(2), "AVI", "160x120");
            model.ClipInfo = null; // VideoConvertViewModel loads no clip until one is set
            string outPath = FileFomatHelper.DuplicateNameVerify(Path.Combine(Out, "convert"), ".avi");
            // VideoConvertViewModel.Video2TransFormatterClipRectArgument
            string arguments = Video2TransHelp.VideoTransToArgumentString(model, outPath) + $" \"{outPath}\" -y";
            var progress = new List<TimeSpan>();

            // Run is expected to return 0, ffmpeg's exit code for success, and to leave the file
            // that Probe reads.
            Assert.Equal(0, Run(arguments, outPath, progress));

            Assert.Contains("movie=watermark.png", arguments);
            var probe = Probe(outPath);
            Assert.Equal("avi", (string)probe["format"]["format_name"]);
            Assert.Equal(160, (int)Stream(probe, "video")["width"]);
            Assert.Equal(120, (int)Stream(probe, "video")["height"]);
            Assert.NotNull(Stream(probe, "audio"));
            Assert.InRange(Duration(probe), 1.8, 2.2);
            Assert.NotEmpty(progress);
            // Run filled progress with the times reported during encoding, and the last of them is
            // expected near the 2-second end.
            Assert.InRange(progress[progress.Count - 1].TotalSeconds, 1.5, 2.2);
        }

        [Fact]
        public void VideoConvert_ToAWiderSize_KeepsThePicturesShapeBetweenBars()
        {
            MediaFileModel model = Loaded(Video(2), "MP4", "320x180");
            model.ClipInfo = null;
            string outPath = Path.Combine(Out, "wider.mp4");
            string arguments = Video2TransHelp.VideoTransToArgumentString(model, outPath);

            // The expected filter fits a 4:3 picture into 320x180: a height of 180 gives a width
            // of 180 × 4/3 = 240, and the 80 spare columns split into 40 on each side, so the
            // picture keeps its shape.
            Assert.Contains("scale=w=240:h=180,pad=320:180:40:0", arguments);
            Assert.Equal(0, Run(arguments + $" \"{outPath}\" -y", outPath));
            Assert.Equal(320, (int)Stream(Probe(outPath), "video")["width"]);
        }

        /// <summary>
        /// VideoConvertViewModel's own steps for a row: the picker's audio choice set on it
        /// (SetMediaFormatItem, as FormatSetting does), then VideoConvert, which StartVideoConvert
        /// awaits.
        /// </summary>
        [Fact]
        public async Task VideoConvert_ToTheAudioFormatPicked()
        {
            MediaFileModel model = Loaded(Video(2), "MP4", "320x240");
            model.ClipInfo = null;
            model.OutFileName = "to-mp3";
            var viewModel = new VideoConvertViewModel();
            // The picker's MP3 choice replaces the row's MP4 320x240 item before the run, as the
            // format setting does; both steps are private and are reached by reflection.
            Call(viewModel, typeof(VideoConvertViewModel), "SetMediaFormatItem", model, Picked(MediaType.Video, FormatCategory.Audio, "MP3", "320Kbps"));

            // VideoConvert returns a Task, which is awaited here; the output path is then read
            // back from TransFileExportPath.
            await (Task)Call(viewModel, typeof(VideoConvertViewModel), "VideoConvert", model);

            Assert.Equal(ConvertState.ConvertCompleted, model.ConvertState);
            var probe = Probe(model.TransFileExportPath);
            Assert.Equal("mp3", (string)probe["format"]["format_name"]);
            Assert.Null(Stream(probe, "video"));
            // A 320Kbps choice is expected to come out near 320000 bit/s, within ±10000.
            Assert.InRange((int)Stream(probe, "audio")["bit_rate"], 310000, 330000);
        }

        [Fact]
        public void AudioConvert_TrialKeepsTwoThirdsOfALongFile()
        {
            // A 12-second tone: the trial cut keeps 12 × 2/3 = 8 s, hence the 7.8–8.3 s range
            // below.
            MediaFileModel model = Loaded(Input("tone12.wav", "-f lavfi -i sine=d=12"), "MP3");
            // "128" is expected to come out near 128000 bit/s, checked between 120000 and 136000.
            model.MediaFormatItem.BitRate = "128";
            model.TransFileExportPath = Path.Combine(Out, "tone12.mp3");

            Assert.Equal(ConvertState.ConvertCompleted, ConvertAudio(model, ConvertType.AudioToConvert));

            var probe = Probe(model.TransFileExportPath);
            Assert.Equal("mp3", (string)probe["format"]["format_name"]);
            Assert.InRange(Duration(probe), 7.8, 8.3);
            Assert.InRange((int)Stream(probe, "audio")["bit_rate"], 120000, 136000);
        }

        /// <summary>
        /// AudioConverViewModel.TransAll (convert all) on files as its list loads them
        /// (AddFileAsync): one that ffprobe can't read fails, the others convert.
        /// </summary>
        [Fact]
        public async Task AudioConvert_AnUnreadableFileFailsAndTheOtherConverts()
        {
            // The unreadable file is listed first, so the run has to carry on past a failed row.
            string good = Input("good.wav", "-f lavfi -i sine=d=2"), junk = Path.Combine(Root, "in", "junk.mp3");
            File.WriteAllText(junk, "no sound");
            FirstStart();
            var viewModel = new AudioConverViewModel();
            // The array is cast to object so that Invoke gets it as the single argument; a bare
            // string[] would be taken as the argument array itself and spread into two arguments.
            await (Task)Call(viewModel, typeof(BaseConverViewModel), "AddFileAsync", (object)new[] { junk, good });
            MediaFileModel junkRow = viewModel.MediaFiles[0], goodRow = viewModel.MediaFiles[1];

            // TransAll is expected to end by throwing from its end dialog; the loop waits up to
            // 300 × 100 ms = 30 s for that, and stops early once the exception is caught.
            UiContext ui = UiContext.Run(viewModel.TransAll);
            for (int wait = 0; wait < 300 && ui.Thrown == null; wait++)
                await Task.Delay(100);

            // Mono has no WPF: the run stops at its end dialog, once every row is done.
            Assert.IsType<TypeLoadException>(ui.Thrown);
            Assert.Contains("System.Windows.Application", ui.Thrown.Message);
            Assert.Equal(ConvertState.ConvertFail, junkRow.ConvertState);
            Assert.Equal(ConvertState.ConvertCompleted, goodRow.ConvertState);
            Assert.InRange(Duration(Probe(goodRow.TransFileExportPath)), 1.9, 2.1);
        }

        /// <summary>
        /// The extract screen's list (BaseConverViewModel.AddFile) loads the files after one that
        /// ffprobe can't read; the loaded video's sound is extracted.
        /// </summary>
        [Fact]
        public async Task AudioExtract_TakesTheSoundOfAVideo()
        {
            string video = Video(3), junk = Path.Combine(Root, "in", "junk.mp4");
            File.WriteAllText(junk, "no video");
            var list = new VideoExtractViewModel();
            list.AddFile(new[] { junk, video });
            // AddFile returns before the files are loaded, so the last row's state is polled for
            // up to 30 s; a row that never loads fails the assertion below.
            for (int wait = 0; wait < 300 && list.MediaFiles.Last().LoadFileState != LoadFileState.LoadingSuccess; wait++)
                await Task.Delay(100);
            MediaFileModel model = list.MediaFiles.Last();
            Assert.Equal(LoadFileState.LoadingSuccess, model.LoadFileState);
            model.TransFileExportPath = Path.Combine(Out, "extract.mp3");

            // Extraction takes the same path as conversion with VideoExtractViewModel as the
            // screen; a 3-second source is under the trial's 10 s, so its full length is expected.
            Assert.Equal(ConvertState.ConvertCompleted, ConvertAudio(model, ConvertType.AudioToExtract));

            var probe = Probe(model.TransFileExportPath);
            Assert.Equal("mp3", (string)probe["format"]["format_name"]);
            Assert.Equal("mp3", (string)Stream(probe, "audio")["codec_name"]);
            Assert.InRange(Duration(probe), 2.8, 3.2);
        }

        [Fact]
        public void VideoToGif_WritesA640x360GifBesideAnExistingOne()
        {
            // No size is given in the row; the expected 640x360 comes from the GIF options passed
            // below.
            MediaFileModel model = Loaded(Video(2), "GIF");
            model.OutFileName = "clip";
            model.TransFileExportPath = Path.Combine(Out, "clip.gif");
            // An existing clip.gif makes the argument builder move the row's export path to
            // clip_1.gif, which the asserts check both before and after the run.
            File.WriteAllText(model.TransFileExportPath, "taken");

            // GetVideoToGifArgram returns the arguments and also changes TransFileExportPath on
            // the row.
            string arguments = ConvertHelp.GetVideoToGifArgram(model, GifConvertQualityType.Default, RateEnum.FiveFPS, SpeedGifEnum.Auto);

            Assert.Equal(Path.Combine(Out, "clip_1.gif"), model.TransFileExportPath);
            Assert.Equal(0, Run(arguments, model.TransFileExportPath));
            var probe = Probe(model.TransFileExportPath);
            Assert.Equal("gif", (string)probe["format"]["format_name"]);
            Assert.Equal(640, (int)Stream(probe, "video")["width"]);
            Assert.Equal(360, (int)Stream(probe, "video")["height"]);
            Assert.Equal("taken", File.ReadAllText(Path.Combine(Out, "clip.gif")));
        }

        [Fact]
        public async Task PictureConvert_WritesTheShownFormat_KeepsThePicturesSizeOnAutoOrTakesAChosenOne()
        {
            // The source is a single 320x240 frame.
            string source = Input("picture.png", "-f lavfi -i testsrc=s=320x240 -frames:v 1");
            // rows as BaseConverViewModel.AddFile loads a picture: its size as height*width
            MediaFileModel Row(string name) => new MediaFileModel
            {
                FilePath = source,
                OutFileName = name,
                FileFormat = "PNG",
                Resolution = "240*320",
                MediaFormatItem = new MediaFormatItem { Foramt = "png", SoundQuality = "240*320", BitRate = "240*320" },
            };
            var viewModel = new PictureConvertViewModel();
            // Both rows share one source and differ only in their out names.
            MediaFileModel auto = Row("auto"), chosen = Row("chosen");
            viewModel.MediaFiles.Add(auto);
            viewModel.MediaFiles.Add(chosen);
            Assert.Equal(SuffixPicEnum.JPG, viewModel.SuffixPicEnum); // the format box shows JPG
            JToken Picture(MediaFileModel row) => Stream(Probe(row.TransFileExportPath), "video");

            // With the resolution on Auto, the JPG keeps the source's 320x240; mjpeg is the codec
            // name ffprobe gives for JPEG.
            await viewModel.StartPicToFile(auto);
            Assert.Equal("mjpeg", (string)Picture(auto)["codec_name"]);
            Assert.Equal(320, (int)Picture(auto)["width"]);
            Assert.Equal(240, (int)Picture(auto)["height"]);

            // ResolutionThree is expected to give 1280x720 whatever the source size.
            viewModel.ResolutionPicEnum = ResolutionPicEnum.ResolutionThree;
            await viewModel.StartPicToFile(chosen);
            Assert.Equal(1280, (int)Picture(chosen)["width"]);
            Assert.Equal(720, (int)Picture(chosen)["height"]);

            // The second Auto run of the same row finds auto.jpg from the first run and writes
            // auto_1.jpg, so these steps must run in this order.
            viewModel.ResolutionPicEnum = ResolutionPicEnum.Auto;
            await viewModel.StartPicToFile(auto);
            Assert.Equal(Path.Combine(Out, "auto_1.jpg"), auto.TransFileExportPath);
            Assert.Equal(320, (int)Picture(auto)["width"]);
            Assert.Equal(240, (int)Picture(auto)["height"]);
        }

        /// <summary>
        /// VideoCompressViewModel.VideoCompress, the view model's own arguments and run, with the
        /// settings dialog's choices as UpdateMediaFileWithSettings writes them (StartVideoCompress
        /// ends in a WPF dialog, which Mono can't make).
        /// </summary>
        [Fact]
        public async Task VideoCompress_WritesTheChosenSizeRateAndSampling()
        {
            string source = Video(2);
            VideoInfo info = await FFmpegUtil.GetVideoInfo(source);
            // The out info is the same object as the input info, so the choices set below change
            // both.
            var input = new CompressFileInfo { FrameRate = info.FrameRate, SamplingRate = info.SamplingRate, Resolution = info.Resolution, Foramt = "MP4" };
            var model = new VideoCompressFileModel
            {
                FilePath = source,
                OutFileName = "compress",
                FileFormat = "MP4",
                Duration = info.Duration,
                BitRate = info.BitRate,
                VideoBitRate = info.VideoBitRate,
                CompressFileInputInfo = input,
                CompressFileOutInfo = input,
            };
            // The settings dialog stores description texts, so each choice is written as its
            // enum's description.
            model.CompressFileOutInfo.Resolution = EnumHelp.GetEnumDescription(VideoResolution.Resolution240x160);
            model.CompressFileOutInfo.FrameRate = EnumHelp.GetEnumDescription(RateEnum.TenFPS);
            model.CompressFileOutInfo.SamplingRate = EnumHelp.GetEnumDescription(VideoSamplingRate.Rate22050Hz);
            model.CompressFileOutInfo.IsByBitrate = true;
            // With IsByBitrate on, the rate is set as a share of the source's rate, and 0.5 asks
            // for half.
            model.CompressFileOutInfo.BitratePercentage = 0.5;
            var viewModel = new VideoCompressViewModel();
            // VideoCompress is private; invoking it gives a Task<string> whose result is the
            // written path.
            MethodInfo compress = typeof(VideoCompressViewModel).GetMethod("VideoCompress", BindingFlags.NonPublic | BindingFlags.Instance);

            string outPath = await (Task<string>)compress.Invoke(viewModel, new object[] { model });

            Assert.Equal(ConvertState.ConvertCompleted, model.ConvertState);
            Assert.Equal(outPath, model.TransFileExportPath);
            var probe = Probe(outPath);
            Assert.Equal(240, (int)Stream(probe, "video")["width"]);
            Assert.Equal(160, (int)Stream(probe, "video")["height"]);
            // 10 fps shows up in ffprobe as r_frame_rate 10/1.
            Assert.Equal("10/1", (string)Stream(probe, "video")["r_frame_rate"]);
            Assert.Equal(22050, (int)Stream(probe, "audio")["sample_rate"]);
            Assert.InRange(Duration(probe), 1.8, 2.3);
        }

        /// <summary>A row as VideoMergeViewModel.AddFile loads it.</summary>
        private static async Task<MediaFileModel> MergeRow(string path)
        {
            // The probe must be able to read the file, because info is used without a null check;
            // rows for unreadable files are built by hand instead.
            VideoInfo info = await FFmpegUtil.GetVideoInfo(path);
            return new MediaFileModel
            {
                FilePath = path,
                FileName = Path.GetFileName(path),
                MediaFormatItem = new MediaFormatItem { Foramt = Path.GetExtension(path).TrimStart('.'), BitRate = info.BitRate, SoundQuality = info.Resolution },
                Resolution = info.Resolution,
                BitRate = info.BitRate,
                Duration = info.Duration,
                VideoBitRate = info.VideoBitRate,
                IsChecked = true,
            };
        }

        /// <summary>The merge command as the merge screen runs it, with the picker's 360P MP4 (SetAllOutFormat) or, with pickSize false, the screen's own MP4 default, to its end.</summary>
        private static async Task Merge(VideoMergeViewModel viewModel, bool pickSize = true)
        {
            // Without a pick, OutMediaFormat keeps whatever value the view model starts with.
            if (pickSize)
                viewModel.OutMediaFormat = Picked(MediaType.Video, FormatCategory.Video, "MP4", "360P");
            // The command runs on a pool thread, and IsCanMerge is then polled every 100 ms, for
            // up to 60 s, as the sign that the merge has ended.
            await Task.Run(() => viewModel.AllStartVideoMergeCommand.Execute(null));
            for (int wait = 0; wait < 600 && !viewModel.IsCanMerge; wait++)
                await Task.Delay(100);
        }

        /// <summary>
        /// VideoMergeViewModel's merge: one trial use, the checked rows joined in list order and
        /// fitted into the picked frame.
        /// </summary>
        [Fact]
        public async Task VideoMerge_JoinsTheRowsInListOrderIntoThePickedSize()
        {
            // A 1-second 160x120 clip whose size and codec differ from those of Video(2).
            string small = Input("small.mp4", "-f lavfi -i testsrc=d=1:s=160x120:r=25 -f lavfi -i sine=d=1 -c:v mpeg4 -c:a aac");
            FirstStart();
            var viewModel = new VideoMergeViewModel { TargetOutFileName = "merge" };
            foreach (string path in new[] { Video(2), small })
                viewModel.MediaFiles.Add(await MergeRow(path));
            // The path is worked out before the merge, so it names the file the merge is expected
            // to write under TargetOutFileName.
            string outPath = FileFomatHelper.DuplicateNameVerify(Path.Combine(Out, "merge"), ".mp4");

            await Merge(viewModel);

            // After FirstStart, the single merge is expected to count as one trial use.
            Assert.Equal(1, ValueBase.UseThe);
            var probe = Probe(outPath);
            // The joined video should run 2 s + 1 s = 3 s, within the tolerance.
            Assert.InRange(Duration(probe), 2.8, 3.3);
            Assert.Equal(640, (int)Stream(probe, "video")["width"]);
            Assert.Equal(360, (int)Stream(probe, "video")["height"]);
            Assert.NotNull(Stream(probe, "audio"));
        }

        /// <summary>
        /// An unchecked row is left out of the inputs and of the graph, which numbers the inputs
        /// given; MKV files, whose audio streams name no bit rate, join with their sound.
        /// </summary>
        [Fact]
        public async Task VideoMerge_JoinsOnlyTheCheckedRows_MkvWithItsSound()
        {
            // Each MKV holds MPEG-4 video and AAC sound of the given length.
            string Mkv(string name, int seconds) => Input(name, $"-f lavfi -i testsrc=d={seconds}:s=320x240:r=25 -f lavfi -i sine=d={seconds} -c:v mpeg4 -c:a aac");
            FirstStart();
            var viewModel = new VideoMergeViewModel();
            foreach (string path in new[] { Mkv("first.mkv", 1), Mkv("unchecked.mkv", 3), Mkv("last.mkv", 2) })
                viewModel.MediaFiles.Add(await MergeRow(path));
            // The middle row (3 s) is unchecked, so 1 s + 2 s = 3 s is expected; with that row
            // included, the output would run 6 s.
            viewModel.MediaFiles[1].IsChecked = false;
            // With no TargetOutFileName set, the output is expected to take the first row's name.
            string outPath = FileFomatHelper.DuplicateNameVerify(Path.Combine(Out, "first"), ".mp4");

            await Merge(viewModel);

            var probe = Probe(outPath);
            Assert.InRange(Duration(probe), 2.8, 3.3);
            // ffprobe writes durations with a decimal point, hence the invariant culture.
            Assert.InRange(double.Parse((string)Stream(probe, "audio")["duration"], System.Globalization.CultureInfo.InvariantCulture), 2.8, 3.3);
        }

        /// <summary>
        /// With no size picked, the rows are fitted into the first row's frame, here an odd-sized
        /// one; a row whose probe failed fails the run, and the next run starts.
        /// </summary>
        [Fact]
        public async Task VideoMerge_WithNoSizePicked_TakesTheFirstRowsFrame_ARowThatDidNotLoadFailsTheRun()
        {
            // 321x241 is odd in both dimensions, and this first row's frame is the one the rows
            // are fitted into.
            string oddSized = Input("odd-sized.mp4", "-f lavfi -i testsrc=d=1:s=321x241:r=25 -f lavfi -i sine=d=1 -c:v mpeg4 -c:a aac");
            FirstStart();
            var viewModel = new VideoMergeViewModel { TargetOutFileName = "no-size" };
            foreach (string path in new[] { oddSized, Video(2) })
                viewModel.MediaFiles.Add(await MergeRow(path));
            string outPath = FileFomatHelper.DuplicateNameVerify(Path.Combine(Out, "no-size"), ".mp4");
            await Merge(viewModel, pickSize: false);
            Assert.InRange(Duration(Probe(outPath)), 2.8, 3.3);

            // as VideoMergeViewModel.AddFile leaves a file that ffprobe can't read
            var unread = new MediaFileModel { FilePath = Path.Combine(Root, "in", "junk.mp4"), FileName = "junk.mp4", MediaFormatItem = new MediaFormatItem { Foramt = "mp4" }, IsChecked = true };
            viewModel.MediaFiles.Add(unread);
            await Merge(viewModel, pickSize: false);
            // The unread row fails every row in the run, not only itself.
            Assert.All(viewModel.MediaFiles, row => Assert.Equal(ConvertState.ConvertFail, row.ConvertState));

            viewModel.MediaFiles.Remove(unread);
            // The path is worked out again because no-size.mp4 now exists from the first run.
            outPath = FileFomatHelper.DuplicateNameVerify(Path.Combine(Out, "no-size"), ".mp4");
            await Merge(viewModel, pickSize: false);
            Assert.True(File.Exists(outPath));
        }

        [Fact]
        public void ClipRanges_AudioAndVideoKeepOnlyTheChosenStretch()
        {
            MediaFileModel audio = Loaded(Input("tone6.wav", "-f lavfi -i sine=d=6"), "WAV");
            // Clipping 2–5 s out of a 6-second tone leaves 3 s.
            audio.ClipInfo = new VideoClipInfo { StartTime = TimeSpan.FromSeconds(2), EndTime = TimeSpan.FromSeconds(5), StartToEnd = TimeSpan.FromSeconds(3) };
            audio.TransFileExportPath = Path.Combine(Out, "tone-clip.wav");
            Assert.Equal(ConvertState.ConvertCompleted, ConvertAudio(audio, ConvertType.AudioToConvert));
            Assert.InRange(Duration(Probe(audio.TransFileExportPath)), 2.9, 3.1);

            // A 160x120 MKV clipped from 0.5 s to 1.5 s, which is expected to last 1 s.
            MediaFileModel video = Loaded(Video(2), "MKV", "160x120");
            // as VideoConvertViewModel.ClipSetting sets it
            video.ClipInfo = new VideoClipInfo
            {
                StartTime = TimeSpan.FromSeconds(0.5),
                EndTime = TimeSpan.FromSeconds(1.5),
                Speed = 1,
                ClipRect = new Rect(0, 0, 160, 120),
            };
            string outPath = Path.Combine(Out, "video-clip.mkv");
            Assert.Equal(0, Run(Video2TransHelp.VideoTransToArgumentString(video, outPath) + $" \"{outPath}\" -y", outPath));
            var probe = Probe(outPath);
            Assert.InRange(Duration(probe), 0.9, 1.2);
            Assert.Equal(160, (int)Stream(probe, "video")["width"]);

            // a faster clip under a culture that writes a decimal comma
            video.ClipInfo = new VideoClipInfo { StartTime = TimeSpan.Zero, EndTime = TimeSpan.FromSeconds(2), Speed = 2, ClipRect = new Rect(0, 0, 320, 240) };
            // The current culture is saved so that the finally can restore it for the rest of the
            // run.
            CultureInfo culture = CultureInfo.CurrentCulture;
            // German writes 0,5, yet the arguments must still hold 0.5, the form ffmpeg reads.
            CultureInfo.CurrentCulture = new CultureInfo("de-DE");
            string arguments;
            try { arguments = Video2TransHelp.VideoTransToArgumentString(video, outPath); }
            finally { CultureInfo.CurrentCulture = culture; }
            // Speed 2 gives 1/2 = 0.5 as the timestamp factor.
            Assert.Contains("setpts=0.5*PTS", arguments);
            Assert.Equal(0, Run(arguments + $" \"{outPath}\" -y", outPath));
        }
    }
}
