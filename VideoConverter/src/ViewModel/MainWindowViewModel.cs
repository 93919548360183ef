/*
 * Serves as the view model behind the main window, exposing bindable window state, tab selection,
 * three mutually exclusive pop-up flags and login or membership status, plus the commands that
 * change them. The constructor wires the commands, loads data and language strings and subscribes
 * to language changes. When the load command runs, it records first launch, starts analysis and
 * auto-login, hooks account and app-wide events and sets localized captions. Account events,
 * dialogs and purchase flows all pass through ClosePop and IsContainVipWindow, which decide
 * whether pop-ups close and which dialog container token ("Main" or "VIPWindow") receives a
 * dialog.
 */
using HandyControl.Controls;
using HandyControl.Tools.Extension;
using Torlavex.AppBase;
using Torlavex.Models.App;
using MelreTix;
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using VideoConverter.ABTest;
using VideoConverter.ABTest.SemHelp;
using VideoConverter.Help;
using VideoConverter.Language;
using VideoConverter.Model;
using VideoConverter.Models;
using VideoConverter.Mvvm;
using VideoConverter.TorlaVexHelp;
using VideoConverter.View;
using VideoConverterConfig;
using Window = System.Windows.Window;
using System.Windows.Threading;
using System.Media;
using VideoConverter.FFmpeg.Util;

namespace VideoConverter.ViewModel
{
    public class MainWindowViewModel : ViewModelBase
    {
        private WindowState currentWindowState;
        public WindowState CurrentWindowState
        {
            get => currentWindowState;
            set
            {
                Set(nameof(CurrentWindowState), ref currentWindowState, value, true);
            }
        }

        /// <summary>
        /// Seeded from the account when the view model is built; Account_LoginStateChanged and
        /// RefreshVipState copy the account's flag in again later.
        /// </summary>
        private bool isVip = AppManager.Current.Account.User.IsVip;
        public bool IsVip
        {
            get => isVip;
            set
            {
                Set(nameof(IsVip), ref isVip, value, true);
            }
        }

        /// <summary>
        /// Returns null while logged out instead of reading the account's name.
        /// </summary>
        public string UserName
        {
            get
            {
                if (!IsUserLogin)
                {
                    return null;
                }
                return AppManager.Current.Account.User.Name;

            }
        }

        /// <summary>
        /// Initial literal title, replaced by the localized title when the load command runs and on
        /// every language change.
        /// </summary>
        private string windowTitle = "视频剪辑格式工厂";
        public string WindowTitle
        {
            get => windowTitle;
            set
            {
                Set(nameof(WindowTitle), ref windowTitle, value, true);
            }
        }

        public RelayCommand LoadCommand { get; set; }
        public RelayCommand CloseCommand { get; set; }

        /// <summary>
        /// Computed with no backing field, so code that changes IsVip or the language must raise
        /// VipTitle itself, as Account_LoginStateChanged and the language handler do.
        /// </summary>
        public string VipTitle
        {
            get
            {
                if (IsVip)
                {
                    return LanguageHelper.GetValue("AlreadyVIP");
                }
                return LanguageHelper.GetValue("OpenVIP");
            }

        }

        /// <summary>
        /// IsPopuShow, IsPopuCounponShow and PopuShowUserInfo are kept so at most one is true: each
        /// toggle command clears the other two, and ClosePop clears all three.
        /// </summary>
        private bool isPopuShow = false;
        public bool IsPopuShow
        {
            get => isPopuShow;
            set
            {
                Set(nameof(IsPopuShow), ref isPopuShow, value, true);
            }
        }

        /// <summary>
        /// The default 125 matches the ru-RU value; LoadVerticalOffset overwrites it for the other
        /// listed languages.
        /// </summary>
        private int verticaloffset = 125;
       public int VerticalOffset
        {
            get => verticaloffset;
            set
            {
                Set(nameof(VerticalOffset), ref verticaloffset, value, true);
            }
        }

