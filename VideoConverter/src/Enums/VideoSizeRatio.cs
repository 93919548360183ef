/*
 * Output aspect ratios written width:height. Default is 0, and each landscape ratio is followed by
 * its portrait mirror: 16:9 is 1 and 9:16 is 2, 4:3 is 3 and 3:4 is 4, with square 1:1 last at 5.
 */
using System.ComponentModel;

namespace VideoConverter.Enums
{
    public enum VideoSizeRatio
    {
        /// <summary>
        /// 默认
        /// </summary>
        [Description("默认")]
        Default,
        /// <summary>
        /// 16:9
        /// </summary>
        [Description("16:9")]
        SixteenByNine,
        /// <summary>
        /// 9:16
        /// </summary>
        [Description("9:16")]
        NineBySixteen,
        /// <summary>
        /// 4:3
        /// </summary>
        [Description("4:3")]
        FourByThree,
        /// <summary>
        /// 3:4
        /// </summary>
        [Description("3:4")]
        ThreeByFour,
        /// <summary>
        /// 1:1
        /// </summary>
        [Description("1:1")]
        OneByOne,
    }
}
