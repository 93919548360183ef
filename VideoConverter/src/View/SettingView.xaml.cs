/*
 * Settings panel that fills a language combo box from the UserLanguageEnum list and applies the
 * language the user picks. On load it fills the list through the dispatcher and then sizes the
 * Boundary panel. It also listens to LanguageHelper.LanguageEvent so the width follows every later
 * language change. A static map from display name to region code turns the combo box's text items
 * back into the code passed on.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using VideoConverter.Language;
using VideoConverterConfig;

namespace VideoConverter.View
{
    /// <summary>
    /// SettingView.xaml 的交互逻辑
    /// </summary>
    public partial class SettingView : UserControl
    {
        /// <summary>
        /// Static, so all instances share it; each load replaces it with a new map.
        /// </summary>
        static Dictionary<string, string> languageDic;
        public SettingView()
        {
            InitializeComponent();
            this.Loaded += SettingPage_Loaded;
            this.Unloaded += SettingPage_Unloaded;
            LanguageHelper.LanguageEvent += LanguageHelper_LanguageEvent;
        }

        private void LanguageHelper_LanguageEvent()
        {
            var curCulture = LanguageHelper.Getlanguage;
            // Portuguese, Spanish, French, German and Russian get 350 so their longer text fits;
            // every other language gets 300.
            if (LanguageHelper.Getlanguage == "pt-PT" ||
                LanguageHelper.Getlanguage == "es-ES" ||
                LanguageHelper.Getlanguage == "fr-FR" ||
                LanguageHelper.Getlanguage == "de-DE" ||
                LanguageHelper.Getlanguage == "ru-RU")
            {
                Boundary.Width = 350;
            }
            else
            {
                Boundary.Width = 300;
            }
        }

        private void SettingPage_Loaded(object sender, RoutedEventArgs e)
        {
            // Invoke waits until LoadLanguage has finished, so the list is filled before the width
            // is set on the next line.
            System.Windows.Application.Current.Dispatcher.Invoke(new System.Action(() =>
            {
                //加载界面中的语言
                LoadLanguage();
            }), System.Windows.Threading.DispatcherPriority.Loaded);
            LanguageHelper.LanguageEvent -= LanguageHelper_LanguageEvent;
            LanguageHelper.LanguageEvent += LanguageHelper_LanguageEvent;
            LanguageHelper_LanguageEvent();
        }

        private void SettingPage_Unloaded(object sender, RoutedEventArgs e)
        {
            LanguageHelper.LanguageEvent -= LanguageHelper_LanguageEvent;
        }


        /// <summary>
        /// 加载界面中的语言选择
        /// </summary>
        private void LoadLanguage()
        {
            var displays = UserLanguageExtend.GetLanguageList<Help.LanguageType>().ToList();
            // Add throws if two entries share a display name, since each name is a key.
            languageDic = new Dictionary<string, string>();
            // Clearing sets SelectedItem to null and raises SelectionChanged, which is why the
            // handler checks for null.
            cmbLanguage.Items.Clear();
            var curRegion = LanguageHelper.Getlanguage;
            foreach (var display in displays)
            {
                // The name goes into the map before the combo box, because setting SelectedItem
                // raises SelectionChanged and its lookup needs the key.
                languageDic.Add(display.DisplayName, display.RegionCode);
                cmbLanguage.Items.Add(display.DisplayName);
                // This is a case-insensitive substring match: a current value of "en" would match
                // "en-US". If several codes match, the last one stays selected. The selection
                // re-applies the current language.
                if (display.RegionCode.ToLower().Contains(curRegion.ToLower()))
                    cmbLanguage.SelectedItem = display.DisplayName;
            }
        }

        private void cmbLanguage_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (cmbLanguage.SelectedItem != null)
            {
                var curlan = languageDic[cmbLanguage.SelectedItem.ToString()];
                ValueBase.SetLanguage(curlan);
                LanguageHelper.LanguageSetting(curlan);

            }
        }
    }
}
