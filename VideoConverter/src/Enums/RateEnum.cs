/*
 * Output frame-rate choices. The enum values are plain indexes 0 to 9, and the actual rate exists
 * only in the Description text; for example, TwentyFourFPS is 6 and its label reads 24 FPS.
 */
using System.ComponentModel;

namespace VideoConverter.Enums
{
    public enum RateEnum
    {
        [Description("自动")]
        Auto,
        [Description("5 FPS")]
        FiveFPS,
        [Description("10 FPS")]
        TenFPS,
        [Description("12 FPS ")]
        TwelveFPS,
        [Description("15 FPS ")]
        FifteenFPS,
        [Description("23.97 FPS")]
        twentyThreeFPS,
        [Description("24 FPS ")]
        TwentyFourFPS,
        [Description("25 FPS")]
        TwentyFiveFPS,
        [Description("29 FPS")]
        TwentyNineFPS,
        [Description("30 FPS ")]
        thirtyFPS
    }
}