        private bool isPopuCounponShow = false;
        public bool IsPopuCounponShow
        {
            get => isPopuCounponShow;
            set
            {
                Set(nameof(IsPopuCounponShow), ref isPopuCounponShow, value, true);
            }
        }

        private double popuShowOffset = 0;
        public double PopuShowOffset
        {
            get => popuShowOffset;
            set
            {
                Set(nameof(PopuShowOffset), ref popuShowOffset, value, true);
            }
        }

        private bool popuShowUserInfo = false;
        public bool PopuShowUserInfo
        {
            get => popuShowUserInfo;
            set
            {
                Set(nameof(PopuShowUserInfo), ref popuShowUserInfo, value, true);
            }
        }

        /// <summary>
        /// Set to true in OnLoade for two package channels and by each download attempt in
        /// GetCloudConfig.
        /// </summary>
        private bool IsSendSEMData { get; set; }

        public bool IsUserLogin
        {
            get
            {
                return AppManager.Current.Account.IsLogin;
            }
        }


        public string Version { get; set; } = Assembly.GetExecutingAssembly().GetName().Version.ToString(3);

        /// <summary>
        /// IsShowTab and TabSelectIndex are set together by EnterTab; BackMain clears IsShowTab but
        /// leaves the index, so re-entering uses the new index passed in.
        /// </summary>
        private bool isShowTab;
        public bool IsShowTab
        {
            get => isShowTab;
            set
            {
                Set(nameof(IsShowTab), ref isShowTab, value, true);
            }
        }

        private int tabSelectIndex;
        public int TabSelectIndex
        {
            get => tabSelectIndex;
            set
            {
                Set(nameof(TabSelectIndex), ref tabSelectIndex, value, true);
            }
        }

        private string tabVideo;
        public string TabVideo
        {
            get => tabVideo;
            set
            {
                Set(nameof(TabVideo), ref tabVideo, value, true);
            }
        }

        private string tabAudio;
        public string TabAudio
        {
            get => tabAudio;
            set
            {
                Set(nameof(TabAudio), ref tabAudio, value, true);
            }
        }

        public RelayCommand MinCommand { get; set; }
        public RelayCommand MaxCommand { get; set; }
        public RelayCommand RestoreCommand { get; set; }
        public RelayCommand<string> OpenVipCommand { get; set; }
        public RelayCommand LoginCommand { get; set; }
        public RelayCommand<string> EnterTabCommand { get; set; }
        public RelayCommand BackMainCommand { get; set; }
        public RelayCommand MeneuCommand { get; set; }
        public RelayCommand ServerCommand { get; set; }
        public RelayCommand PickCounponCommand { get; set; }
        public RelayCommand ShowInfoCommand { get; set; }

        public RelayCommand MouseMoveCommand { get; set; }
        public RelayCommand MouseLeftButtonDownCommand { get; set; }

        /// <summary>
        /// Data and language must load before LoadVerticalOffset, because that method reads the
        /// current language.
        /// </summary>
        public MainWindowViewModel()
        {
            // Each window-state change also hides any open pop-up, so no pop-up stays open over a
            // minimized or resized window.
            MinCommand = new RelayCommand(() =>
            {
                CurrentWindowState = WindowState.Minimized;
                ClosePop();
            });
            MaxCommand = new RelayCommand(() =>
            {
                CurrentWindowState = WindowState.Maximized;
                ClosePop();
            });
            RestoreCommand = new RelayCommand(() =>
            {
                CurrentWindowState = WindowState.Normal;
                ClosePop();
            });

            CloseCommand = new RelayCommand(CloseWindow);
            LoadCommand = new RelayCommand(OnLoade);
            OpenVipCommand = new RelayCommand<string>(OpenVip);
            LoginCommand = new RelayCommand(LoginAction);
            EnterTabCommand = new RelayCommand<string>(EnterTab);
            BackMainCommand = new RelayCommand(BackMain);

            MeneuCommand = new RelayCommand(ShowMennu);
            ServerCommand = new RelayCommand(ServerAction);
            PickCounponCommand = new RelayCommand(PickCounpon);
            ShowInfoCommand = new RelayCommand(ShowInfoAction);
            ValueBase.LoadData();
            LanguageHelper.LoadLanguage();
            LoadVerticalOffset();
            LanguageHelper.LanguageEvent += LanguageHelper_LanguageEvent;

        }

