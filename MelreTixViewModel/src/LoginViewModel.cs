/*
 * Backs the login dialog: LoadedCommand stores the LoginView, and the WeChat, Alipay and close
 * commands all simply close that view. Result and CloseAction satisfy HandyControl's
 * IDialogResultable<bool> so the dialog can be hosted.
 */
using GalaSoft.MvvmLight.Command;
using MelreTix.View;
using Torlavex.AppBase;
using Torlavex.UI;
using System;
using System.Windows;
using GalaSoft.MvvmLight;
using HandyControl.Tools.Extension;
using VideoConverterConfig;

namespace MelreTix.ViewModel
{
    public class LoginViewModel : ViewModelBase, IDialogResultable<bool>
    {
        /// <summary>
        /// Set by LoadedCommandExecute and dereferenced by every close path, so LoadedCommand must
        /// run before any other command.
        /// </summary>
        public LoginView loginView;
        public bool Result { get; set; }

        public Action CloseAction { get; set; }

        /// <summary>
        /// 微信登录命令
        /// </summary>
        public RelayCommand WeChatCommand { get; set; }
        /// <summary>
        /// 支付宝登录命令
        /// </summary>
        public RelayCommand AliPayCommand { get; set; }
        /// <summary>
        /// 界面加载完成命令
        /// </summary>
        public RelayCommand<LoginView> LoadedCommand { get; set; }
        /// <summary>
        /// 窗口关闭命令
        /// </summary>
        public RelayCommand CloseCommand { get; set; }
        public LoginViewModel()
        {
            LoadedCommand = new RelayCommand<LoginView>(LoadedCommandExecute);
            WeChatCommand = new RelayCommand(WeChatCommandExecute);
            AliPayCommand = new RelayCommand(AliPayCommandExecute);
            CloseCommand = new RelayCommand(CloseCommandExecute);
        }

        public void LoadedCommandExecute(LoginView login)
        {
            this.loginView = login;
        }

        /// <summary>
        /// Marked async but awaits nothing. It closes the view immediately, exactly as
        /// AliPayCommandExecute does.
        /// </summary>
        public async void WeChatCommandExecute()
        {
            CloseCommandExecute();
        }
        public async void AliPayCommandExecute()
        {
            CloseCommandExecute();
        }
        public void CloseCommandExecute()
        {
            loginView.Close();
        }
    }
}
