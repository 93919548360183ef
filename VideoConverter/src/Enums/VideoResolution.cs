/*
 * Video output frame sizes. Auto is 0 and each later member takes the next index, so the numeric
 * value says nothing about the size. The width and height appear in both the member name and the
 * Description, written as width*height. Most entries are landscape, but Resolution750x1334 is
 * portrait. Inserting a member in the middle shifts every later value.
 */
using System.ComponentModel;

namespace VideoConverter.Enums
{
    public enum VideoResolution
    {
        /// <summary>
        /// 自动
        /// </summary>
        [Description("自动")]
        Auto,

        [Description("240*160")]
        Resolution240x160,

        [Description("320*240")]
        Resolution320x240,

        [Description("480*320")]
        Resolution480x320,

        [Description("640*360")]
        Resolution640x360,

        [Description("640*480")]
        Resolution640x480,

        [Description("720*480")]
        Resolution720x480,

        [Description("768*576")]
        Resolution768x576,

        [Description("750*1334")]
        Resolution750x1334,

        [Description("800*480")]
        Resolution800x480,

        [Description("854*480")]
        Resolution854x480,

        [Description("960*540")]
        Resolution960x540,

        [Description("960*640")]
        Resolution960x640,

        [Description("1024*600")]
        Resolution1024x600,

        [Description("1280*720")]
        Resolution1280x720,

        [Description("1920*1080")]
        Resolution1920x1080,

        [Description("2704*1520")]
        Resolution2704x1520,
    }
}
