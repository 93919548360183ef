/*
 * Kinds of job the converter runs, numbered from 0 in declaration order; only the first two carry
 * Description attributes.
 */
using System.ComponentModel;

namespace VideoConverter.Enums
{
    public enum ConvertType
    {
        /// <summary>
        /// 视频转换
        /// </summary>
        [Description("视频转换")]
        VideoToConvert,
        /// <summary>
        /// 音频转换
        /// </summary>
        [Description("音频转换")]
        AudioToConvert,
        VideoToCompression,//视频压缩
        VideoToMerge,//视频合并
        VideoToGif,//视频转GIF
        AudioToExtract,//音频提取
        VideoToAddWater,//视频添加水印
        PictureToConvert,//图片转换
    }
}
