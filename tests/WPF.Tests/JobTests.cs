// One test a job of the WPF program, through the code its view models call (ConvertHelp,
// Video2TransHelp, then FFmpegUtil), on inputs made with ffmpeg; outputs read back with ffprobe.
// The account stand-in is not VIP, so the trial's watermark and length limits apply.
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows;
using VideoConverter.Enums;
using VideoConverter.FFmpeg.Util;
using VideoConverter.Help;
using VideoConverter.Model;
using Xunit;

namespace WPF.Tests
{
    public class JobTests : WpfTest
    {
        /// <summary>A row as the tool lists load it (BaseConverViewModel/VideoConvertViewModel).</summary>
        private static MediaFileModel Loaded(string path, string outFormat, string soundQuality = null)
        {
            VideoInfo info = FFmpegUtil.GetVideoInfo(path).Result;
            AudioInfo audio = FFmpegUtil.GetAudioInfo(path).Result;
            TimeSpan duration = info?.Duration ?? audio.Duration;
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

        /// <summary>BaseConverViewModel.ToFFMpegConvert: the trial keeps two thirds of a file over 10 s.</summary>
        private static int ConvertAudio(MediaFileModel model, ConvertType type)
        {
            double totalSeconds = type == ConvertType.AudioToConvert ? model.ClipInfo.StartToEnd.TotalSeconds : model.Duration.TotalSeconds;
            if (totalSeconds > 10)
                totalSeconds = totalSeconds * 2.0 / 3;
            string parameter = ConvertHelp.GetAudioConvertArgram(model, totalSeconds, type);
            return Run("-hide_banner -loglevel warning -progress pipe:1 " + parameter, model.TransFileExportPath);
        }

        [Fact]
        public void VideoConvert_WritesTheChosenFormatAndSizeWithTheWatermark()
        {
            MediaFileModel model = Loaded(Video(2), "AVI", "160x120");
            model.ClipInfo = null; // VideoConvertViewModel loads no clip until one is set
            string outPath = FileFomatHelper.DuplicateNameVerify(Path.Combine(Out, "convert"), ".avi");
            // VideoConvertViewModel.Video2TransFormatterClipRectArgument
            string arguments = Video2TransHelp.VideoTransToArgumentString(model, outPath) + $" \"{outPath}\" -y";
            var progress = new List<TimeSpan>();

            Assert.Equal(0, Run(arguments, outPath, progress));

            Assert.Contains("movie=watermark.png", arguments);
            var probe = Probe(outPath);
            Assert.Equal("avi", (string)probe["format"]["format_name"]);
            Assert.Equal(160, (int)Stream(probe, "video")["width"]);
            Assert.Equal(120, (int)Stream(probe, "video")["height"]);
            Assert.NotNull(Stream(probe, "audio"));
            Assert.InRange(Duration(probe), 1.8, 2.2);
            Assert.NotEmpty(progress);
            Assert.InRange(progress[progress.Count - 1].TotalSeconds, 1.5, 2.2);
        }

        [Fact]
        public void AudioConvert_TrialKeepsTwoThirdsOfALongFile()
        {
            MediaFileModel model = Loaded(Input("tone12.wav", "-f lavfi -i sine=d=12"), "MP3");
            model.MediaFormatItem.BitRate = "128";
            model.TransFileExportPath = Path.Combine(Out, "tone12.mp3");

            Assert.Equal(0, ConvertAudio(model, ConvertType.AudioToConvert));

            var probe = Probe(model.TransFileExportPath);
            Assert.Equal("mp3", (string)probe["format"]["format_name"]);
            Assert.InRange(Duration(probe), 7.8, 8.3);
            Assert.InRange((int)Stream(probe, "audio")["bit_rate"], 120000, 136000);
        }

        [Fact]
        public void AudioExtract_TakesTheSoundOfAVideo()
        {
            MediaFileModel model = Loaded(Video(3), "mp3");
            model.TransFileExportPath = Path.Combine(Out, "extract.mp3");

            Assert.Equal(0, ConvertAudio(model, ConvertType.AudioToExtract));

            var probe = Probe(model.TransFileExportPath);
            Assert.Equal("mp3", (string)probe["format"]["format_name"]);
            Assert.Equal("mp3", (string)Stream(probe, "audio")["codec_name"]);
            Assert.InRange(Duration(probe), 2.8, 3.2);
        }

        [Fact]
        public void VideoToGif_WritesA640x360GifBesideAnExistingOne()
        {
            MediaFileModel model = Loaded(Video(2), "GIF");
            model.OutFileName = "clip";
            model.TransFileExportPath = Path.Combine(Out, "clip.gif");
            File.WriteAllText(model.TransFileExportPath, "taken");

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
        public void PictureConvert_WritesTheChosenTypeAndSize()
        {
            string source = Input("picture.png", "-f lavfi -i testsrc=s=320x240 -frames:v 1");
            var model = new MediaFileModel
            {
                FilePath = source,
                OutFileName = "picture",
                MediaFormatItem = new MediaFormatItem { Foramt = "JPG", SoundQuality = ConvertHelp.GetPicResoult(ResolutionPicEnum.ResolutionOne) },
            };
            model.TransFileExportPath = Path.Combine(Out, "picture.jpg");

            string arguments = ConvertHelp.GetPicTransArgram(model, SuffixPicEnum.JPG, ResolutionPicEnum.ResolutionOne);

            Assert.Equal(0, Run(arguments, model.TransFileExportPath));
            var probe = Probe(model.TransFileExportPath);
            Assert.Equal("mjpeg", (string)Stream(probe, "video")["codec_name"]);
            // GetPicTransArgram swaps the two halves of "480*360".
            Assert.Equal(360, (int)Stream(probe, "video")["width"]);
            Assert.Equal(480, (int)Stream(probe, "video")["height"]);
        }

        [Fact]
        public void ClipRanges_AudioAndVideoKeepOnlyTheChosenStretch()
        {
            MediaFileModel audio = Loaded(Input("tone6.wav", "-f lavfi -i sine=d=6"), "WAV");
            audio.ClipInfo = new VideoClipInfo { StartTime = TimeSpan.FromSeconds(2), EndTime = TimeSpan.FromSeconds(5), StartToEnd = TimeSpan.FromSeconds(3) };
            audio.TransFileExportPath = Path.Combine(Out, "tone-clip.wav");
            Assert.Equal(0, ConvertAudio(audio, ConvertType.AudioToConvert));
            Assert.InRange(Duration(Probe(audio.TransFileExportPath)), 2.9, 3.1);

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
        }
    }
}
