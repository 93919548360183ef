/*
 * Short-video and social publishing targets, each named by a Chinese Description label, with a
 * generic online-shop video preset last.
 */
using System.ComponentModel;

namespace VideoConverter.Enums
{
    public enum WeMediaPlatform
    {
        [Description("抖音")]
        TikTok,
        [Description("小红书")]
        LittleRedBook,
        [Description("微信视频号")]
        WeChatVideoAccount,
        [Description("快手")]
        QuickWorker,
        [Description("B站")]
        StationB,
        [Description("电商视频")]
        ECommerceVideo,
    }
}
