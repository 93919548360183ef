/*
 * The program's texts in the languages of its own code, Simplified Chinese and English. The
 * language is kept as a region code of Help/LanguageType ("zh-CN", "en-US", ...): LoadLanguage takes
 * it from the saved setting, which may hold a region code or a two-letter code ("zh"), and
 * LanguageSetting switches it and raises LanguageEvent. GetValue gives the current language's
 * text; a language without a table, and a key that its table lacks, fall back to English, and a
 * key that no table holds is given back as it is.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using VideoConverter.Help;
using VideoConverterConfig;

namespace VideoConverter.Language
{
    /// <summary>
    /// All state here is static and process-wide: Getlanguage is shared by every caller and stays
    /// DefaultLanguage until LoadLanguage runs. Program.Main calls LoadLanguage only after
    /// ValueBase.LoadData, so the saved setting has been read by the time this class looks at it.
    /// </summary>
    public class LanguageHelper
    {
        /// <summary>
        /// GetValue indexes Tables with this code without a check, so it must stay a key of Tables.
        /// A code without a table would make every lookup that misses in the current language throw
        /// KeyNotFoundException. ToRegionCode also returns it for empty or unknown input.
        /// </summary>
        public const string DefaultLanguage = "en-US";

        /// <summary>
        /// Only LanguageSetting raises this, with no arguments. Listeners learn the new language by
        /// reading Getlanguage or by calling GetValue again, on the thread that called
        /// LanguageSetting.
        /// </summary>
        public static event Action LanguageEvent;

        /// <summary>The current language's region code, such as "zh-CN".</summary>
        public static string Getlanguage { get; private set; } = DefaultLanguage;

        /// <summary>Takes the language from the saved setting.</summary>
        public static void LoadLanguage()
        {
            // LoadLanguage does not raise LanguageEvent, so texts that are already shown are not
            // refreshed. It only decides what later GetValue calls return.
            Getlanguage = ToRegionCode(ValueBase.Language);
        }

        /// <summary>Switches to the language of a region code and tells the listeners.</summary>
        public static void LanguageSetting(string region)
        {
            // The new code is stored before the event is raised, so listeners that call GetValue
            // from their handler already get the new language's texts.
            Getlanguage = ToRegionCode(region);
            // The event is raised even when the region maps to the language that is already
            // current. With no subscribers, the null-conditional call does nothing.
            LanguageEvent?.Invoke();
        }

        /// <summary>
        /// The region code of LanguageType that a saved value names: "zh-CN" stays, "zh" gives
        /// "zh-CN", and a language the program doesn't list gives English.
        /// </summary>
        public static string ToRegionCode(string language)
        {
            // Null and "" return English here, before Split is reached, because Split would throw
            // on null.
            if (string.IsNullOrEmpty(language))
                return DefaultLanguage;
            // The codes are read by reflection on every call, in LanguageType's declaration order.
            // That order decides which code wins when several share the same two-letter language.
            string[] codes = UserLanguageExtend.GetLanguageList<LanguageType>().Select(x => x.RegionCode).ToArray();
            // An exact, case-insensitive match comes first, so "ZH-cn" gives "zh-CN". Otherwise
            // the parts before the first '-' are compared: "zh" splits to "zh" and matches
            // "zh-CN". "fr", if LanguageType lists no French code, matches neither and gives
            // "en-US". The returned code may have no table in Tables; GetValue then falls back to
            // English for every key.
            return codes.FirstOrDefault(x => x.Equals(language, StringComparison.OrdinalIgnoreCase))
                ?? codes.FirstOrDefault(x => x.Split('-')[0].Equals(language.Split('-')[0], StringComparison.OrdinalIgnoreCase))
                ?? DefaultLanguage;
        }

        /// <summary>
        /// Two lookups: first the current language's table, then the English table, then the key
        /// itself. With Getlanguage "zh-CN", "WindowTitle" gives "视频转换器". "Message10", which
        /// neither table holds, is returned as "Message10". A null key makes Dictionary.TryGetValue
        /// throw ArgumentNullException.
        /// </summary>
        public static string GetValue(string key)
        {
            Dictionary<string, string> table;
            string value;
            // This succeeds only when the current code has a table and that table holds the key. A
            // missing table and a missing key both fall through to the English lookup.
            if (Tables.TryGetValue(Getlanguage, out table) && table.TryGetValue(key, out value))
                return value;
            // Because the key itself is returned when English lacks it too, a missing text shows
            // up on screen as its key rather than as an error.
            return Tables[DefaultLanguage].TryGetValue(key, out value) ? value : key;
        }

        /// <summary>
        /// The outer dictionary uses the default, case-sensitive comparer, so a LanguageType region
        /// code spelled differently from these keys falls back to English. To add a language, add a
        /// table under its LanguageType code; any keys it leaves out fall back to English one by
        /// one. The two tables hold the same keys. Some keys share a text: Message6 and Message16,
        /// Message12 and Message15, and ConvertingPleaseWait and "正在转换请稍后".
        /// </summary>
        private static readonly Dictionary<string, Dictionary<string, string>> Tables = new Dictionary<string, Dictionary<string, string>>
        {
            ["en-US"] = new Dictionary<string, string>
            {
                ["WindowTitle"] = "Video Converter",
                ["VideoFormatConverter"] = "Video Format Converter",
                ["VideoClipFormatFactory"] = "Video Clip Format Factory",
                ["PowerFruitVideoClipFormatFactory"] = "PowerFruit Video Clip Format Factory",
                ["VideoConversion"] = "Video conversion",
                ["AudioConversion"] = "Audio conversion",
                ["VideoClipConversion"] = "Video clip and conversion",
                ["AudioClipConversion"] = "Audio clip and conversion",
                ["OpenVIP"] = "Get VIP",
                ["AlreadyVIP"] = "VIP member",
                ["OpenMemberPrivileges"] = "Get member privileges",
                ["MembersPrivilege"] = "Member privileges",
                ["Purchased"] = "Purchased",
                ["NotPurchased"] = "Not purchased",
                ["PermanentMember"] = "Lifetime member",
                ["PermanentUse"] = "Lifetime use",
                ["AnnualMembership"] = "Annual membership",
                ["MonthlyMembership"] = "Monthly membership",
                ["Automatic"] = "Automatic",
                ["ConversionCompleted"] = "Conversion completed",
                ["BeenSuccessfully"] = "All files have been converted successfully",
                ["FailedFileConversion"] = " file(s) failed to convert",
                ["ConvertingPleaseWait"] = "Converting, please wait",
                ["正在转换请稍后"] = "Converting, please wait",
                ["CompressionComplete"] = "Compression completed",
                ["CompressionSuccessfully"] = "All files have been compressed successfully",
                ["FailedFileCompression"] = " file(s) failed to compress",
                ["CompressingPleaseWait"] = "Compressing, please wait",
                ["MergeCompleted"] = "Merge completed",
                ["MergedSuccessfully"] = "The videos have been merged successfully",
                ["MergeFailure"] = "The merge failed",
                ["MergingPleaseWait"] = "Merging, please wait",
                ["PleaseWaitWhileExtracting"] = "Extracting, please wait",
                ["Message6"] = "Extraction finished. The trial extracts only part of each file: get VIP to extract whole files.",
                ["Message7"] = "Conversion finished. The trial adds a watermark to pictures: get VIP to remove it.",
                ["Message8"] = "Conversion finished. The trial adds a watermark to GIFs: get VIP to remove it.",
                ["Message9"] = "Your free trials are used up. Get VIP to go on converting without limits.",
                ["Message11"] = "Compression finished. The trial adds a watermark and keeps only the first 3 minutes: get VIP to remove the limits.",
                ["Message12"] = "Conversion finished. The trial converts only part of each audio file: get VIP to convert whole files.",
                ["Message13"] = "Conversion finished. The trial adds a watermark and converts only part of each video: get VIP to remove the limits.",
                ["Message14"] = "Merge finished. The trial adds a watermark and keeps only part of the video: get VIP to remove the limits.",
                ["Message15"] = "Conversion finished. The trial converts only part of each audio file: get VIP to convert whole files.",
                ["Message16"] = "Extraction finished. The trial extracts only part of each file: get VIP to extract whole files.",
                ["vipFunctionDescription"] = "Advanced settings are a VIP feature. Get VIP to use them.",
                ["vipFunctionDescription2"] = "Batch settings are a VIP feature. Get VIP to use them.",
                ["vipFunctionDescription3"] = "This conversion mode is a VIP feature. Get VIP to use it.",
                ["PopuDes0"] = "Unlimited conversions",
                ["PopuDes1"] = "No watermark",
                ["PopuDes2"] = "Contact us",
                ["PopuDes3"] = "Whole-length output",
            },
            ["zh-CN"] = new Dictionary<string, string>
            {
                ["WindowTitle"] = "视频转换器",
                ["VideoFormatConverter"] = "视频格式转换器",
                ["VideoClipFormatFactory"] = "视频剪辑格式工厂",
                ["PowerFruitVideoClipFormatFactory"] = "PowerFruit视频剪辑格式工厂",
                ["VideoConversion"] = "视频转换",
                ["AudioConversion"] = "音频转换",
                ["VideoClipConversion"] = "视频剪辑转换",
                ["AudioClipConversion"] = "音频剪辑转换",
                ["OpenVIP"] = "开通VIP",
                ["AlreadyVIP"] = "已开通VIP",
                ["OpenMemberPrivileges"] = "开通会员特权",
                ["MembersPrivilege"] = "会员特权",
                ["Purchased"] = "已购买",
                ["NotPurchased"] = "未购买",
                ["PermanentMember"] = "永久会员",
                ["PermanentUse"] = "永久使用",
                ["AnnualMembership"] = "年度会员",
                ["MonthlyMembership"] = "月度会员",
                ["Automatic"] = "自动",
                ["ConversionCompleted"] = "转换完成",
                ["BeenSuccessfully"] = "所有文件已转换成功",
                ["FailedFileConversion"] = "个文件转换失败",
                ["ConvertingPleaseWait"] = "正在转换，请稍后",
                ["正在转换请稍后"] = "正在转换，请稍后",
                ["CompressionComplete"] = "压缩完成",
                ["CompressionSuccessfully"] = "所有文件已压缩成功",
                ["FailedFileCompression"] = "个文件压缩失败",
                ["CompressingPleaseWait"] = "正在压缩，请稍后",
                ["MergeCompleted"] = "合并完成",
                ["MergedSuccessfully"] = "视频已合并成功",
                ["MergeFailure"] = "合并失败",
                ["MergingPleaseWait"] = "正在合并，请稍后",
                ["PleaseWaitWhileExtracting"] = "正在提取，请稍后",
                ["Message6"] = "提取完成。试用版只提取每个文件的一部分，开通VIP可提取完整文件。",
                ["Message7"] = "转换完成。试用版图片带有水印，开通VIP可去除水印。",
                ["Message8"] = "转换完成。试用版GIF带有水印，开通VIP可去除水印。",
                ["Message9"] = "免费试用次数已用完，开通VIP即可无限制转换。",
                ["Message11"] = "压缩完成。试用版带有水印且只保留前3分钟，开通VIP可解除限制。",
                ["Message12"] = "转换完成。试用版只转换每个音频的一部分，开通VIP可转换完整文件。",
                ["Message13"] = "转换完成。试用版带有水印且只转换每个视频的一部分，开通VIP可解除限制。",
                ["Message14"] = "合并完成。试用版带有水印且只保留视频的一部分，开通VIP可解除限制。",
                ["Message15"] = "转换完成。试用版只转换每个音频的一部分，开通VIP可转换完整文件。",
                ["Message16"] = "提取完成。试用版只提取每个文件的一部分，开通VIP可提取完整文件。",
                ["vipFunctionDescription"] = "高级设置为VIP功能，开通VIP即可使用。",
                ["vipFunctionDescription2"] = "批量设置为VIP功能，开通VIP即可使用。",
                ["vipFunctionDescription3"] = "该转换模式为VIP功能，开通VIP即可使用。",
                ["PopuDes0"] = "无限次转换",
                ["PopuDes1"] = "无水印",
                ["PopuDes2"] = "联系我们",
                ["PopuDes3"] = "完整时长输出",
            },
        };
    }
}
