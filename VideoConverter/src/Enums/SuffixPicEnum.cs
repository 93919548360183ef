/*
 * Picture output file types, numbered 0 to 4; each Description repeats the member name.
 */
using System.ComponentModel;

namespace VideoConverter.Enums
{
    public enum SuffixPicEnum
    {
        [Description("JPG")]
        JPG,

        [Description("PNG")]
        PNG,

        [Description("TIFF")]
        TIFF,


        [Description("BMP")]
        BMP,

        [Description("ICO")] 
        ICO
    }
}
