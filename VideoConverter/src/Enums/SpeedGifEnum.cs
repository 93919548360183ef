/*
 * GIF playback speed choices; values 0 to 6 are indexes, and the multiplier appears only in the
 * Description, for example SpeedTimesThree is 3 meaning 1X.
 */
using System.ComponentModel;

namespace VideoConverter.Enums
{
    public enum SpeedGifEnum
    {
        /// <summary>
        /// 自动
        /// </summary>
        [Description("自动")]
        Auto,

        [Description("0.25X")]
        SpeedTimesOne,

        [Description("0.5X")]
        SpeedTimesTwo,

        [Description("1X")]
        SpeedTimesThree,


        [Description("2X")]
        SpeedTimesFour,

        [Description("4X")] SpeedTimesFive,
        [Description("8X")] SpeedTimesSix
    }
}
