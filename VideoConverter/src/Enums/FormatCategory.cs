/*
 * Tabs of the format picker, numbered from 0 in this order: recent, video, audio, device and
 * self-media platform; each has a Chinese Description label.
 */
using System.ComponentModel;

namespace VideoConverter.Enums
{
    public enum FormatCategory
    {
        /// <summary>
        /// 最近
        /// </summary>
        [Description("最近")]
        Recent,

        /// <summary>
        /// 视频
        /// </summary>
        [Description("视频")]
        Video,

        /// <summary>
        /// 音频
        /// </summary>
        [Description("音频")]
        Audio,

        /// <summary>
        /// 设备
        /// </summary>
        [Description("设备")]
        Device,

        /// <summary>
        /// 自媒体平台
        /// </summary>
        [Description("自媒体平台")]
        SelfMedia
    }
}