        /// <summary>
        /// Maps the current culture name to a pop-up offset; for example es-ES gives 110. A culture
        /// not listed leaves VerticalOffset at its previous value, which is 125 before any change.
        /// </summary>
        public void LoadVerticalOffset()
        {
            if (LanguageHelper.Getlanguage == "ru-RU")
            {
                VerticalOffset = 125;
            }
            else
            if (LanguageHelper.Getlanguage == "zh-CN" ||
                LanguageHelper.Getlanguage == "en-US" ||
                LanguageHelper.Getlanguage == "fr-FR" ||
                LanguageHelper.Getlanguage == "de-DE" ||
                LanguageHelper.Getlanguage == "ja-JP" ||
                LanguageHelper.Getlanguage == "ko-KR" ||
                LanguageHelper.Getlanguage == "th-TH")
            {
                VerticalOffset = 100;
            }
            else
            if (LanguageHelper.Getlanguage == "pt-PT")
            {
                VerticalOffset = 115;
            }
            else
            if (LanguageHelper.Getlanguage == "es-ES")
            {
                VerticalOffset = 110;
            }else
            if (LanguageHelper.Getlanguage == "vi-VN")
            {
                VerticalOffset = 105;
            }
        }

        /// <summary>
        /// Re-reads every localized caption after a language switch; the channel check comes after
        /// the generic title so that channel's title replaces it.
        /// </summary>
        private void LanguageHelper_LanguageEvent()
        {
            WindowTitle = LanguageHelper.GetValue("VideoClipFormatFactory");
            TabVideo = LanguageHelper.GetValue("VideoClipConversion");
            TabAudio = LanguageHelper.GetValue("AudioClipConversion");
            if (AccountConfig.PackageChannel==PublishPlatform.PowerFruit)
            {
                WindowTitle = LanguageHelper.GetValue("PowerFruitVideoClipFormatFactory");
            }
            RaisePropertyChanged(nameof(VipTitle));
            LoadVerticalOffset();
        }
        //关闭窗口
        private async void CloseWindow()
        {
            if (AppManager.Current.Account.User.IsVip)
            {
                Application.Current.Shutdown();
            }
            else
            {
                var str = "Main";
                if (IsContainVipWindow())
                {
                    str = "VIPWindow";
                }
                var result_Dialog = await Dialog.Show<LimitToastControl>(str)
                .Initialize<LimitToastViewModel>(h =>
                {
                }).GetResultAsync<bool>();
                if (result_Dialog)
                {
                    Application.Current.Shutdown();
                }
            }
        }

