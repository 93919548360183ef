/*
 * Serializable conversion speed modes with Chinese Description labels; the middle value's label
 * marks it as recommended.
 */
using System;
using System.ComponentModel;

namespace VideoConverter.Enums
{
    [Serializable]
    public enum ConvertMode
    {
        [Description("闪电模式")]
        Light = 0,
        [Description("极速模式(推荐)")]
        ExtremeSpeed = 1,
        [Description("原速模式")]
        OriginalSpeed = 2
    }
}
