/*
 * Builds FFmpeg argument strings for each conversion the program offers: audio format changes,
 * audio to video, whole and clipped video to GIF, and pictures. Small lookup methods turn enum
 * choices into frame rates, setpts filters or size strings, and the large builders splice those
 * into one command line that ends in the quoted output path and -y. The GIF and picture builders
 * first settle the output path, and replace TransFileExportPath on the model when a file already
 * sits there, so callers must read the path back after the call. Every builder checks the current
 * account's IsVip flag. Without it, output is time-limited or carries the watermark image from
 * FFmpegUtil.GetFFmpegWaterPng.
 */
using Newtonsoft.Json;
using System;
using System.IO;
using System.Linq;
using System.Web;
using System.Windows;
using VideoConverter.Enums;
using VideoConverter.FFmpeg.Util;
using VideoConverter.Model;
using VideoConverter.Utils;
using VideoConverterConfig;

namespace VideoConverter.Help
{
    /// <summary>
    /// 转换帮助
    /// </summary>
    public class ConvertHelp
    {
        /// <summary>
        /// Maps the frame-rate choice to the text passed to -r:0 in both GIF builders. FiveFPS
        /// gives "5.0", and every other value, including unknown ones, gives "8.0".
        /// </summary>
        public static string GetVideoToGIFFrameRate(RateEnum rateEnum)
        {
            string g = "8.0";
            if (rateEnum == RateEnum.FiveFPS)
            {
                g = "5.0";
            }
            return g;
        }

        /// <summary>
        /// Turns the speed choice into a setpts filter that multiplies every frame timestamp by a
        /// factor. A factor above 1 stretches the timeline and slows playback, and one below 1
        /// compresses it. SpeedTimesOne gives setpts=4*PTS, so a 10 second clip plays for 40
        /// seconds. SpeedTimesSix gives 0.125, so the same clip plays for 1.25 seconds.
        /// </summary>
        public static string GetVideoToGIFSpeed(SpeedGifEnum speedGifEnum)
        {
            string speed = string.Empty;
            switch (speedGifEnum)
            {
                case SpeedGifEnum.Auto:
                    // Auto, SpeedTimesThree and any unlisted value all give the identity factor
                    // 1.0, which leaves timing unchanged.
                    speed = "setpts=1.0*PTS";
                    break;
                case SpeedGifEnum.SpeedTimesOne:
                    speed = "setpts=4*PTS";
                    break;
                case SpeedGifEnum.SpeedTimesTwo:
                    speed = "setpts=2*PTS";
                    break;
                case SpeedGifEnum.SpeedTimesThree:
                    speed = "setpts=1.0*PTS";
                    break;
                case SpeedGifEnum.SpeedTimesFour:
                    speed = "setpts=0.5*PTS";
                    break;
                case SpeedGifEnum.SpeedTimesFive:
                    speed = "setpts=0.25*PTS";
                    break;
                case SpeedGifEnum.SpeedTimesSix:
                    speed = "setpts=0.125*PTS";
                    break;
                default:
                    speed = "setpts=1.0*PTS";
                    break;
            }
            return speed;
        }

