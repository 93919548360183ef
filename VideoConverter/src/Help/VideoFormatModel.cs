/*
 * Pairs an internal field name with the text shown for it. CompareTo orders instances by FieldName
 * with string.CompareTo, so sorting a list of them is culture-sensitive.
 */
using System;

namespace VideoConverter.Help
{
    public class VideoFormatModel: IComparable<VideoFormatModel>
    {
        public int CompareTo(VideoFormatModel compareModel)
        {
            return FieldName.CompareTo(compareModel.FieldName);
        }
        /// <summary>
        /// 属性名称
        /// </summary>
        public string FieldName { get; set; } = string.Empty;
        /// <summary>
        /// 显示名称
        /// </summary>
        public string DisplayName { get; set; } = string.Empty;
    }
}
