/*
 * Drives batch audio conversion: files chosen in the shared media list are gathered, checked
 * against the free-use limit for non-members, converted in parallel, and followed by a result
 * dialog. A clip dialog writes start and end times back onto a file model through a static
 * callback, so the trim data is already on that model when TransAll later converts it.
 * StartTransAll lets TransAll run only when CalculateIsContainSele agrees, and TransAll itself
 * refuses to start while any file is still converting.
 */
using Torlavex.AppBase;
using MelreTix;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using VideoConverter.Enums;
using VideoConverter.Help;
using VideoConverter.Language;
using VideoConverter.Model;
using VideoConverter.Mvvm;
using VideoConverterConfig;

namespace VideoConverter.ViewModel
{
    public class AudioConverViewModel : BaseConverViewModel
    {
        public AudioConverViewModel()
        {
            ConvertType = ConvertType.AudioToConvert;
            DefaultFormatItem = GetDefaultFormat();
            StartTransAllCommand = new RelayCommand(StartTransAll);
            ClipSettingCommand = new RelayCommand<MediaFileModel>(ClipSetting);
            ValueBase.UseTheChange += ValueBase_UseTheChange;
        }
        private void ValueBase_UseTheChange()
        {
        }
        //裁剪
        /// <summary>
        /// 裁剪弹窗
        /// </summary>
        /// <param name="model"></param>
        private void ClipSetting(VideoConverter.Model.MediaFileModel model)
        {
            // The clip window is modal and owned by the main window; its view model gets the file
            // so the callback below can write trim data onto that same model.
            var window = new View.ClipSettingWindow() { Owner = Application.Current.MainWindow, WindowStartupLocation = WindowStartupLocation.CenterOwner };
            (window.DataContext as AudioClipViewModel).MediaFileModel = model;
            AudioClipViewModel.ConfigDelegate += ClipModel_ConfigDelegate;
            window.ShowDialog();
            AudioClipViewModel.ConfigDelegate -= ClipModel_ConfigDelegate;
        }
        private void ClipModel_ConfigDelegate(string start, string end, double fps, MediaFileModel mediaFileModel)
        {
            ///要解析的数据
            TimeSpan startTimeSpan = TimeSpan.ParseExact(start, "hh\\:mm\\:ss\\.fff", System.Globalization.CultureInfo.InvariantCulture);
            TimeSpan endTimeSpan = TimeSpan.ParseExact(end, "hh\\:mm\\:ss\\.fff", System.Globalization.CultureInfo.InvariantCulture);
            //格式 hh:mm:ss.fff
            VideoConverter.Model.VideoClipInfo info = new VideoConverter.Model.VideoClipInfo();
            info.StartTime = startTimeSpan;
            info.EndTime = endTimeSpan;
            // For start 00:00:10.000 and end 00:00:25.500, the stored StartToEnd is 15.5 seconds.
            info.StartToEnd = endTimeSpan - startTimeSpan;
            mediaFileModel.ClipInfo = info;
        }
        #region 主要功能
        public void StartTransAll()
        {
            if (CalculateIsContainSele())
            {
                TransAll();
            }
        }
        /// <summary>
        /// 转换所有文件
        /// </summary>
        /// <returns></returns>
        public async void TransAll()
        {
            List<MediaFileModel> transList = new List<MediaFileModel>();

            //检查是否有正在转换的文件
            var convertingFile = MediaFiles.ToList().FirstOrDefault(x => x.ConvertState == ConvertState.Converting);
            // One file still converting blocks the whole batch, so one run finishes before another
            // begins.
            if (convertingFile != null)
            {
                ToastHelper.ShowMessage(LanguageHelper.GetValue("ConvertingPleaseWait"));
                return;
            }
            foreach (var mediaModel in MediaFiles)
            {
                // For non-members, every entry in MediaFiles, checked or not, passes through the
                // use check before the selection test, and UseThe is read again for each one.
                if (!Torlavex.AppBase.AppManager.Current.Account.User.IsVip)
                {
                    if (ValueBase.UseThe < 3)
                    {
                        //次数加1
                        ValueBase.SetNumberUses();
                    }
                    else
                    {
                        // Once the limit of three is reached, the purchase prompt shows and the
                        // loop stops; files already added to transList are still converted.
                        var view = new View.TrialLimitView(LanguageHelper.GetValue(@"Message9"), () => {
                            PayHelp.Instance.OpenBuyVipPage("音频转换-开通vip");
                        });
                        view.ShowDialog();
                        break;
                    }
                }
                if (mediaModel.IsChecked && mediaModel.ConvertState != ConvertState.Converting)
                {
                    transList.Add(mediaModel);
                }
            }
            if (transList.Count > 0)
            {
                List<Task> taskList = new List<Task>();
                foreach (var file in transList)
                {
                    taskList.Add(AudioConvertTask(file));
                }
                // All conversions run at the same time, and the summary waits until every task has
                // finished.
                await Task.WhenAll(taskList);
                //检查是否有转换失败的
                if (Torlavex.AppBase.AppManager.Current.Account.User.IsVip)
                {
                    int ErronCount = 0;
                    foreach (var file in transList)
                    {
                        // Only checked files that ended in ConvertFail are counted; two failures
                        // give the text 2 followed by the localized failure message.
                        if (file.IsChecked && file.ConvertState == ConvertState.ConvertFail)
                        {
                            ErronCount++;
                        }
                    }
                    string tipSring = ErronCount == 0 ? LanguageHelper.GetValue("BeenSuccessfully") : $"{ErronCount}"+LanguageHelper.GetValue("FailedFileConversion");

                    // The summary with the open-folder action appears only when the export folder
                    // exists; otherwise members see no dialog.
                    if (Directory.Exists(DefaultExportPath))
                    {
                        var doneView = new View.SuccessTipView(LanguageHelper.GetValue("ConversionCompleted"), tipSring, () => {
                            System.Diagnostics.Process.Start(DefaultExportPath);
                        });
                        doneView.ShowDialog();
                    }
                }
                else
                {
                    string tripColse = LanguageHelper.GetValue(@"Message15");
                    string bUyType = "音频转换-开通vip";
                    //非会员转换完毕弹框，没有文件管理器
                    ShowTransFinishTrip(tripColse, bUyType, null);
                }
            }
        }
        #endregion
    }

    
}