        /// <summary>
        /// Returns, as bare text, the same factor that GetVideoToGIFSpeed puts inside setpts, so
        /// the output length can be found by multiplying the source length by it. For
        /// SpeedTimesTwo, "2" means a 6 second clip lasts 12 seconds. Both switches must change
        /// together when a speed is added or altered, or the computed length and the real GIF
        /// length drift apart.
        /// </summary>
        public static string GetSpeedTime(SpeedGifEnum speedGifEnum)
        {
            string speedTime = string.Empty;
            switch (speedGifEnum)
            {
                case SpeedGifEnum.Auto:
                    speedTime = "1";
                    break;
                case SpeedGifEnum.SpeedTimesOne:
                    speedTime = "4";
                    break;
                case SpeedGifEnum.SpeedTimesTwo:
                    speedTime = "2";
                    break;
                case SpeedGifEnum.SpeedTimesThree:
                    speedTime = "1";
                    break;
                case SpeedGifEnum.SpeedTimesFour:
                    speedTime = "0.5";
                    break;
                case SpeedGifEnum.SpeedTimesFive:
                    speedTime = "0.25";
                    break;
                case SpeedGifEnum.SpeedTimesSix:
                    speedTime = "0.125";
                    break;
                default:
                    speedTime = "1";
                    break;
            }
            return speedTime;
        }
        /// <summary>
        /// Maps the picture resolution choice to a "width*height" string, or to "自动" for Auto and
        /// any unlisted value. GetPicTransArgram depends on that exact marker, and hands the
        /// "width*height" string to ffmpeg's -s as it is.
        /// </summary>
        public static string GetPicResoult(ResolutionPicEnum resolutionPicEnum)
        {
            string picResult = string.Empty;
            switch (resolutionPicEnum)
            {
                case ResolutionPicEnum.Auto:
                    picResult = "自动";
                    break;
                case ResolutionPicEnum.ResolutionOne:
                    picResult = "480*360";
                    break;
                case ResolutionPicEnum.ResolutionTwo:
                    picResult = "640*480";
                    break;
                case ResolutionPicEnum.ResolutionThree:
                    picResult = "1280*720";
                    break;
                case ResolutionPicEnum.ResolutionFour:
                    picResult = "1920*1080";
                    break;
                case ResolutionPicEnum.ResolutionFive:
                    picResult = "2560*1440";
                    break;
                case ResolutionPicEnum.ResolutionSix:
                    picResult = "4096*2160";
                    break;
                default:
                    picResult = "自动";
                    break;
            }
            return picResult;
        }
        /// <summary>
        /// NextDouble yields a value in [0, 1), so multiplying by 10 and adding 10 gives a result
        /// in [10, 20). A draw of 0.35 returns 13.5. The value is also written to the console.
        /// </summary>
        public static double GetRandomNum(Random random)
        {
            double num = random.NextDouble();
            num = num * 10 + 10;
            Console.WriteLine("随机数:" + num.ToString());
            return num;
        }
        /// <summary>
        /// Builds the audio conversion command in this order: input, format-specific codec or muxer
        /// options, bit rate, channel count, time window, mka copy flag, then output path. Every
        /// option after the input file applies to the output. Any exception on the way, such as a
        /// non-numeric TransChannel, is caught and an empty string is returned, so callers should
        /// treat "" as a failed build.
        /// </summary>
        public static string GetAudioConvertArgram(MediaFileModel mediaFileModel, double totalSeconds, ConvertType convertType)
        {
            try
            {
                // The input path is wrapped in quotes so that a path with spaces stays one
                // argument.
                string transArgram = "-i " + "\"" + mediaFileModel.FilePath + "\"";
                string currentTransArgram = transArgram == null ? "" : transArgram;
                // Format names are lowercased before each comparison, so "WMA" and "wma" take the
                // same branch. Only one branch runs, and each branch rebuilds the string from
                // transArgram.
                if (mediaFileModel.MediaFormatItem.Foramt.ToLower().Equals("wma"))
                {
                    // wma output is encoded with the wmav2 audio codec.
                    currentTransArgram = transArgram + " -c:a wmav2 ";
                }
                else if (mediaFileModel.MediaFormatItem.Foramt.ToLower().Equals("m4a"))
                {
                    currentTransArgram = transArgram + " -c:a aac ";
                }
                else if (mediaFileModel.MediaFormatItem.Foramt.ToLower().Equals("ape"))
                {
                    // ape output is encoded with FFmpeg's monkeysaudio codec.
                    currentTransArgram = transArgram + " -c:a monkeysaudio ";
                }
                else if (mediaFileModel.MediaFormatItem.Foramt.ToLower().Equals("ra"))
                {
                    // ra output uses the real_144 audio codec.
                    currentTransArgram = transArgram + " -acodec real_144 ";
                }
                else if (mediaFileModel.MediaFormatItem.Foramt.ToLower().Equals("mmf")|| mediaFileModel.MediaFormatItem.Foramt.ToLower().Equals("dts"))
                {
                    // mmf and dts both get -strict -2, which lets FFmpeg use encoders it marks as
                    // experimental. The lowercased format name goes to -f.
                    currentTransArgram = transArgram + " -f " + mediaFileModel.MediaFormatItem.Foramt.ToLower() + " -strict -2 ";
                }
                else if (mediaFileModel.MediaFormatItem.Foramt.ToLower().Equals("amr"))
                {
                    // amr output is forced to an 8000 Hz sample rate and a single channel.
                    currentTransArgram = transArgram + " -ar 8000 -f " + mediaFileModel.MediaFormatItem.Foramt.ToLower() + " -ac 1 ";
                }
                else if (mediaFileModel.MediaFormatItem.Foramt.ToLower().Equals("m4b"))
                {
                    // m4b is written with the mp4 muxer and AAC audio, and -vn drops any video
                    // stream.
                    currentTransArgram = transArgram + " -f mp4 -acodec aac -vn ";
                }
                else if (mediaFileModel.MediaFormatItem.Foramt.ToLower().Equals("mka"))
                {
                    // mka gets only a separator here. Its -c:a copy is appended further down,
                    // after the time options, so the audio stream is copied without re-encoding.
                    currentTransArgram += " ";
                }
                else if(mediaFileModel.MediaFormatItem.Foramt.ToLower().Equals("pcm"))
                {
                    // pcm output is raw signed 16-bit little-endian samples with no container.
                    currentTransArgram = transArgram + " -f s16le -acodec pcm_s16le ";
                }
                else if (mediaFileModel.MediaFormatItem.Foramt.ToLower().Equals("aac"))
                {
                    // aac output adds -strict experimental so that FFmpeg accepts its built-in AAC
                    // encoder.
                    currentTransArgram = transArgram + " -c:a aac -strict experimental ";
                }
                else
                {
                    // Any format not listed is passed straight to -f as the muxer name. For
                    // example, "MP3" gives "-f mp3 ".
                    currentTransArgram = transArgram + " -f " + mediaFileModel.MediaFormatItem.Foramt.ToLower() + " ";
                }
                // BitRate holds a number of kilobits, so "128" becomes "-b:a 128k ".
                if (!string.IsNullOrEmpty(mediaFileModel.MediaFormatItem.BitRate) && !"原始音质".Equals(mediaFileModel.MediaFormatItem.BitRate))
                {
                    if (mediaFileModel.MediaFormatItem.Foramt.ToLower().Equals("amr"))
                    {
                        // amr takes its bit rate through the older -ab spelling, for example "-ab
                        // 12k ".
                        currentTransArgram = currentTransArgram + "-ab " + mediaFileModel.MediaFormatItem.BitRate + "k ";
                    }
                    else
                    {
                        currentTransArgram = currentTransArgram + "-b:a " + mediaFileModel.MediaFormatItem.BitRate + "k ";
                    }
                }
                // A TransChannel of "0" adds nothing and leaves the channel count to FFmpeg or to
                // the format branch, while "2" adds "-ac 2 ". A non-numeric value makes int.Parse
                // throw, and the method then returns the empty string.
                if (!string.IsNullOrEmpty(mediaFileModel.TransChannel))
                {
                    if (int.Parse(mediaFileModel.TransChannel) != 0)
                    {
                        currentTransArgram += string.Format("-ac {0} ", (int.Parse(mediaFileModel.TransChannel)));
                    }
                }
                // Without VIP, the output is cut short. For AudioToConvert the window runs from
                // ClipInfo.StartTime for totalSeconds; for other types the output stops
                // totalSeconds after the start.
                if (false == Torlavex.AppBase.AppManager.Current.Account.User.IsVip)
                {
                    //音频转换
                    if (convertType == ConvertType.AudioToConvert)
                    {
                        //音频转换
                        TimeSpan clipTime1 = TimeSpan.FromSeconds(totalSeconds);
                        // With StartTime 00:01:00 and totalSeconds 30, this is 00:01:30, which
                        // gives "-ss 00:01:00 -to 00:01:30 ".
                        TimeSpan clipTime2 = mediaFileModel.ClipInfo.StartTime + clipTime1;

                        currentTransArgram += string.Format("-ss {0} -to {1} ", mediaFileModel.ClipInfo.StartTime, clipTime2);
                    }
                    else
                    {
                        TimeSpan clipTime1 = TimeSpan.FromSeconds(totalSeconds);
                        // The hh:mm:ss format turns totalSeconds 15 into "-to 00:00:15 ".
                        // Fractional seconds are dropped by the format.
                        string clipTime2 = clipTime1.ToString(@"hh\:mm\:ss");
                        currentTransArgram = currentTransArgram + "-to " + clipTime2 + " ";
                    }
                }
                else
                {
                    // VIP users still get the clip window for AudioToConvert, but other conversion
                    // types run over the whole input.
                    if(convertType == ConvertType.AudioToConvert)
                    {
                        //音频转换
                        TimeSpan clipTime1 = TimeSpan.FromSeconds(totalSeconds);
                        TimeSpan clipTime2 = mediaFileModel.ClipInfo.StartTime + clipTime1;

                        currentTransArgram += string.Format("-ss {0} -to {1} ", mediaFileModel.ClipInfo.StartTime, clipTime2);
                    }
                }
                // This is added after the time options so that it still comes before the output
                // path.
                if (mediaFileModel.MediaFormatItem.Foramt.ToLower().Equals("mka"))
                {
                    currentTransArgram += "-c:a copy ";
                }
                // -y lets FFmpeg overwrite an existing output file without asking.
                currentTransArgram = currentTransArgram + "\"" + mediaFileModel.TransFileExportPath + "\"" + " -y";
                return currentTransArgram;
            }
            catch (Exception)
            {
                return "";
            }
        }

