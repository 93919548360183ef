/*
 * Backs the about dialog. It reads the version string from the executing assembly. It picks a
 * window title once in the constructor, based on the package channel. Two flags compare that
 * channel against reader channel values. The privacy policy and user agreement addresses switch
 * between Chinese and English pages by the current language setting. The three link commands pass
 * those addresses to Process.Start so the system opens them, and the close command invokes
 * CloseAction, which the owner must assign before that command runs.
 */
using Microsoft.Win32;
using System;

namespace VideoConverter.ViewModel
{
    public class CompanyInformationViewModel : Mvvm.ViewModelBase, HandyControl.Tools.Extension.IDialogResultable<bool>
    {
        public bool Result { get; set; }

        public Action CloseAction { get; set; }

        public string WebSite => "https://www.vendor.example/";

        /// <summary>
        /// 版本号
        /// </summary>
        public string AppVersion
        {
            get
            {
                return "V" + System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString(3);
            }
        }

        private string windowTitle = "视频格式转换大师";
        /// <summary>
        /// 窗口标题
        /// </summary>
        public string WindowTitle
        {
            get => windowTitle;
            set => Set(ref windowTitle, value);
        }

        /// <summary>
        /// 阅读器渠道版
        /// </summary>
        public bool IsEvritraLY
        {
            get
            {
                // Compared against the configured channel on every read, so nothing is cached and
                // no change notification is raised for it.
                return (VideoConverterConfig.AccountConfig.PackageChannel == Torlavex.Models.App.PublishPlatform.ClientEvritraReader_Ofl);
            }
        }

        /// <summary>
        /// 阅读器小说渠道版
        /// </summary>
        public bool IsEvritraLYS
        {
            get
            {
                return (VideoConverterConfig.AccountConfig.PackageChannel == Torlavex.Models.App.PublishPlatform.ClientEvritraReaderS_Ofl);
            }
        }

        public string PrivacyPolicy
        {
            get
            {

                // Only an exact zh-CN match selects the Chinese page; any other code, such as
                // zh-TW or en-US, falls back to the English page.
                if (Help.SettingService.Instance.Language == "zh-CN")
                {
                    return "https://www.vendor.example/moreapps/privacy_policy/ZIP/policy_cn.html";
                }
                else
                {
                    return "https://www.vendor.example/moreapps/privacy_policy/ZIP/policy_en.html";
                }
            }
        }

        public string UserAgreement
        {
            get
            {
                if (Help.SettingService.Instance.Language == "zh-CN")
                {
                    return "https://www.vendor.example/protocol/audioEditor/protocol_cn.html";
                }
                else
                {
                    return "https://www.vendor.example/protocol/audioEditor/protocol_en.html";
                }
            }
        }


        public Mvvm.RelayCommand LinkToWebSiteCommand { get; private set; }
        public Mvvm.RelayCommand LinkToPrivacyPolicyCommand { get; private set; }
        public Mvvm.RelayCommand LinkToUserAgreementCommand { get; private set; }
        public Mvvm.RelayCommand CloseCommand { get; set; }
        public CompanyInformationViewModel()
        {
            this.LinkToWebSiteCommand = new Mvvm.RelayCommand(() =>
            {
                // Opening an address string this way relies on shell execution, which
                // Process.Start uses by default on .NET Framework.
                System.Diagnostics.Process.Start(this.WebSite);
            });

            this.LinkToPrivacyPolicyCommand = new Mvvm.RelayCommand(() =>
            {
                System.Diagnostics.Process.Start(PrivacyPolicy);
            });

            this.LinkToUserAgreementCommand = new Mvvm.RelayCommand(() =>
            {
                System.Diagnostics.Process.Start(UserAgreement);
            });

            this.CloseCommand = new Mvvm.RelayCommand(() =>
            {
                // Throws NullReferenceException if the owner never assigned CloseAction before the
                // command fires.
                this.CloseAction.Invoke();
            });

            // The field initializer's title is always replaced here, and only the
            // ClientPNX_Desktop channel gets the second, channel-specific title.
            WindowTitle = "视频剪辑格式工厂";

            if (VideoConverterConfig.AccountConfig.PackageChannel == Torlavex.Models.App.PublishPlatform.ClientPNX_Desktop)
            {
                WindowTitle = "幂果视频剪辑格式工厂";
            }
        }
    }
}
