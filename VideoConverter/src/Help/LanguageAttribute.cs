/*
 * Describes selectable languages. LanguageModel carries a value, a field name, a display name and
 * a region code, and sorts by FieldName. LanguageAttribute tags a field with a display name and a
 * region code.
 */
using VideoConverter.Models;
using System;
using System.Runtime.CompilerServices;

namespace VideoConverter.Help
{
    public class LanguageModel: IComparable<LanguageModel>
    {
        public int CompareTo(LanguageModel compareModel)
        {
            // Requires a non-null compareModel and a non-null FieldName on this instance;
            // otherwise the call throws NullReferenceException.
            return FieldName.CompareTo(compareModel.FieldName);
        }

        public int Val { get; set; } = -1;
        /// <summary>
        /// 属性名称
        /// </summary>
        public string FieldName { get; set; } = string.Empty;
        /// <summary>
        /// 显示名称
        /// </summary>
        public string DisplayName { get; set; } = string.Empty;
        /// <summary>
        /// 区域设置
        /// </summary>
        public string RegionCode { get; set; } = string.Empty;
    }
    /// <summary>
    /// Only one attribute is allowed per field. With no arguments it describes Simplified Chinese
    /// with region code "zh-CN".
    /// </summary>
    [AttributeUsage(AttributeTargets.Field, AllowMultiple = false)]
    class LanguageAttribute : Attribute
    {
        /// <summary>
        /// 显示名称
        /// </summary>
        public string DisplayName { get; private set; }
        /// <summary>
        /// 区域设置
        /// </summary>
        public string RegionCode { get; private set; }
        public LanguageAttribute(string displayName = "简体中文", string regionCode= "zh-CN", [CallerMemberName] string fieldName = null)
        {
            DisplayName = displayName;
            RegionCode = regionCode;
        }
    
    }
}