        /// <summary>
        /// Builds the audio-to-video command. The time window follows the same rule as the audio
        /// builder, except that non-AudioToConvert conversions without VIP use -t in plain seconds.
        /// SoundQuality is passed to -s as the output frame size. Unlike the audio builder, this
        /// method has no catch, so exceptions reach the caller.
        /// </summary>
        public static string GetAudioConvertVideoArgram(MediaFileModel mediaFileModel, double totalSeconds, ConvertType convertType)
        {
            string transArgram = "";
            string aduioCodec = "";
            string transPut = "";
            string timeSpan = "";
            if (false == Torlavex.AppBase.AppManager.Current.Account.User.IsVip)
            {
                if (convertType == ConvertType.AudioToConvert)
                {
                    TimeSpan clipTime1 = TimeSpan.FromSeconds(totalSeconds);
                    TimeSpan clipTime2 = mediaFileModel.ClipInfo.StartTime + clipTime1;
                    // These options follow the input, so they trim the output. StartTime 00:00:10
                    // with totalSeconds 20 gives "-ss 00:00:10 -to 00:00:30".
                    timeSpan = string.Format("-ss {0} -to {1}", mediaFileModel.ClipInfo.StartTime, clipTime2);
                }
                else
                {
                    // totalSeconds is written as a double, so 12.5 gives "-t 12.5".
                    timeSpan = string.Format("-t {0}", totalSeconds);
                }
            }
            else
            {
                if (convertType == ConvertType.AudioToConvert)
                {
                    TimeSpan clipTime1 = TimeSpan.FromSeconds(totalSeconds);
                    TimeSpan clipTime2 = mediaFileModel.ClipInfo.StartTime + clipTime1;
                    timeSpan = string.Format("-ss {0} -to {1}", mediaFileModel.ClipInfo.StartTime, clipTime2);
                }
            }
            if (mediaFileModel.MediaFormatItem.Foramt.ToLower().Equals("3gp"))
            {
                // 3gp output gets mono AAC audio with -strict experimental. The frame size still
                // comes from SoundQuality.
                transArgram = "-i " + "\"" + mediaFileModel.FilePath + "\" " + timeSpan+" -s " + mediaFileModel.MediaFormatItem.SoundQuality + " -ac 1 -c:a aac -strict experimental " + "\"" + mediaFileModel.TransFileExportPath + "\"" + " -y";
            }
            else
            {
                transArgram = "-i " + "\"" + mediaFileModel.FilePath + "\" " + transPut + " " + timeSpan + " -s " + mediaFileModel.MediaFormatItem.SoundQuality + " " + aduioCodec + " " + "\"" + mediaFileModel.TransFileExportPath + "\"" + " -y";
            }
            return transArgram;
        }

