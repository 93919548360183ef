/*
 * Video compression presets, numbered 0 to 2: normal, clarity first and extreme; each has a
 * Chinese Description label for display.
 */
using System.ComponentModel;

namespace VideoConverter.Enums
{
    public enum CompreeMode
    {
        /// <summary>
        /// 普通压缩
        /// </summary>
        [Description("普通压缩")]
        NormalCompress,
        /// <summary>
        /// 清晰度优先
        /// </summary>
        [Description("清晰度优先")]
        ClarityFirst,
        /// <summary>
        /// 极限压缩
        /// </summary>
        [Description("极限压缩")]
        ExtremeCompress,
    }
}
