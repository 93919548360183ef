/*
 * Interface languages. Each member carries a LanguageAttribute with the language's own display
 * name and a culture code in language-region form, such as ja-JP for Japanese. Chinese comes
 * first, so it is the default value 0.
 */
namespace VideoConverter.Help
{
    //语言种类
    public enum LanguageType
    {
        [LanguageAttribute("简体中文", "zh-CN")]
        Chinese,

        [LanguageAttribute("English", "en-US")]
        English,
        [LanguageAttribute("日本語", "ja-JP")]
        Japanese,
        [LanguageAttribute("한국어", "ko-KR")]
        Korean,
        [LanguageAttribute("Русский", "ru-RU")]
        Russian,
        [LanguageAttribute("Français", "fr-FR")]
        French,
        [LanguageAttribute("Deutsche", "de-DE")]
        German,
        [LanguageAttribute("ไทย", "th-TH")]
        Thai,
        [LanguageAttribute("Tiếng Việt", "vi-VN")]
        Vietnamese,
        [LanguageAttribute("Español", "es-ES")]
        Spanish,
        [LanguageAttribute("Português", "pt-PT")]
        Portuguese,
    }
}