        /// <summary>
        /// Builds the whole-video to GIF command. Once the output path is settled, the first stream
        /// of the first input is scaled to 640x360. Without VIP, the watermark image is loaded with
        /// the movie filter and overlaid at the top-left corner. ClarityFirst builds a palette from
        /// the video itself through palettegen and paletteuse and sets no bit rate, while Default
        /// and SizeFirst pass -b:0. -progress pipe:1 writes progress key=value lines to standard
        /// output.
        /// </summary>
        public static string GetVideoToGifArgram(MediaFileModel mediaFileModel, GifConvertQualityType qualityType, RateEnum rateEnum, SpeedGifEnum speedGifEnum)
        {
            double totalSeconds = mediaFileModel.Duration.TotalSeconds;
            string transFileExportPath = mediaFileModel.TransFileExportPath;
            string fileName = mediaFileModel.OutFileName + "." + mediaFileModel.MediaFormatItem.Foramt.ToLower();
            // If nothing exists at the current export path, the path is kept and
            // CreatUserRoleFilePath is called with the file name. If a file is already there,
            // ConfigNoExitFileName picks another name, and the model's path is replaced with that
            // name under ValueBase.OutputFolder. This step must run before the command is built,
            // because every string below embeds TransFileExportPath.
            if (!File.Exists(transFileExportPath))
            {
                TransPathUntil.CreatUserRoleFilePath(fileName, "", false);
            }
            else
            {
                string exitFileName = TransPathUntil.ConfigNoExitFileName(fileName);
                mediaFileModel.TransFileExportPath = Path.Combine(ValueBase.OutputFolder, exitFileName);
            }
            string inFile = mediaFileModel.FilePath;
            string transArg = "";
            // Default keeps this bit rate. SizeFirst lowers it to a third, 2304000.
            string bitRateValue = "6912000";
            // This value is passed to -max_muxing_queue_size.
            string packetSize = "32000";
            // Both lookups run before the quality branches, so every branch shares the same frame
            // rate and setpts text.
            string frameRate = GetVideoToGIFFrameRate(rateEnum);
            string speed = GetVideoToGIFSpeed(speedGifEnum);
            if (false == Torlavex.AppBase.AppManager.Current.Account.User.IsVip)
            {
                if (qualityType == GifConvertQualityType.Default)
                {
                    // In the filter graph, o59 is the scaled video, wm is the watermark, and o60
                    // is the overlaid result. -map selects o60 as the only output stream.
                    transArg = "-hide_banner -loglevel warning -progress pipe:1 -i \"" + inFile + "\"" + " -filter_complex \"[0:0]scale=w=640:h=360[o59];movie=" + FFmpegUtil.GetFFmpegWaterPng() + "[wm];[o59][wm]overlay=0:0[o60]\" -map [\"o60\"] -b:0 \"" + bitRateValue + "\" -r:0 \"" + frameRate + "\" -max_muxing_queue_size \"" + packetSize + "\" \"" + mediaFileModel.TransFileExportPath + "\" -y";
                    if (speedGifEnum != SpeedGifEnum.Auto)
                    {
                        // o65535 labels the retimed stream that feeds the scaler. Auto skips this
                        // stage because its factor is 1.0.
                        transArg = "-hide_banner -loglevel warning -progress pipe:1 -i \"" + inFile + "\"" + " -filter_complex \"[0:0]" + speed + "[o65535];[o65535]scale=w=640:h=360[o59];movie=" + FFmpegUtil.GetFFmpegWaterPng() + "[wm];[o59][wm]overlay=0:0[o60]\" -map [\"o60\"] -b:0 \"" + bitRateValue + "\" -r:0 \"" + frameRate + "\" -max_muxing_queue_size \"" + packetSize + "\" \"" + mediaFileModel.TransFileExportPath + "\" -y";
                    }
                }
                else if (qualityType == GifConvertQualityType.ClarityFirst)
                {
                    //没有设置比特率的画质
                    transArg = "-hide_banner -loglevel warning -progress pipe:1 -i \"" + inFile + "\"" + " -filter_complex \"[0:0]scale=w=640:h=360[o59];movie=" + FFmpegUtil.GetFFmpegWaterPng() + "[wm];[o59][wm]overlay=0:0,split[s1][s2];[s1]palettegen[pal];[s2][pal]paletteuse[o60]\" -map [\"o60\"] -r:0 \"" + frameRate + "\" -max_muxing_queue_size \"" + packetSize + "\" \"" + mediaFileModel.TransFileExportPath + "\" -y";
                    if (speedGifEnum != SpeedGifEnum.Auto)//自动时，不需要调速时间对应了
                    {
                        // split makes two copies of the frames. palettegen reads one copy to build
                        // a palette, and paletteuse maps the other copy onto that palette before
                        // the result goes to -map.
                        transArg = "-hide_banner -loglevel warning -progress pipe:1 -i \"" + inFile + "\"" + " -filter_complex \"[0:0]" + speed + "[o65535];[o65535]scale=w=640:h=360[o59];movie=" + FFmpegUtil.GetFFmpegWaterPng() + "[wm];[o59][wm]overlay=0:0,split[s1][s2];[s1]palettegen[pal];[s2][pal]paletteuse[o60]\" -map [\"o60\"] -r:0 \"" + frameRate + "\" -max_muxing_queue_size \"" + packetSize + "\" \"" + mediaFileModel.TransFileExportPath + "\" -y";
                    }
                }
                else if (qualityType == GifConvertQualityType.SizeFirst)
                {
                    // SizeFirst commands are the Default commands with the smaller bit rate.
                    bitRateValue = "2304000";
                    transArg = "-hide_banner -loglevel warning -progress pipe:1 -i \"" + inFile + "\"" + " -filter_complex \"[0:0]scale=w=640:h=360[o59];movie=" + FFmpegUtil.GetFFmpegWaterPng() + "[wm];[o59][wm]overlay=0:0[o60]\" -map [\"o60\"] -b:0 \"" + bitRateValue + "\" -r:0 \"" + frameRate + "\" -max_muxing_queue_size \"" + packetSize + "\" \"" + mediaFileModel.TransFileExportPath + "\" -y";
                    if (speedGifEnum != SpeedGifEnum.Auto)//自动时，不需要调速时间对应了
                    {
                        transArg = "-hide_banner -loglevel warning -progress pipe:1 -i \"" + inFile + "\"" + " -filter_complex \"[0:0]" + speed + "[o65535];[o65535]scale=w=640:h=360[o59];movie=" + FFmpegUtil.GetFFmpegWaterPng() + "[wm];[o59][wm]overlay=0:0[o60]\" -map [\"o60\"] -b:0 \"" + bitRateValue + "\" -r:0 \"" + frameRate + "\" -max_muxing_queue_size \"" + packetSize + "\" \"" + mediaFileModel.TransFileExportPath + "\" -y";
                    }
                }
            }
            else
            {
                if (qualityType == GifConvertQualityType.Default)
                {
                    // VIP commands drop the movie and overlay stages, so o59, the scaled stream,
                    // is mapped directly.
                    transArg = "-hide_banner -loglevel warning -progress pipe:1 -i \"" + inFile + "\"" + " -filter_complex \"[0:0]scale=w=640:h=360[o59]\" -map [\"o59\"] -b:0 \"" + bitRateValue + "\" -r:0 \"" + frameRate + "\" -max_muxing_queue_size \"" + packetSize + "\" \"" + mediaFileModel.TransFileExportPath + "\" -y";
                    if (speedGifEnum != SpeedGifEnum.Auto)//自动时，不需要调速时间对应了
                    {
                        transArg = "-hide_banner -loglevel warning -progress pipe:1 -i \"" + inFile + "\"" + " -filter_complex \"[0:0]" + speed + "[o65535];[o65535]scale=w=640:h=360[o59]\" -map [\"o59\"] -b:0 \"" + bitRateValue + "\" -r:0 \"" + frameRate + "\" -max_muxing_queue_size \"" + packetSize + "\" \"" + mediaFileModel.TransFileExportPath + "\" -y";
                    }
                }
                else if (qualityType == GifConvertQualityType.ClarityFirst)
                {
                    //没有设置比特率的画质
                    transArg = "-hide_banner -loglevel warning -progress pipe:1 -i \"" + inFile + "\"" + " -filter_complex \"[0:0]scale=w=640:h=360,split[s1][s2];[s1]palettegen[pal];[s2][pal]paletteuse[o59]\" -map [\"o59\"] -r:0 \"" + frameRate + "\" -max_muxing_queue_size \"" + packetSize + "\" \"" + mediaFileModel.TransFileExportPath + "\" -y";
                    if (speedGifEnum != SpeedGifEnum.Auto)//自动时，不需要调速时间对应了
                    {
                        // For VIP ClarityFirst, the palette stages run straight on the scaled
                        // stream and end at o59.
                        transArg = "-hide_banner -loglevel warning -progress pipe:1 -i \"" + inFile + "\"" + " -filter_complex \"[0:0]" + speed + "[o65535];[o65535]scale=w=640:h=360,split[s1][s2];[s1]palettegen[pal];[s2][pal]paletteuse[o59]\" -map [\"o59\"] -r:0 \"" + frameRate + "\" -max_muxing_queue_size \"" + packetSize + "\" \"" + mediaFileModel.TransFileExportPath + "\" -y";
                    }
                }
                else if (qualityType == GifConvertQualityType.SizeFirst)
                {
                    bitRateValue = "2304000";
                    // Same as the VIP Default command, with the lowered bit rate.
                    transArg = "-hide_banner -loglevel warning -progress pipe:1 -i \"" + inFile + "\"" + " -filter_complex \"[0:0]scale=w=640:h=360[o59]\" -map [\"o59\"] -b:0 \"" + bitRateValue + "\" -r:0 \"" + frameRate + "\" -max_muxing_queue_size \"" + packetSize + "\" \"" + mediaFileModel.TransFileExportPath + "\" -y";
                    if (speedGifEnum != SpeedGifEnum.Auto)//自动时，不需要调速时间对应了
                    {
                        transArg = "-hide_banner -loglevel warning -progress pipe:1 -i \"" + inFile + "\"" + " -filter_complex \"[0:0]" + speed + "[o65535];[o65535]scale=w=640:h=360[o59]\" -map [\"o59\"] -b:0 \"" + bitRateValue + "\" -r:0 \"" + frameRate + "\" -max_muxing_queue_size \"" + packetSize + "\" \"" + mediaFileModel.TransFileExportPath + "\" -y";
                    }
                }
            }
            return transArg;
        }
        /// <summary>
        /// Builds the clipped-video to GIF command from the GifFormatInfo set by
        /// ConfigVideoGifModel. The chain trims to StartTime..EndTime, resets timestamps,
        /// optionally retimes, crops ClipRect, scales to Resolution_W wide and pads onto a black
        /// Resolution_W by Resolution_H canvas. Without VIP, the watermark is then overlaid at the
        /// centre. The quality choices map to bit rate and palette stages as in
        /// GetVideoToGifArgram.
        /// </summary>
        public static string GetClipVideoToGifArgram(MediaFileModel mediaFileModel, GifConvertQualityType qualityType, RateEnum rateEnum, SpeedGifEnum speedGifEnum)
        {
            string transFileExportPath = mediaFileModel.TransFileExportPath;
            string fileName = mediaFileModel.GifFormatInfo.FileName + "." + mediaFileModel.MediaFormatItem.Foramt.ToLower();
            // The output path is settled the same way as in GetVideoToGifArgram, but the name
            // comes from GifFormatInfo.FileName.
            if (!File.Exists(transFileExportPath))
            {
                TransPathUntil.CreatUserRoleFilePath(fileName, "", false);
            }
            else
            {
                string exitFileName = TransPathUntil.ConfigNoExitFileName(fileName);
                mediaFileModel.TransFileExportPath = Path.Combine(ValueBase.OutputFolder, exitFileName);
            }
            string inFile = mediaFileModel.FilePath;
            string transArg = "";
            string bitRateValue = "6912000";
            string packetSize = "32000";
            // This is the crop's width-to-height ratio. For a crop of 800x300, the ratio is about
            // 2.67.
            double square = mediaFileModel.GifFormatInfo.ClipRect.Width / mediaFileModel.GifFormatInfo.ClipRect.Height;
            // width holds the height the crop takes once scaled to Resolution_W wide with its
            // ratio kept. A ratio of 2.67 at Resolution_W 640 gives 240.
            int width = (int)(mediaFileModel.GifFormatInfo.Resolution_W / square);
            // height holds the top padding that centres that band vertically. The cast truncates
            // the difference before integer division, so Resolution_H 360 with a band of 240 gives
            // (360 - 240) / 2 = 60, and 361 would also give 60.
            int height = (int)(mediaFileModel.GifFormatInfo.Resolution_H - width) / 2;
            string frameRate = GetVideoToGIFFrameRate(rateEnum);
            string speed = GetVideoToGIFSpeed(speedGifEnum);
            if (false == Torlavex.AppBase.AppManager.Current.Account.User.IsVip)
            {
                if (qualityType == GifConvertQualityType.Default)
                {
                    // trim keeps the source timestamps, so setpts=PTS-STARTPTS makes the clip
                    // start at zero for the later filters and the muxer. A StartTime of 2.5 s
                    // appears as trim=start=2500ms. After crop, scale and pad produce o59, and the
                    // watermark is overlaid at (W-w)/2:(H-h)/2, the centre of the frame.
                    transArg = $"-hide_banner -loglevel warning -progress pipe:1 -i \"{inFile}\" -filter_complex " +
                        $"\"[0:0]trim=start={mediaFileModel.GifFormatInfo.StartTime.TotalMilliseconds}ms:end={mediaFileModel.GifFormatInfo.EndTime.TotalMilliseconds}ms,setpts=PTS-STARTPTS,crop='{(int)mediaFileModel.GifFormatInfo.ClipRect.Width}:{(int)mediaFileModel.GifFormatInfo.ClipRect.Height}:{(int)mediaFileModel.GifFormatInfo.ClipRect.X}:{mediaFileModel.GifFormatInfo.ClipRect.Y}'" +
                        $"[o65535];[o65535]scale=w={(int)mediaFileModel.GifFormatInfo.Resolution_W}:h={width},pad={(int)mediaFileModel.GifFormatInfo.Resolution_W}:{(int)mediaFileModel.GifFormatInfo.Resolution_H}:0:{height}:0x000000[o59];" +
                        $"movie={FFmpegUtil.GetFFmpegWaterPng()}[wm];" +
                        $"[o59][wm]overlay=(W-w)/2:(H-h)/2[o60]\"" +
                        $" -map [\"o60\"]" +
                        $" -b:0 \"{bitRateValue}\"" +
                        $" -r:0 \"{frameRate}\"" +
                        $" -max_muxing_queue_size \"{packetSize}\"" +
                        $" \"{mediaFileModel.TransFileExportPath}\"" +
                        $" -y";
                    if (speedGifEnum != SpeedGifEnum.Auto)
                    {
                        // The speed factor comes after the timestamp reset, so it scales
                        // clip-relative times. A 4 second clip with SpeedTimesTwo lasts 8 seconds.
                        transArg = $"-hide_banner -loglevel warning -progress pipe:1 -i \"{inFile}\" -filter_complex " +
                        $"\"[0:0]trim=start={mediaFileModel.GifFormatInfo.StartTime.TotalMilliseconds}ms:end={mediaFileModel.GifFormatInfo.EndTime.TotalMilliseconds}ms," +
                        $"setpts=PTS-STARTPTS,{speed},crop='{(int)mediaFileModel.GifFormatInfo.ClipRect.Width}:{(int)mediaFileModel.GifFormatInfo.ClipRect.Height}:{(int)mediaFileModel.GifFormatInfo.ClipRect.X}:{mediaFileModel.GifFormatInfo.ClipRect.Y}'" +
                        $"[o65535];[o65535]scale=w={(int)mediaFileModel.GifFormatInfo.Resolution_W}:h={width},pad={(int)mediaFileModel.GifFormatInfo.Resolution_W}:{(int)mediaFileModel.GifFormatInfo.Resolution_H}:0:{height}:0x000000[o59];" +
                        $"movie={FFmpegUtil.GetFFmpegWaterPng()}[wm];" +
                        $"[o59][wm]overlay=(W-w)/2:(H-h)/2[o60]\"" +
                        $" -map [\"o60\"]" +
                        $" -b:0 \"{bitRateValue}\"" +
                        $" -r:0 \"{frameRate}\"" +
                        $" -max_muxing_queue_size \"{packetSize}\"" +
                        $" \"{mediaFileModel.TransFileExportPath}\"" +
                        $" -y";
                    }
                }
                else if (qualityType == GifConvertQualityType.ClarityFirst)
                {
                    //没有设置比特率的画质
                    transArg = $"-hide_banner -loglevel warning -progress pipe:1 -i \"{inFile}\" -filter_complex " +
                        $"\"[0:0]trim=start={mediaFileModel.GifFormatInfo.StartTime.TotalMilliseconds}ms:end={mediaFileModel.GifFormatInfo.EndTime.TotalMilliseconds}ms,setpts=PTS-STARTPTS,crop='{(int)mediaFileModel.GifFormatInfo.ClipRect.Width}:{(int)mediaFileModel.GifFormatInfo.ClipRect.Height}:{(int)mediaFileModel.GifFormatInfo.ClipRect.X}:{mediaFileModel.GifFormatInfo.ClipRect.Y}'" +
                        $"[o65535];[o65535]scale=w={(int)mediaFileModel.GifFormatInfo.Resolution_W}:h={width},pad={(int)mediaFileModel.GifFormatInfo.Resolution_W}:{(int)mediaFileModel.GifFormatInfo.Resolution_H}:0:{height}:0x000000" +
                        $"[o59];" +
                        $"movie={FFmpegUtil.GetFFmpegWaterPng()}[wm];" +
                        $"[o59][wm]overlay=(W-w)/2:(H-h)/2,split[s1][s2];[s1]palettegen[pal];[s2][pal]paletteuse[o60]\"" +
                        $" -map [\"o60\"]" +
                        $" -r:0 \"{frameRate}\"" +
                        $" -max_muxing_queue_size \"{packetSize}\"" +
                        $" \"{mediaFileModel.TransFileExportPath}\"" +
                        $" -y";
                    if (speedGifEnum != SpeedGifEnum.Auto)//自动时，不需要调速时间对应了
                    {
                        // The palette stages run after the centred watermark overlay, so the
                        // palette is built from the watermarked frames.
                        transArg = $"-hide_banner -loglevel warning -progress pipe:1 -i \"{inFile}\" -filter_complex " +
                        $"\"[0:0]trim=start={mediaFileModel.GifFormatInfo.StartTime.TotalMilliseconds}ms:end={mediaFileModel.GifFormatInfo.EndTime.TotalMilliseconds}ms," +
                        $"setpts=PTS-STARTPTS,{speed},crop='{(int)mediaFileModel.GifFormatInfo.ClipRect.Width}:{(int)mediaFileModel.GifFormatInfo.ClipRect.Height}:{(int)mediaFileModel.GifFormatInfo.ClipRect.X}:{mediaFileModel.GifFormatInfo.ClipRect.Y}'" +
                        $"[o65535];[o65535]scale=w={(int)mediaFileModel.GifFormatInfo.Resolution_W}:h={width},pad={(int)mediaFileModel.GifFormatInfo.Resolution_W}:{(int)mediaFileModel.GifFormatInfo.Resolution_H}:0:{height}:0x000000" +
                        $"[o59];" +
                        $"movie={FFmpegUtil.GetFFmpegWaterPng()}[wm];" +
                        $"[o59][wm]overlay=(W-w)/2:(H-h)/2,split[s1][s2];[s1]palettegen[pal];[s2][pal]paletteuse[o60]\"" +
                        $" -map [\"o60\"]" +
                        $" -b:0 \"{bitRateValue}\"" +
                        $" -r:0 \"{frameRate}\"" +
                        $" -max_muxing_queue_size \"{packetSize}\"" +
                        $" \"{mediaFileModel.TransFileExportPath}\"" +
                        $" -y";
                    }
                }
                else if (qualityType == GifConvertQualityType.SizeFirst)
                {
                    // SizeFirst keeps the Default clip chain but lowers the bit rate.
                    bitRateValue = "2304000";
                    transArg = $"-hide_banner -loglevel warning -progress pipe:1 -i \"{inFile}\" -filter_complex " +
                        $"\"[0:0]trim=start={mediaFileModel.GifFormatInfo.StartTime.TotalMilliseconds}ms:end={mediaFileModel.GifFormatInfo.EndTime.TotalMilliseconds}ms,setpts=PTS-STARTPTS,crop='{(int)mediaFileModel.GifFormatInfo.ClipRect.Width}:{(int)mediaFileModel.GifFormatInfo.ClipRect.Height}:{(int)mediaFileModel.GifFormatInfo.ClipRect.X}:{mediaFileModel.GifFormatInfo.ClipRect.Y}'" +
                        $"[o65535];[o65535]scale=w={(int)mediaFileModel.GifFormatInfo.Resolution_W}:h={width},pad={(int)mediaFileModel.GifFormatInfo.Resolution_W}:{(int)mediaFileModel.GifFormatInfo.Resolution_H}:0:{height}:0x000000[o59];" +
                        $"movie={FFmpegUtil.GetFFmpegWaterPng()}[wm];" +
                        $"[o59][wm]overlay=(W-w)/2:(H-h)/2[o60]\"" +
                        $" -map [\"o60\"]" +
                        $" -b:0 \"{bitRateValue}\"" +
                        $" -r:0 \"{frameRate}\"" +
                        $" -max_muxing_queue_size \"{packetSize}\"" +
                        $" \"{mediaFileModel.TransFileExportPath}\"" +
                        $" -y";
                    if (speedGifEnum != SpeedGifEnum.Auto)//自动时，不需要调速时间对应了
                    {
                        transArg = $"-hide_banner -loglevel warning -progress pipe:1 -i \"{inFile}\" -filter_complex " +
                        $"\"[0:0]trim=start={mediaFileModel.GifFormatInfo.StartTime.TotalMilliseconds}ms:end={mediaFileModel.GifFormatInfo.EndTime.TotalMilliseconds}ms," +
                        $"setpts=PTS-STARTPTS,{speed},crop='{(int)mediaFileModel.GifFormatInfo.ClipRect.Width}:{(int)mediaFileModel.GifFormatInfo.ClipRect.Height}:{(int)mediaFileModel.GifFormatInfo.ClipRect.X}:{mediaFileModel.GifFormatInfo.ClipRect.Y}'" +
                        $"[o65535];[o65535]scale=w={(int)mediaFileModel.GifFormatInfo.Resolution_W}:h={width},pad={(int)mediaFileModel.GifFormatInfo.Resolution_W}:{(int)mediaFileModel.GifFormatInfo.Resolution_H}:0:{height}:0x000000[o59];" +
                        $"movie={FFmpegUtil.GetFFmpegWaterPng()}[wm];" +
                        $"[o59][wm]overlay=(W-w)/2:(H-h)/2[o60]\"" +
                        $" -map [\"o60\"]" +
                        $" -b:0 \"{bitRateValue}\"" +
                        $" -r:0 \"{frameRate}\"" +
                        $" -max_muxing_queue_size \"{packetSize}\"" +
                        $" \"{mediaFileModel.TransFileExportPath}\"" +
                        $" -y";
                    }
                }
            }
            else
            {
                if (qualityType == GifConvertQualityType.Default)
                {
                    // VIP clip commands keep the trim, crop, scale and pad stages, drop the
                    // watermark input, and map o59 directly.
                    transArg = $"-hide_banner -loglevel warning -progress pipe:1 -i \"{inFile}\" -filter_complex " +
                        $"\"[0:0]trim=start={mediaFileModel.GifFormatInfo.StartTime.TotalMilliseconds}ms:end={mediaFileModel.GifFormatInfo.EndTime.TotalMilliseconds}ms" +
                        $",setpts=PTS-STARTPTS,crop='{(int)mediaFileModel.GifFormatInfo.ClipRect.Width}:{(int)mediaFileModel.GifFormatInfo.ClipRect.Height}:{(int)mediaFileModel.GifFormatInfo.ClipRect.X}:{mediaFileModel.GifFormatInfo.ClipRect.Y}'" +
                        $"[o65535];[o65535]scale=w={(int)mediaFileModel.GifFormatInfo.Resolution_W}:h={width},pad={(int)mediaFileModel.GifFormatInfo.Resolution_W}:{(int)mediaFileModel.GifFormatInfo.Resolution_H}:0:{height}:0x000000" +
                        $"[o59]\"" +
                        $" -map [\"o59\"]" +
                        $" -b:0 \"{bitRateValue}\"" +
                        $" -r:0 \"{frameRate}\"" +
                        $" -max_muxing_queue_size \"{packetSize}\"" +
                        $" \"{mediaFileModel.TransFileExportPath}\"" +
                        $" -y";
                    if (speedGifEnum != SpeedGifEnum.Auto)//自动时，不需要调速时间对应了
                    {
                        transArg = $"-hide_banner -loglevel warning -progress pipe:1 -i \"{inFile}\" -filter_complex " +
                        $"\"[0:0]trim=start={mediaFileModel.GifFormatInfo.StartTime.TotalMilliseconds}ms:end={mediaFileModel.GifFormatInfo.EndTime.TotalMilliseconds}ms,setpts=PTS-STARTPTS," +
                        $"{speed},crop='{(int)mediaFileModel.GifFormatInfo.ClipRect.Width}:{(int)mediaFileModel.GifFormatInfo.ClipRect.Height}:{(int)mediaFileModel.GifFormatInfo.ClipRect.X}:{mediaFileModel.GifFormatInfo.ClipRect.Y}'" +
                        $"[o65535];[o65535]scale=w={(int)mediaFileModel.GifFormatInfo.Resolution_W}:h={width},pad={(int)mediaFileModel.GifFormatInfo.Resolution_W}:{(int)mediaFileModel.GifFormatInfo.Resolution_H}:0:{height}:0x000000" +
                        $"[o59]\"" +
                        $" -map [\"o59\"]" +
                        $" -b:0 \"{bitRateValue}\"" +
                        $" -r:0 \"{frameRate}\"" +
                        $" -max_muxing_queue_size \"{packetSize}\"" +
                        $" \"{mediaFileModel.TransFileExportPath}\"" +
                        $" -y";
                    }
                }
                else if (qualityType == GifConvertQualityType.ClarityFirst)
                {
                    //没有设置比特率的画质
                    transArg = $"-hide_banner -loglevel warning -progress pipe:1 -i \"{inFile}\" -filter_complex " +
                        $"\"[0:0]trim=start={mediaFileModel.GifFormatInfo.StartTime.TotalMilliseconds}ms:end={mediaFileModel.GifFormatInfo.EndTime.TotalMilliseconds}ms," +
                        $"setpts=PTS-STARTPTS,crop='{(int)mediaFileModel.GifFormatInfo.ClipRect.Width}:{(int)mediaFileModel.GifFormatInfo.ClipRect.Height}:{(int)mediaFileModel.GifFormatInfo.ClipRect.X}:{mediaFileModel.GifFormatInfo.ClipRect.Y}'" +
                        $"[o65535];[o65535]scale=w={(int)mediaFileModel.GifFormatInfo.Resolution_W}:h={width},pad={(int)mediaFileModel.GifFormatInfo.Resolution_W}:{(int)mediaFileModel.GifFormatInfo.Resolution_H}:0:{height}:0x000000,split[s1][s2];[s1]palettegen[pal];[s2][pal]paletteuse[o59]\"" +
                        $" -map [\"o59\"]" +
                        $" -r:0 \"{frameRate}\"" +
                        $" -max_muxing_queue_size \"{packetSize}\"" +
                        $" \"{mediaFileModel.TransFileExportPath}\"" +
                        $" -y";
                    if (speedGifEnum != SpeedGifEnum.Auto)//自动时，不需要调速时间对应了
                    {
                        // For VIP ClarityFirst with a speed change, the palette stages follow pad,
                        // and paletteuse writes the mapped o59.
                        transArg = $"-hide_banner -loglevel warning -progress pipe:1 -i \"{inFile}\" -filter_complex " +
                        $"\"[0:0]trim=start={mediaFileModel.GifFormatInfo.StartTime.TotalMilliseconds}ms:end={mediaFileModel.GifFormatInfo.EndTime.TotalMilliseconds}ms,setpts=PTS-STARTPTS,{speed}," +
                        $"crop='{(int)mediaFileModel.GifFormatInfo.ClipRect.Width}:{(int)mediaFileModel.GifFormatInfo.ClipRect.Height}:{(int)mediaFileModel.GifFormatInfo.ClipRect.X}:{mediaFileModel.GifFormatInfo.ClipRect.Y}'" +
                        $"[o65535];[o65535]scale=w={(int)mediaFileModel.GifFormatInfo.Resolution_W}:h={width},pad={(int)mediaFileModel.GifFormatInfo.Resolution_W}:{(int)mediaFileModel.GifFormatInfo.Resolution_H}:0:{height}:0x000000,split[s1][s2];" +
                        $"[s1]palettegen[pal];[s2][pal]paletteuse[o59]\"" +
                        $" -map [\"o59\"]" +
                        $" -b:0 \"{bitRateValue}\"" +
                        $" -r:0 \"{frameRate}\"" +
                        $" -max_muxing_queue_size \"{packetSize}\"" +
                        $" \"{mediaFileModel.TransFileExportPath}\"" +
                        $" -y";
                    }
                }
                else if (qualityType == GifConvertQualityType.SizeFirst)
                {
                    // VIP SizeFirst is the VIP Default chain with the lowered bit rate.
                    bitRateValue = "2304000";
                    transArg = $"-hide_banner -loglevel warning -progress pipe:1 -i \"{inFile}\" -filter_complex " +
                        $"\"[0:0]trim=start={mediaFileModel.GifFormatInfo.StartTime.TotalMilliseconds}ms:end={mediaFileModel.GifFormatInfo.EndTime.TotalMilliseconds}ms,setpts=PTS-STARTPTS,crop='{(int)mediaFileModel.GifFormatInfo.ClipRect.Width}:{(int)mediaFileModel.GifFormatInfo.ClipRect.Height}:{(int)mediaFileModel.GifFormatInfo.ClipRect.X}:{mediaFileModel.GifFormatInfo.ClipRect.Y}'" +
                        $"[o65535];[o65535]scale=w={(int)mediaFileModel.GifFormatInfo.Resolution_W}:h={width},pad={(int)mediaFileModel.GifFormatInfo.Resolution_W}:{(int)mediaFileModel.GifFormatInfo.Resolution_H}:0:{height}:0x000000[o59]\"" +
                        $" -map [\"o59\"]" +
                        $" -b:0 \"{bitRateValue}\"" +
                        $" -r:0 \"{frameRate}\"" +
                        $" -max_muxing_queue_size \"{packetSize}\"" +
                        $" \"{mediaFileModel.TransFileExportPath}\"" +
                        $" -y";
                    if (speedGifEnum != SpeedGifEnum.Auto)//自动时，不需要调速时间对应了
                    {
                        transArg = $"-hide_banner -loglevel warning -progress pipe:1 -i \"{inFile}\" -filter_complex " +
                        $"\"[0:0]trim=start={mediaFileModel.GifFormatInfo.StartTime.TotalMilliseconds}ms:end={mediaFileModel.GifFormatInfo.EndTime.TotalMilliseconds}ms,setpts=PTS-STARTPTS,{speed}," +
                        $"crop='{(int)mediaFileModel.GifFormatInfo.ClipRect.Width}:{(int)mediaFileModel.GifFormatInfo.ClipRect.Height}:{(int)mediaFileModel.GifFormatInfo.ClipRect.X}:{mediaFileModel.GifFormatInfo.ClipRect.Y}'" +
                        $"[o65535];[o65535]scale=w={(int)mediaFileModel.GifFormatInfo.Resolution_W}:h={width},pad={(int)mediaFileModel.GifFormatInfo.Resolution_W}:{(int)mediaFileModel.GifFormatInfo.Resolution_H}:0:{height}:0x000000[o59]\"" +
                        $" -map [\"o59\"]" +
                        $" -b:0 \"{bitRateValue}\"" +
                        $" -r:0 \"{frameRate}\"" +
                        $" -max_muxing_queue_size \"{packetSize}\"" +
                        $" \"{mediaFileModel.TransFileExportPath}\"" +
                        $" -y";
                    }
                }
            }
            return transArg;
        }
        /// <summary>
        /// Makes a clip model from the original. The result of Clone gets a new GifClipFormatInfo
        /// that holds the time window, crop rectangle, output size, quality, speed and frame rate,
        /// which GetClipVideoToGifArgram later reads. IsGifFormatInfo is then set to true.
        /// </summary>
        public static MediaFileModel ConfigVideoGifModel(MediaFileModel orgMediaFileModel, System.Collections.ObjectModel.ObservableCollection<MediaFileModel> list, TimeSpan startTime, TimeSpan endTime, GifConvertQualityType qualityType, RateEnum rateEnum, SpeedGifEnum speedGifEnum,
            Rect RealRect, double Resolution_W, double Resolution_H)
        {
            MediaFileModel mediaFileModel = (MediaFileModel)orgMediaFileModel.Clone();
            GifClipFormatInfo gifFormatInfo = new GifClipFormatInfo() { };
            string orginFileName = orgMediaFileModel.OrginFileName + "_1";
            // The name is OrginFileName plus "_1", checked by ConfigDifferentFileName against the
            // items already in list. For an empty list, the plain name is used, so "holiday" gives
            // "holiday_1".
            orginFileName = TransPathUntil.ConfigDifferentFileName(orgMediaFileModel.OrginFileName + "_1", list);
            if (list.Count == 0)
            {
                orginFileName = orgMediaFileModel.OrginFileName + "_1";
            }
            gifFormatInfo.OrginFileName = orginFileName;
            // Both names start out equal. FileName is the one GetClipVideoToGifArgram uses for the
            // output file.
            gifFormatInfo.FileName = orginFileName;
            gifFormatInfo.QualityType = qualityType;
            // RealRect is the crop area in the source frame. Resolution_W and Resolution_H set the
            // final canvas size used by scale and pad.
            gifFormatInfo.ClipRect = RealRect;
            gifFormatInfo.Resolution_W = Resolution_W;
            gifFormatInfo.Resolution_H = Resolution_H;
            gifFormatInfo.StartTime = startTime;
            gifFormatInfo.EndTime = endTime;
            gifFormatInfo.SpeedSeleGifEnum = speedGifEnum;
            gifFormatInfo.RateGifEnum = rateEnum;
            mediaFileModel.GifFormatInfo = gifFormatInfo;
            mediaFileModel.IsGifFormatInfo = true;
            return mediaFileModel;
        }

