/*
 * Target phone brands for device presets, numbered 0 to 4, each with a Chinese Description label.
 */
using System.ComponentModel;

namespace VideoConverter.Enums
{
    public enum DeviceList
    {
        [Description("苹果手机")]
        IPhone = 0,
        [Description("华为手机")]
        Huawei = 1,
        [Description("小米手机")]
        XiaoMi = 2,
        [Description("OPPO手机")]
        OPPO = 3,
        [Description("VIVO手机")]
        VIVO = 4,
    }
}
