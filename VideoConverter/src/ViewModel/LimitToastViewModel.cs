/*
 * Backs the total-length warning dialog: each button sets Result, true for the acknowledge command
 * and false for the other, then calls CloseAction if one is assigned so the dialog host can close
 * and read the result.
 */
using System;
using VideoConverter.Mvvm;

namespace VideoConverter.ViewModel
{
    /// <summary>
    /// 总时长过长提示界面
    /// </summary>
    public class LimitToastViewModel : ViewModelBase, HandyControl.Tools.Extension.IDialogResultable<bool>
    {
        public bool Result { get; set; }
        public Action CloseAction { get; set; }
        /// <summary>
        /// 知道了
        /// </summary>
        public RelayCommand CloseCommand { get; set; }
        /// <summary>
        /// 一键解除
        /// </summary>
        public RelayCommand CommentCommand { get; set; }
        public LimitToastViewModel()
        {
            CloseCommand = new RelayCommand(OnClose);
            CommentCommand = new RelayCommand(CommendAction);
        }
        /// <summary>
        /// Result must be set before CloseAction runs, since the host reads it on close.
        /// </summary>
        public void OnClose()
        {
            Result = true;
            CloseAction?.Invoke();
        }
        public void CommendAction()
        {
            Result = false;
            CloseAction?.Invoke();
        }
    }
}
