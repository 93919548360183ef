/*
 * The settings that services read: the interface language (LanguageHelper's region code, with
 * LanguageChangedHandler raised on each switch), the analytics id and the VIP state the main window
 * last saw.
 */
using System;
using VideoConverter.Language;

namespace VideoConverter.Help
{
    public class SettingService : BaseService
    {
        public static SettingService Instance { get; } = new SettingService();

        public event Action<string> LanguageChangedHandler;

        private SettingService()
        {
            LanguageHelper.LanguageEvent += () =>
            {
                OnPropertyChanged(nameof(Language));
                LanguageChangedHandler?.Invoke(Language);
            };
        }

        public string Language => LanguageHelper.Getlanguage;

        public string GAID { get; set; }

        private bool isVip;

        public bool IsVip
        {
            get => isVip;
            set
            {
                isVip = value;
                OnPropertyChanged(nameof(IsVip));
            }
        }
    }
}