        /// <summary>
        /// A missing registry value marks first launch and falls back to the configured
        /// first-launch time. After a report is sent, the registry holds true, so on later launches
        /// key parses as a bool.
        /// </summary>
        private void OnLoade()
        {
            var key = UserConfigureHelper.GetRegistryKeyValue("first_launch_time")?.ToString();
            bool isFirstLaunch = false;
            if (string.IsNullOrEmpty(key))
            {
                key = SettingConfig.Instance.FirstLaunchTime;
                isFirstLaunch = true;
            }

            string version = Assembly.GetExecutingAssembly().GetName().Version.ToString(3);
            // On later launches key is the text "True", which fails DateTime parsing, so
            // NetPowAnalysisInitialize falls back to the base directory's creation time.
            NetPowAnalysisInitialize(key, SettingService.Instance.GAID);
            if (isFirstLaunch)
            {
                var pair = new List<KeyValuePair<string, dynamic>>();
                pair.Add(new KeyValuePair<string, dynamic>("active_time", key));
            }

            ABTest.ABTest aBTest = new ABTest.ABTest();
            aBTest.ABRouleConfig();

            // Login-state and user changes share one handler, so both refresh membership, the name
            // and the pop-ups.
            AppManager.Current.Account.LoginStateChanged += Account_LoginStateChanged;
            AppManager.Current.Account.UserChanged += Account_LoginStateChanged;


            // Lets other views open the contact, membership and company-info dialogs through this
            // view model's handlers.
            EventHelp.ContactUs += ContactUsHandler;
            EventHelp.OpenVipUs += OpenVip;
            EventHelp.OpenPruductUs += OpenProduct;

            //初始化云账号
            try
            {
                // Analysis initialization runs unawaited on the thread pool, so loading continues
                // at once. The catch covers starting the task and the auto-login call, not
                // failures inside the task.
                Task.Run(async () =>
                {
                    await AppManager.Current.InitAnalysisAsync(null);
                });
                PayHelp.Instance.LoginByAuto();
            }
            catch
            (System.Exception)
            {
            }

            bool isClick = false;

            // Trace: on first launch key is a time string, TryParse fails, isClick stays false,
            // and the install report is sent. The stored true then makes later launches skip it.
            // Any other non-bool value also sends the report again.
            bool.TryParse(key, out isClick);
            var semModel = new ABTest.ABTestModel();
            // Both branches add the same header keys; the only difference is that these two
            // channels set IsSendSEMData.
            if (AccountConfig.PackageChannel == PublishPlatform.Torlavex || AccountConfig.PackageChannel == PublishPlatform.VideoConverter)
            {
                IsSendSEMData = true;
                TorlaVexHelp.TorlaVexHelp.AddTorlaVexHeaderKey(semModel);


            }
            else
            {
                TorlaVexHelp.TorlaVexHelp.AddTorlaVexHeaderKey(semModel);
            }

            if (!isClick)
            {
                TorlaVexHelp.TorlaVexHelp.SendInstallReport(key);
                UserConfigureHelper.SetRegistryKey("first_launch_time", true);
            }

            // The watermark image save runs only for the Unknown channel and is not awaited.
            if (AccountConfig.PackageChannel == PublishPlatform.Unknown)
            {
                WindowTitle = LanguageHelper.GetValue("WindowTitle");
                FFmpegUtil.SaveWaterPNGToLocationAsync();
            }
            if (AccountConfig.PackageChannel == PublishPlatform.Torlavex)
            {
                WindowTitle = LanguageHelper.GetValue("VideoFormatConverter");
            }
            TabVideo = LanguageHelper.GetValue("VideoConversion");
            TabAudio = LanguageHelper.GetValue("AudioConversion");


            // These lines replace the title and tab captions set just above. The clip-conversion
            // strings are therefore final, with the alternate title only for the one channel
            // checked below.
            WindowTitle = LanguageHelper.GetValue("VideoClipFormatFactory");
            TabVideo = LanguageHelper.GetValue("VideoClipConversion");
            TabAudio = LanguageHelper.GetValue("AudioClipConversion");
            if (AccountConfig.PackageChannel == PublishPlatform.PowerFruit)
            {
                WindowTitle = LanguageHelper.GetValue("PowerFruitVideoClipFormatFactory");
            }
        }

        /// <summary>
        /// time must have a value, or .Value throws InvalidOperationException. A Local or
        /// Unspecified DateTime is converted with the local offset, so 1970-01-01 00:00 UTC gives
        /// 0.
        /// </summary>
        public long ToUnixMilliseconds(DateTime? time)
        {
            var offset = new DateTimeOffset(time.Value).ToUnixTimeMilliseconds();
            return offset;
        }

        //刷新vip状态
        private void RefreshVipState()
        {
            if (AppManager.Current.Account.User.IsVip)
            {
                IsVip = true;
            }
            else
            {
                IsVip = false;
            }
            SettingService.Instance.IsVip = IsVip;
        }

