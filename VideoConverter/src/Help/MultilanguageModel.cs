/*
 * Models a product entry read from JSON. The JsonProperty-mapped fields come straight from the
 * file, and MultiLanguageDictionary maps region codes such as "en-US" to a display name and
 * description held by ProductInformationModel. DisplayName and Description hold the texts for the
 * current language. ProductService copies them from the dictionary, and their setters raise
 * PropertyChanged so bound views refresh in place.
 */
using Newtonsoft.Json;
using System.Collections.Generic;
using System.ComponentModel;

namespace VideoConverter.Help
{
    /// <summary>
    /// 本程序产品模型
    /// </summary>
    public class ProductModel : INotifyPropertyChanged
    {
        private string _displayName;
        private string _description;
        /// <summary>
        /// 字段名（数据名）
        /// </summary>
        [JsonProperty("FieldName")]
        public string FieldName { get; set; }
        /// <summary>
        /// 产品链接
        /// </summary>
        [JsonProperty("ProductHyperLink")]
        public string ProductHyperLink { get; set; }
        /// <summary>
        /// 多语言字典
        /// </summary>
        [JsonProperty("MultiLanguageDictionary")]
        public Dictionary<string, ProductInformationModel> MultiLanguageDictionary { get; set; }
        /// <summary>
        /// 产品缩略图
        /// </summary>
        [JsonProperty("ThumbBase64")]
        public string ThumbBase64 { get; set; }
        public event PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// 输入参数名（显示名）
        /// </summary>
        public string DisplayName
        {
            get => _displayName;
            // Raises PropertyChanged on every assignment, even when the value is unchanged, so
            // switching back to a language still re-notifies.
            set
            {
                _displayName = value;
                PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(DisplayName)));
            }
        }
        /// <summary>
        /// 描述
        /// </summary>
        public string Description
        {
            get => _description;
            set
            {
                _description = value;
                PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(Description)));
            }
        }
    }

    public class ProductInformationModel
    {
        /// <summary>
        /// 输入参数名（显示名）
        /// </summary>
        [JsonProperty("DisplayName")]
        public string DisplayName { get; set; }
        /// <summary>
        /// 描述
        /// </summary>
        [JsonProperty("Description")]
        public string Description { get; set; }
    }
}