        /// <summary>
        /// Builds the picture conversion command. The output size is the chosen resolution, as
        /// width*height; Auto keeps the picture's own size. Without VIP, the watermark image
        /// is a second input overlaid at the centre. An empty size leaves -s out, so FFmpeg keeps
        /// the source size.
        /// </summary>
        public static string GetPicTransArgram(MediaFileModel mediaFileModel,SuffixPicEnum suffixePicEnum, ResolutionPicEnum resolutionPicEnum)
        {
            double totalSeconds = mediaFileModel.Duration.TotalSeconds;
            string transFileExportPath = mediaFileModel.TransFileExportPath;
            string fileName = mediaFileModel.OutFileName + "." + mediaFileModel.MediaFormatItem.Foramt.ToLower();
            // The output path is settled the same way as in the GIF builders, before any string
            // embeds it.
            if (!File.Exists(transFileExportPath))
            {
                TransPathUntil.CreatUserRoleFilePath(fileName, "", false);
            }
            else
            {
                string exitFileName = TransPathUntil.ConfigNoExitFileName(fileName);
                mediaFileModel.TransFileExportPath = Path.Combine(ValueBase.OutputFolder, exitFileName);
            }
            string inFile = mediaFileModel.FilePath;
            string pictureMaxSize = mediaFileModel.MediaFormatItem.SoundQuality;
            // If SoundQuality isn't "自动", the resolution choice replaces it. If the result is then
            // "自动", either because Auto was chosen or because SoundQuality already held it, the
            // size is left empty, so the picture keeps its own size.
            if (!pictureMaxSize.Equals("自动"))
            {
                pictureMaxSize = GetPicResoult(resolutionPicEnum);
            }
            if (pictureMaxSize.Equals("自动"))
            {
                pictureMaxSize = "";
            }
            string transArg = "";
            if (false == Torlavex.AppBase.AppManager.Current.Account.User.IsVip)
            {
                if (true == string.IsNullOrEmpty(pictureMaxSize))
                {
                    // FFmpeg's overlay places input 1, the watermark, over input 0 at
                    // (W-w)/2:(H-h)/2, the centre.
                    transArg = "-hide_banner -loglevel warning -progress pipe:1 -i " + "\"" + inFile + "\"" + " -i " + FFmpegUtil.GetFFmpegWaterPng() + " -filter_complex \"[0:v][1:v]overlay = (W-w)/2:(H-h)/2\"" + " \"" + mediaFileModel.TransFileExportPath + "\" -y";
                }
                else
                {
                    // -s resizes the overlaid frame to the chosen width*height.
                    transArg = "-hide_banner -loglevel warning -progress pipe:1 -i " + "\"" + inFile + "\"" + " -i " + FFmpegUtil.GetFFmpegWaterPng() + " -filter_complex \"[0:v][1:v]overlay = (W-w)/2:(H-h)/2\" -s " + pictureMaxSize + " " + "\"" + mediaFileModel.TransFileExportPath + "\" -y";
                }
            }
            else
            {
                if (true == string.IsNullOrEmpty(pictureMaxSize))
                {
                    // VIP with no size set just converts the format through FFmpeg.
                    transArg = "-hide_banner -loglevel warning -progress pipe:1 -i " + "\"" + inFile + "\"" + " \"" + mediaFileModel.TransFileExportPath + "\" -y";
                }
                else
                {
                    // VIP output has no watermark input, and -s resizes it to the chosen size.
                    transArg = "-hide_banner -loglevel warning -progress pipe:1 -i " + "\"" + inFile + "\"" + " -s " + pictureMaxSize + " " + "\"" + mediaFileModel.TransFileExportPath + "\" -y";
                }
            }
            return transArg;
        }
    }
}
