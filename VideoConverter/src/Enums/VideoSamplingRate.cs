/*
 * Audio sample rates for output. Auto is 0 and is labelled automatic; the others name a fixed rate
 * in hertz. For example, Rate44100Hz has value 3 and means 44100 samples per second.
 */
using System.ComponentModel;

namespace VideoConverter.Enums
{
    public enum VideoSamplingRate
    {
        /// <summary>
        /// 源视频
        /// </summary>
        [Description("自动")]
        Auto,
        /// <summary>
        /// 22050 Hz
        /// </summary>
        [Description("22050 Hz")]
        Rate22050Hz,
        /// <summary>
        /// 32000 Hz
        /// </summary>
        [Description("32000 Hz")]
        Rate32000Hz,
        /// <summary>
        /// 44100 Hz
        /// </summary>
        [Description("44100 Hz")]
        Rate44100Hz,
        /// <summary>
        /// 48000 Hz
        /// </summary>
        [Description("48000 Hz")]
        Rate48000Hz,
    }
}
