/*
 * Exposes the signed-in account to the header: login and VIP flags, user name, purchase text,
 * expiry text and title strings, each computed anew from AppManager.Current.Account on every read.
 * Nothing is cached, so the view refreshes only when a change notification fires; login changes,
 * user changes and language changes all re-announce every derived property. The logout button's
 * visibility follows the login state, except on the release platform, where it stays hidden.
 */
using Torlavex.AppBase;
using System;
using System.Windows;
using VideoConverter.Help;
using VideoConverter.Language;
using VideoConverter.Model;
using VideoConverter.Mvvm;

namespace VideoConverter.ViewModel
{
    public class TopLoginViewModel : ViewModelBase
    {

        public bool IsVisLogOut { get => isvislogout;
            set {
                isvislogout = value;
                this.RaisePropertyChanged("IsVisLogOut");
            } 
        }
     
        /// <summary>
        /// 当前用户是否正式登录
        /// </summary>
        public bool IsUserLogin => AppManager.Current.Account.IsLogin;

        /// <summary>
        /// 当前用户昵称
        /// </summary>
        public string UserName => IsUserLogin ? AppManager.Current.Account.User.Name : null;

        /// <summary>
        /// VIP also requires a login, so a signed-out account reads as non-VIP, and every text
        /// below falls back to its not-purchased or open-membership wording.
        /// </summary>
        public bool IsVip => IsUserLogin && AppManager.Current.Account.User.IsVip;

        public string IsBuy
        {
            get
            {
                if (IsVip)
                    return LanguageHelper.GetValue("Purchased");
                else
                    return LanguageHelper.GetValue("NotPurchased");
            }
        }

        public string ExpiratTimes{
            get
            {
                if (IsVip)
                {
                    var isforerver = AppManager.Current.Account.User.VipExpiredTime.ToString();
                    // An expiry whose text contains the checked literal is shown with the
                    // localized permanent-member label; any other expiry is formatted as
                    // yyyy-MM-dd.
                    if (isforerver.Contains("2099"))
                    {
                        return LanguageHelper.GetValue("PermanentMember");
                    }
                    else
                    {
                        return AppManager.Current.Account.User.VipExpiredTime.Value.ToString("yyyy-MM-dd");
                    }
                }
  
                else
                    return LanguageHelper.GetValue("NotPurchased");
            }
        }

        public string Titles { get => IsVip ? LanguageHelper.GetValue("MembersPrivilege") : LanguageHelper.GetValue("OpenMemberPrivileges"); 
        }

        public string ButtonTitle { get => IsVip ? LanguageHelper.GetValue("AlreadyVIP") : LanguageHelper.GetValue("OpenVIP"); }

        public RelayCommand LogoutCommand { get; set; }


        public TopLoginViewModel()
        {
            AppManager.Current.Account.LoginStateChanged += OnVipChanged;
            AppManager.Current.Account.UserChanged += OnVipChanged;

            LanguageHelper.LanguageEvent += LanguageHelper_LanguageEvent;
            LogoutCommand = new RelayCommand(LogoutAction);
            
            // The field initializer has already set IsVisLogOut to the login state; on the release
            // platform it is forced to false here, and OnVipChanged never changes it there.
            if(AppManager.Current.AppInfo.Platform == Torlavex.Models.App.PublishPlatform.Release)
            {
                IsVisLogOut = false;
            }
        }
        /// <summary>
        /// Field initializers run before the constructor body, so this reads the login state once,
        /// at construction.
        /// </summary>
        private bool isvislogout { get; set; } = AppManager.Current.Account.IsLogin;
        private void LogoutAction()
        {
            // The logout call is not awaited; the header changes through OnVipChanged if the
            // account raises its change events.
            AppManager.Current.Account.LogoutAsync();
        }

        /// <summary>
        /// Every computed property is re-announced because none stores a value, which makes the
        /// bindings read them again from the account.
        /// </summary>
        private void OnVipChanged(object sender, EventArgs e)
        {
            this.RaisePropertyChanged(nameof(IsUserLogin));
            this.RaisePropertyChanged(nameof(IsVip));
            this.RaisePropertyChanged(nameof(ExpiratTimes));
            this.RaisePropertyChanged(nameof(IsBuy));
            this.RaisePropertyChanged(nameof(UserName));
            this.RaisePropertyChanged(nameof(Titles));
            this.RaisePropertyChanged(nameof(ButtonTitle));   //按钮值变更
            if (AppManager.Current.AppInfo.Platform != Torlavex.Models.App.PublishPlatform.Release)
            {
                IsVisLogOut = AppManager.Current.Account.IsLogin;
                this.RaisePropertyChanged("IsVisLogOut");
            }
           
        }

        /// <summary>
        /// A language switch changes only text, but the full list is re-raised so IsBuy,
        /// ExpiratTimes, Titles and ButtonTitle are read again in the new language.
        /// </summary>
        private void LanguageHelper_LanguageEvent()
        {
            this.RaisePropertyChanged(nameof(IsUserLogin));
            this.RaisePropertyChanged(nameof(IsVip));
            this.RaisePropertyChanged(nameof(ExpiratTimes));
            this.RaisePropertyChanged(nameof(IsBuy));
            this.RaisePropertyChanged(nameof(UserName));
            this.RaisePropertyChanged(nameof(Titles));
            this.RaisePropertyChanged(nameof(ButtonTitle));   //按钮值变更

        }
    }
}
