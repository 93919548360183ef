/*
 * Dialog view model that only carries the Result and CloseAction members required by
 * HandyControl's IDialogResultable<bool>.
 */
using GalaSoft.MvvmLight;
using HandyControl.Tools.Extension;
using System;

namespace MelreTix.ViewModel
{
    public class UserInfoViewModel : ViewModelBase, IDialogResultable<bool>
    {
        public bool Result { get; set; }
        public Action CloseAction { get; set; }

        public UserInfoViewModel()
        {

        }
    }
}