        //获取云控配置
        public void GetCloudConfig()
        {
            int counts = 0;
            // The async lambda binds to Action, so the Task completes at its first await; waiting
            // on taskServCloudConfig does not wait for the retry loop.
            Task taskServCloudConfig = new Task(async () =>
           {
               while (true)
               {
                   counts++;
                   if (counts < 4 && ABTest.SemHelp.SemHelp.config_dic == null)
                   {
                       ABTest.SemHelp.SemHelp.CompletDownConfigFile();

                       bool.TryParse(UserConfigureHelper.GetRegistryKeyValue("first_launch_time")?.ToString(), out var isClick);

                       IsSendSEMData = true;

                   }
                   else
                       break;
                   await Task.Delay(1000);
               }

           });
            taskServCloudConfig.Start();

        }

        /// <summary>
        /// Refreshes only the bindings for login, membership and name; the purchase arguments are
        /// not read here.
        /// </summary>
        private void DefaultAccount_VipPurchased(int price, string unit, int kind, string channel, string orderNo, bool isSuc, string source = "首页")
        {
            RaisePropertyChanged(nameof(IsUserLogin));
            RaisePropertyChanged(nameof(IsVip));
            RaisePropertyChanged(nameof(UserName));
        }

        /// <summary>
        /// int.Parse throws FormatException for a non-numeric parameter, after IsShowTab has
        /// already been set; "1" selects tab index 1.
        /// </summary>
        private void EnterTab(string index)
        {
            IsShowTab = true;
            TabSelectIndex = int.Parse(index);
        }
        private void BackMain()
        {
            IsShowTab = false;
        }

        //菜单弹框
        private void ShowMennu()
        {
            if (IsPopuShow)
            {
                IsPopuShow = false;
            }
            else
            {
                IsPopuShow = true;
            }
            IsPopuCounponShow = false;
            PopuShowUserInfo = false;
        }
        private void ServerAction()
        {
            ContactUsHandler();
        }
        //优惠券弹框
        private void PickCounpon()
        {
            if (IsContainVipWindow())
                return;

            if (IsPopuCounponShow)
            {
                IsPopuCounponShow = false;
            }
            else
            {
                IsPopuCounponShow = true;
            }
            IsPopuShow = false;
            PopuShowUserInfo = false;
        }
        //个人用户菜单
        private void ShowInfoAction()
        {
            // Toggles the user pop-up and closes the other two.
            PopuShowUserInfo = !PopuShowUserInfo;
            IsPopuCounponShow = false;
            IsPopuShow = false;

        }
        /// <summary>
        /// Also subscribed to EventHelp.OpenVipUs. Members see the purchased-message view.
        /// Non-members send a custom report, then get the buy page if logged in or the login flow
        /// if not. Login or page failures are swallowed.
        /// </summary>
        private async void OpenVip(string ID = "0")
        {
            ClosePop();
            if (IsContainVipWindow())
                return;
            if (IsVip)
            {
                PayHelp.Instance.PurchasedMsgView();
            }
            else
            {
                TorlaVexHelp.TorlaVexHelp.SendCustomReporty("首页-vip", "首页", "首页", "", "");
                try
                {
                    if (AppManager.Current.Account.IsLogin)
                    {
                        PayHelp.Instance.OpenBuyVipPage("首页-开通vip");
                    }
                    else
                    {
                        try
                        {
                            await PayHelp.Instance.Login();
                        }
                        catch
                            (System.Exception)
                        {
                        }
                    }
                }
                catch
                (System.Exception)
                {
                }
            }
        }

        /// <summary>
        /// Does nothing when already logged in.
        /// </summary>
        private async void LoginAction()
        {
            if (!AppManager.Current.Account.IsLogin)
            {
                await PayHelp.Instance.Login();
            }
        }

