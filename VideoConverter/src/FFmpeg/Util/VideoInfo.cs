/*
 * What ffprobe tells of a video file (FFmpegUtil.GetVideoInfo). BitRate is the audio bit rate in
 * kbit/s ("128"), measured from the packets where the audio stream names none (MKV), "" when that
 * gives nothing, and null when the file has no audio; the converters leave the audio out when it
 * is null.
 */
using System;

namespace VideoConverter.FFmpeg.Util
{
    public class VideoInfo
    {
        /// <summary>"1920x1080"</summary>
        public string Resolution { get; set; }
        public TimeSpan Duration { get; set; }
        public string BitRate { get; set; }
        /// <summary>"2000 kb/s"</summary>
        public string VideoBitRate { get; set; }
        /// <summary>"25 fps"</summary>
        public string FrameRate { get; set; }
        /// <summary>"44100 Hz"</summary>
        public string SamplingRate { get; set; }
        public string VideoEncode { get; set; }
        public string AudioEncode { get; set; }
    }

    /// <summary>What ffprobe tells of an audio file (FFmpegUtil.GetAudioInfo); BitRate in kbit/s.</summary>
    public class AudioInfo
    {
        public TimeSpan Duration { get; set; }
        public string BitRate { get; set; }
    }
}
