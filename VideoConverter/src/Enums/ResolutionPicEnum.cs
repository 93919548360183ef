/*
 * Picture output sizes, numbered 0 to 6; the width and height exist only in the Description text,
 * for example ResolutionFour is 4 with 1920*1080.
 */
using System.ComponentModel;

namespace VideoConverter.Enums
{
    public enum ResolutionPicEnum
    {
        /// <summary>
        /// 自动
        /// </summary>
        [Description("自动")]
        Auto,

        [Description("480*360")]
        ResolutionOne,

        [Description("640*480")]
        ResolutionTwo,

        [Description("720p(1280*720)")]
        ResolutionThree,

        [Description("1080p(1920*1080)")]
        ResolutionFour,


        [Description("2k(2560*1440)")]
        ResolutionFive,

        [Description("4k(4096*2160)")]
        ResolutionSix
    }
}
