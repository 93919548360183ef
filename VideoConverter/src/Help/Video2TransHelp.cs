/*
 * Builds the FFmpeg command-line arguments for converting one media file, leaving out the output
 * path. Video targets get a filter graph that trims by start and end in milliseconds, optionally
 * flips, changes speed and crops, then scales and pads to the target resolution. Users without VIP
 * also get a centred watermark overlay. AMV, FLV, 3GP/3G2 and MTS targets change stream indices,
 * sample rates or tempo filters. Audio-only targets just trim and re-encode the audio stream.
 */
using Torlavex.AppBase;
using Torlavex.AppBase.Account;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Windows;
using VideoConverter.Enums;
using VideoConverter.FFmpeg.Util;
using VideoConverter.Help;
using VideoConverter.Model;

namespace VideoConverter.Help
{
    /// <summary>
    /// 视频转视频的帮助类
    /// </summary>
    public class Video2TransHelp
    {
        /// <summary>
        /// 通用视频转视频帮助类
        /// </summary>
        /// <param name="model">格式化视频模型</param>
        /// <param name="outPath">输出路径参数</param>
        /// <returns></returns>
        public static string VideoTransToArgumentString(MediaFileModel model, string outPath)
        {
            // Common prefix: the banner is hidden, only warnings are logged, and progress goes to
            // stdout as key=value lines for the caller to read.
            string arguments = $"-hide_banner -loglevel warning -progress pipe:1 -i \"{model.FilePath}\"";
            double w = model.VideoWH.Item1;
            double h = model.VideoWH.Item2;
            // Stays "1" without clip info. With clip info it holds 1/Speed as the setpts factor:
            // Speed 2 gives "0.5", halving timestamps so playback runs twice as fast.
            string speed = "1";
            string cropStr = $"'{model.VideoWH.Item1}:{model.VideoWH.Item2}:0:0'";
            // Source aspect ratio as width/height. The cast forces floating division, so 1920x1080
            // gives 1.777….
            double scanleValue = (double)model.VideoWH.Item1 / model.VideoWH.Item2;
            int y = 0;
            int newW = 0;
            int newHeight = 0;
            int startTime = 0;
            int End = (int)model.Duration.TotalMilliseconds;
            bool isFlippedVertically = false;
            bool isCurrentScanleValue = false;
            bool isFlippedHorizontally = false;
            // Clip settings replace the whole-frame defaults: crop rectangle, its aspect, trim
            // window and flip flags.
            if (model.ClipInfo != null)
            {
                //裁剪操作
                w = model.ClipInfo.ClipRect.Width;
                h = model.ClipInfo.ClipRect.Height;
                speed = (1 / model.ClipInfo.Speed).ToString();
                cropStr = $"'{(int)model.ClipInfo.ClipRect.Width}:{(int)model.ClipInfo.ClipRect.Height}:{(int)model.ClipInfo.ClipRect.X}:{(int)model.ClipInfo.ClipRect.Y}'";
                scanleValue = model.ClipInfo.ClipRect.Width / model.ClipInfo.ClipRect.Height;
                startTime = (int)model.ClipInfo.StartTime.TotalMilliseconds;
                End = (int)model.ClipInfo.EndTime.TotalMilliseconds;
                isFlippedVertically = model.ClipInfo.IsFlippedVertically;
                isFlippedHorizontally = model.ClipInfo.IsFlippedHorizontally;
            }
            // The SoundQuality text is read as the target resolution: "1280x720" gives value1
            // "1280" and value2 "720". A "*" separator is also accepted, and with no separator
            // both values are the whole string.
            string[] soundSplit = model.MediaFormatItem.SoundQuality.Split(new char[] { 'x' });
            string value1 = soundSplit.First();
            string value2 = soundSplit.Last();
            if (model.MediaFormatItem.SoundQuality.Contains("*"))
            {
                string[] soundSplit1 = model.MediaFormatItem.SoundQuality.Split(new char[] { '*' });
                value1 = soundSplit1.First();
                value2 = soundSplit1.Last();
            }
            switch (model.MediaFormatItem.Foramt.ToLower())
            {
                // AMV needs dimensions that are multiples of 16, so each is rounded up: 270
                // becomes (16 + 1) × 16 = 272, while 720 stays. The target aspect then replaces
                // the source aspect.
                case var format when format.Contains("amv"): //amv模式需修改分辨率
                    if (double.Parse(value1) % 16 != 0)
                    {
                        int number = ((int)(double.Parse(value1) / 16) + 1) * 16;
                        value1 = number.ToString();
                    }
                    if (double.Parse(value2) % 16 != 0)
                    {
                        int height = ((int)(double.Parse(value2) / 16) + 1) * 16;
                        value2 = height.ToString();
                    }
                    scanleValue = double.Parse(value1) / double.Parse(value2);
                    break;
                case var format when format.Contains("3g2"): //3g2模式特殊
                    // 3G2 accepts only fixed sizes, so the target becomes the smallest listed size
                    // at least as wide; width 500 gives 704x576.
                    string findFormat3gv = VideoTransTo3G2ArgumentString(double.Parse(value1));
                    var widthSplit = findFormat3gv.Split(new char[] { 'x' });
                    value1 = widthSplit.First();
                    value2 = widthSplit.Last();
                    break;
            }
            // Letterbox sizing: newHeight is the height the target width needs at this aspect, and
            // y is the vertical padding. A 1920x1080 source into 1280x720 gives newHeight 720 and
            // y 0.
            newHeight = (int)(double.Parse(value1) / scanleValue);
            y = (int)(double.Parse(value2) - newHeight) / 2;
            // When that height exceeds the target height, sizing goes by height instead. For
            // 640x480 into 1280x720, newHeight 960 > 480, so h/w = 0.75, newW = 720 / 0.75 = 960,
            // and y = (1280 − 960) / 2 = 160, used as the horizontal pad offset.
            isCurrentScanleValue = double.Parse(value2) < newHeight;
            if (isCurrentScanleValue)
            {
                scanleValue = h / w;
                newW = (int)(double.Parse(value2) / scanleValue);
                y = (int)(double.Parse(value1) - newW) / 2;
                // A non-positive offset means the scaled width fills the frame, so it is pinned to
                // the target width with no padding.
                if (y <= 0)
                {
                    y = 0;
                    newW = (int)double.Parse(value1);
                }
            }
            else
            {
                newHeight = (int)(double.Parse(value1) / scanleValue);
                y = (int)(double.Parse(value2) - newHeight) / 2;
                // Likewise, the letterbox height is capped at the target height when no padding is
                // left.
                if (y <= 0)
                {
                    y = 0;
                    if (double.Parse(value2) <= newHeight)
                    {
                        newHeight = int.Parse(value2);
                    }
                }
            }

            string changeSizeArguments = "";
            double tempEnd = End;
            if (model.MediaFormatItem.MediaType != MediaType.Audio)
            {
                string part1 = " -filter_complex";
                // Audio is taken from input stream 0:1 and video from 0:0. Trimming in
                // milliseconds and resetting timestamps with asetpts/setpts makes the cut start at
                // zero.
                string part2 = $"[0:1]atrim=start={startTime}ms:end={End}ms,asetpts=PTS-STARTPTS[o65535];";
                // For MTS with a speed change, the audio gets atempo filters so it keeps pace with
                // the video's setpts factor.
                if (model.MediaFormatItem.Foramt.ToLower().Contains("mts") && double.Parse(speed) != 1)
                {
                    part2 = $"[0:1]atrim=start={startTime}ms:end={End}ms,asetpts=PTS-STARTPTS";
                    part2 = VideoTransMTSArgumentPTS(speed, part2);
                    part2 += "[o65535];";
                }
                string part3 = $"[0:0]trim=start={startTime}ms:end={tempEnd}ms,setpts=PTS-STARTPTS,";
                string o65535 = "o65535";
                // AMV path: the video chain is trim, flips and crop into o65535, then scale and
                // pad into o59. Here part2 is reused for that video chain, so audio comes only
                // from aredata when a bitrate is set.
                if (model.MediaFormatItem.Foramt.ToLower().Contains("amv"))
                {
                    string part3rotate180 = "";
                    string part3Hflip = "";
                    if (isFlippedVertically)
                    {
                        // A vertical flip is expressed as a 180° rotation; when both flags are
                        // set, the rotation comes before hflip.
                        part3rotate180 = "rotate=180*PI/180,";
                    }
                    if (isFlippedHorizontally)
                    {
                        part3Hflip = "hflip,";
                    }
                    string part6 = "";
                    if (!string.IsNullOrEmpty(part3rotate180)) { part6 = part3rotate180; }
                    if (!string.IsNullOrEmpty(part3Hflip)) { part6 += part3Hflip; }
                    string part7 = $"crop={cropStr}[o65535];";
                    o65535 = "o59";
                    part2 = $"[0:0]trim=start={startTime}ms:end={tempEnd}ms,setpts=PTS-STARTPTS,{part6}{part7}";
                    if (isCurrentScanleValue)
                    {
                        // Pillarbox scales to newW by the target height and pads with y as the x
                        // offset. Otherwise it scales to the target width and pads vertically by
                        // y. Padding is black.
                        changeSizeArguments = $"[o65535]scale=w={newW}:h={int.Parse(value2)},pad={int.Parse(value1)}:{int.Parse(value2)}:{y}:0:0x000000[o59]";
                    }
                    else
                    {
                        changeSizeArguments = $"[o65535]scale=w={int.Parse(value1)}:h={newHeight},pad={int.Parse(value1)}:{int.Parse(value2)}:0:{y}:0x000000[o59]";
                    }
                    // Non-VIP accounts get the watermark image overlaid at the frame centre, and
                    // the mapped video label moves from o59 to o60.
                    if (!Torlavex.AppBase.AppManager.Current.Account.User.IsVip)
                    {
                        changeSizeArguments += ";movie=" + FFmpegUtil.GetFFmpegWaterPng() + "[wm];[o59][wm]overlay=(W-w)/2:(H-h)/2[o60];";
                        o65535 = "o60";
                    }
                    string aredata = "";
                    string orgArgument = "";
                    if (model.BitRate != null)
                    {
                        // AMV audio is resampled to 22050 Hz with a fixed channel layout and
                        // labelled o179, which the map below selects.
                        aredata = $"[0:1]atrim=start={startTime}ms:end={End}ms,asetpts=PTS-STARTPTS[o119];[o119]aresample=22050,aformat=channel_layouts=4[o179]";
                        orgArgument = $"\"{part2}{changeSizeArguments}{(changeSizeArguments.EndsWith(";") ? "" : ";")}{aredata}\"";
                    }
                    else
                    {
                        orgArgument = $"\"{part2}{changeSizeArguments}\"";
                    }
                    // Video is mapped first, so -b:0 sets the video bitrate.
                    string orgArgument2 = $" -map [\"{o65535}\"] -map [\"o179\"] -b:0 2413452";//视频音频编码
                    if (model.BitRate == null)
                    {
                        orgArgument2 = $" -map [\"{o65535}\"] -b:0 2413452";
                    }
                    string orgArgument3 = " -r:0 25.0 -block_size 882 ";//视频帧数
                    orgArgument = orgArgument + orgArgument2 + orgArgument3;
                    // Only Light and ExtremeSpeed add a preset; other modes leave the encoder
                    // default.
                    switch (model.ConvertMode)
                    {
                        case ConvertMode.Light:
                            orgArgument += " -preset veryfast";
                            break;
                        case ConvertMode.ExtremeSpeed:
                            orgArgument += " -preset medium";
                            break;
                    }
                    // Lets the muxer buffer more packets while waiting for all streams before it
                    // gives up.
                    orgArgument += " -max_muxing_queue_size 32000";
                    orgArgument = arguments + part1 + " " + orgArgument;
                    return orgArgument;
                }
                // Without a bitrate, no audio chain is built and only video is mapped.
                if (model.BitRate == null)
                {
                    part2 = "";
                }
                else
                {
                    // When the source FileFormat contains flv, the roles swap: audio comes from
                    // 0:0 and video from 0:1.
                    if (model.FileFormat.ToLower().Contains("flv"))
                    {
                        part2 = $"[0:0]atrim=start={startTime}ms:end={End}ms,asetpts=PTS-STARTPTS[o65535];";
                        part3 = $"[0:1]trim=start={startTime}ms:end={tempEnd}ms,setpts=PTS-STARTPTS,";
                    }
                    // 3GP/3G2 targets resample audio to 8000 Hz with a fixed channel layout, and
                    // the mapped audio label becomes o159.
                    if (model.MediaFormatItem.Foramt.ToLower().Contains("3gp") || model.MediaFormatItem.Foramt.ToLower().Contains("3g2"))
                    {
                        part2 = $"[0:1]atrim=start={startTime}ms:end={End}ms,asetpts=PTS-STARTPTS[o65535];[o65535]aresample=8000,aformat = channel_layouts=4[o159];";
                        o65535 = "o159";
                    }
                }
                string part3rotate1802 = "";
                string part3Hflip2 = "";
                if (isFlippedVertically)
                {
                    part3rotate1802 = "rotate=180*PI/180,";
                }
                if (isFlippedHorizontally)
                {
                    part3Hflip2 = "hflip,";
                }
                // Non-AMV video chain order: trim, flips, speed, crop into o59, scale and pad into
                // o119, then the optional watermark into o120.
                string part42 = $"setpts={double.Parse(speed).ToString(CultureInfo.InvariantCulture)}*PTS,";
                string part52 = $"crop={cropStr}[o59];";
                if (isCurrentScanleValue)
                {
                    changeSizeArguments = $"[o59]scale=w={newW}:h={int.Parse(value2)},pad={int.Parse(value1)}:{int.Parse(value2)}:{y}:0:0x000000[o119]";
                }
                else
                {
                    changeSizeArguments = $"[o59]scale=w={int.Parse(value1)}:h={newHeight},pad={int.Parse(value1)}:{int.Parse(value2)}:0:{y}:0x000000[o119]";
                }
                string part62 = "";
                if (!string.IsNullOrEmpty(part3rotate1802)) { part62 = part3rotate1802; }
                if (!string.IsNullOrEmpty(part3Hflip2)) { part62 += part3Hflip2; }
                string part72 = "";
                string o65535Last = "o119";
                if (!Torlavex.AppBase.AppManager.Current.Account.User.IsVip)
                {
                    part72 = $"\"{part2}{part3}{part62}{part42}{part52}" + changeSizeArguments + ";movie=" + FFmpegUtil.GetFFmpegWaterPng() + $"[wm];[o119][wm]overlay=(W-w)/2:(H-h)/2[o120]\"";
                    o65535Last = "o120";
                }
                else
                {
                    part72 = $"\"{part2}{part3}{part62}{part42}{part52}" + changeSizeArguments + "\"";
                }
                // Audio is mapped first, so video is output stream 1 and gets -b:1; with no audio,
                // video is stream 0.
                string part82 = $" -map [\"{o65535}\"] -map [\"{o65535Last}\"] -b:1 2413452";
                if (model.BitRate == null)
                {
                    part82 = $" -map [\"{o65535Last}\"] -b:0 2413452";
                }
                string part92 = part72 + part82;
                string orgArgument4 = arguments + part1 + " " + part92;
                // 3GP gets 25 fps on stream 1. All other formats, 3G2 included, get yuv420p on the
                // video stream's index.
                if (model.MediaFormatItem.Foramt.ToLower().Contains("3gp"))
                {
                    orgArgument4 += $"  -r:1 25.0";
                }
                else
                {
                    if (model.BitRate == null)
                    {
                        orgArgument4 += $" -pix_fmt:0 yuv420p";//视频管道
                    }
                    else
                    {
                        orgArgument4 += $" -pix_fmt:1 yuv420p";
                    }
                }

                switch (model.ConvertMode)
                {
                    case ConvertMode.Light:
                        orgArgument4 += " -preset veryfast";
                        break;
                    case ConvertMode.ExtremeSpeed:
                        orgArgument4 += " -preset medium";
                        break;
                }
                orgArgument4 += " -max_muxing_queue_size 32000";
                return orgArgument4;
            }
            else
            {

                // Audio-only targets trim stream 0:1 and encode it at 320 kbps; speed, crop and
                // watermark do not apply.
                string orgArgument5 = $"{arguments} -filter_complex \"[0:1]atrim=start={startTime}ms:end={End}ms,asetpts=PTS-STARTPTS[o65535]\" -map [\"o65535\"] -b:0 320000";
                switch (model.ConvertMode)
                {
                    case ConvertMode.Light:
                        orgArgument5 += " -preset faster";
                        break;
                    case ConvertMode.ExtremeSpeed:
                        orgArgument5 += " -preset medium";
                        break;
                }
                orgArgument5 += " -max_muxing_queue_size 32000";
                return orgArgument5;
            }
        }
        /// <summary>
        /// 视频分辨率是否符合3g格式
        /// </summary>
        /// <param name="width">视频宽</param>
        /// <returns></returns>
        public static string VideoTransTo3G2ArgumentString(double width)
        {
            List<string> values = new List<string> { "128x96", "176x144", "352x288", "704x576", "1408x1152" };
            bool result = false;
            foreach (string item in values)
            {
                var bhl = item.Split(new char[] { 'x' })[0];
                var itemValue = double.Parse(bhl);
                if (width <= itemValue)
                {
                    result = true;
                    return item;
                }
            }
            return result ? "128x96" : "1408x1152";
        }

        /// <summary>
        /// pts is the setpts factor (1 / Speed). Factors 2 and 4 slow the audio with one atempo of
        /// 0.5 or 0.25. Otherwise 1 / pts selects a chain of atempo=2.000 steps: "0.25" gives 4, so
        /// two steps make ×4. Other factors, such as 0.8, add nothing.
        /// </summary>
        public static string VideoTransMTSArgumentPTS(string pts, string orgArgument)
        {
            if (double.Parse(pts) == 2)
            {
                orgArgument += $",atempo=0.500";
            }
            else if (double.Parse(pts) == 4)
            {
                orgArgument += $",atempo=0.2500";
            }
            else
            {
                switch ((int)(1 / double.Parse(pts)))
                {
                    case 2:
                        orgArgument += $",atempo=2.000,atempo=1.000";
                        break;
                    case 4:
                        orgArgument += $",atempo=2.000,atempo=2.000,atempo=1.000";
                        break;
                    case 8:
                        orgArgument += $",atempo=2.000,atempo=2.000,atempo=2.000,atempo=1.000";
                        break;
                }
            }
            return orgArgument;
        }
    }
}