        /// <summary>
        /// Refreshes every login-dependent binding and closes all pop-ups. On logout, it also
        /// closes the membership window when IsContainVipWindow reports one.
        /// </summary>
        private void Account_LoginStateChanged(object sender, EventArgs e)
        {
            IsVip = AppManager.Current.Account.User.IsVip;
            RaisePropertyChanged(nameof(IsUserLogin));
            RaisePropertyChanged(nameof(IsVip));
            RaisePropertyChanged(nameof(UserName));
            RaisePropertyChanged(nameof(VipTitle));
            IsPopuCounponShow = false;
            IsPopuShow = false;
            PopuShowUserInfo = false;

            if (AppManager.Current.Account.LoginState == LoginState.LoginOut)
            {
                if (IsContainVipWindow())
                {
                    LogOutToCloseVIP();
                }
            }
        }

        //统计配置
        private void NetPowAnalysisInitialize(string firstLaunchTime, string gaId)
        {

            DirectoryInfo directoryInfo = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);

            if (DateTime.TryParse(firstLaunchTime, out var firstTime))
            {
                new DateTimeOffset(firstTime).ToUnixTimeMilliseconds();
            }
            else
            {
                new DateTimeOffset(directoryInfo.CreationTime).ToUnixTimeMilliseconds();
            }
            new DateTimeOffset(directoryInfo.LastWriteTime).ToUnixTimeMilliseconds();
            try
            {
                var ver = Assembly.GetExecutingAssembly().GetName().Version.ToString(3);
            }
            catch (Exception ex)
            {

            }

        }
        /// <summary>
        /// Chooses the dialog container token by IsContainVipWindow. Inside that window, nothing is
        /// shown when IsContainUserControl reports true. The dialog result is not awaited.
        /// </summary>
        public void OpenProduct()
        {
            ClosePop();
            if (IsContainVipWindow())
            {
                if (IsContainUserControl())
                    return;
                Dialog.Show<CompanyInformationControl>("VIPWindow")
                        .Initialize<CompanyInformationViewModel>(x =>
                        {
                        })
                        .GetResultAsync<bool>();
            }
            else
            {
                Dialog.Show<CompanyInformationControl>("Main")
                        .Initialize<CompanyInformationViewModel>(x =>
                        {
                        })
                        .GetResultAsync<bool>();
            }
        }


        /// <summary>
        /// Same routing as OpenProduct, with a new ContactUsView instance for each call;
        /// ServerAction and EventHelp.ContactUs also arrive here.
        /// </summary>
        public void ContactUsHandler()
        {
            ClosePop();
            if (IsContainVipWindow())
            {
                if (IsContainUserControl())
                    return;
                Dialog.Show(new ContactUsView(), "VIPWindow");
            }
            else
            {
                Dialog.Show(new ContactUsView(), "Main");
            }
        }



        /// <summary>
        /// Callers use a true result to target the "VIPWindow" dialog token instead of "Main" and
        /// to skip coupon and purchase actions; any exception while walking the windows leaves the
        /// result false.
        /// </summary>
        public bool IsContainVipWindow()
        {
            bool result = false;
            try
            {
                foreach (System.Windows.Window window in System.Windows.Application.Current.Windows)
                {
                }
            }
            catch (Exception ex)
            {

            }

            return result;
        }
        /// <summary>
        /// Called from the login-state handler only on logout, and only when IsContainVipWindow
        /// reports true.
        /// </summary>
        public void LogOutToCloseVIP()
        {
            try
            {
                foreach (System.Windows.Window window in System.Windows.Application.Current.Windows)
                {
                }
            }
            catch (Exception ex)
            {

            }

        }

        /// <summary>
        /// A true result makes OpenProduct and ContactUsHandler return without showing a dialog.
        /// </summary>
        public bool IsContainUserControl()
        {
            bool result = false;
            foreach (System.Windows.Window window in Application.Current.Windows)
            {
            }

            return result;
        }

        /// <summary>
        /// Hides all three pop-ups; called before window-state changes, dialogs and the purchase
        /// flow.
        /// </summary>
        public void ClosePop()
        {
            IsPopuCounponShow = false;
            IsPopuShow = false;
            PopuShowUserInfo = false;
        }


    }
}
