/*
 * Drives video-to-GIF conversion for the files in MediaFiles, one at a time through
 * StartVideoConvert or in a batch through TransAllAsync, both funnelling into StartVideoToGIFFile
 * and then ToFFMpegVideoToGif, which builds FFmpeg arguments and runs them. A file carrying
 * GifFormatInfo from the settings dialog uses its own clip settings and name; other files use the
 * view model's shared QualityType, RateGifEnum and SpeedSeleGifEnum. Non-VIP users are gated on
 * ValueBase.UseThe being below 3, and SetNumberUses is called whenever that check passes. After
 * conversion, VIP users get a summary dialog that can open DefaultExportPath, and others get
 * ShowTransFinishTrip.
 */
using Torlavex.AppBase;
using MelreTix;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using VideoConverter.Enums;
using VideoConverter.FFmpeg.Util;
using VideoConverter.Help;
using VideoConverter.Language;
using VideoConverter.Model;
using VideoConverter.Mvvm;
using VideoConverter.View;
using VideoConverterConfig;

namespace VideoConverter.ViewModel
{
    public class VideoConverGIFViewModel : BaseConverViewModel
    {
        /// <summary>
        /// Quality used only for files without GifFormatInfo; files with clip settings carry their
        /// own quality instead.
        /// </summary>
        public GifConvertQualityType QualityType { get; set; }
        #region 属性
        /// <summary>
        /// 存储帧率类型
        /// </summary>
        private RateEnum rateGifEnum;
        /// <summary>
        /// Frame-rate choice passed to GetVideoToGifArgram for files that have no GifFormatInfo.
        /// </summary>
        public RateEnum RateGifEnum
        {
            get { return rateGifEnum; }
            set { Set("RateGifEnum", ref rateGifEnum, value); }
        }

        /// <summary>
        /// 分辨率类型 
        /// </summary>
        private SpeedGifEnum speedSeleGifEnum;
        /// <summary>
        /// Resolution choice, applied the same way as RateGifEnum, only to files without
        /// GifFormatInfo.
        /// </summary>
        public SpeedGifEnum SpeedSeleGifEnum
        {
            get
            {
                return speedSeleGifEnum;
            }
            set
            {
                Set("SpeedSeleGifEnum", ref speedSeleGifEnum, value);
            }
        }
        #endregion
        /// <summary>
        /// Fixes the conversion type to VideoToGif and wires the batch command and the per-file
        /// settings command to this class's methods.
        /// </summary>
        public VideoConverGIFViewModel()
        {
            this.ConvertType = ConvertType.VideoToGif;
            this.DefaultFormatItem = GetDefaultFormat();
            this.StartTransAllCommand = new RelayCommand(this.StartTransAll);
            this.GifSettingCommand = new RelayCommand<MediaFileModel>(this.gifSetting);
        }
        /// <summary>
        /// 编辑完成
        /// </summary>
        /// <param name="mediaFileModel"></param>
        public void EditFinish(MediaFileModel mediaFileModel)
        {
            // A null model is ignored; otherwise only the editing flag is cleared.
            if (mediaFileModel != null)
            {
                mediaFileModel.IsEditing = false;
            }
        }
        /// <summary>
        /// gif格式转换设置
        /// </summary>
        /// <param name="mediaFileModel"></param>
        public void gifSetting(MediaFileModel mediaFileModel)
        {
            // A file already converting cannot be reconfigured, so the dialog is not opened
            // mid-conversion.
            if (mediaFileModel.ConvertState == ConvertState.Converting)
            {
                return;
            }
            if (File.Exists(mediaFileModel?.FilePath))
            {
                GifSettingView gifSettingView = new GifSettingView();
                // The dialog hands back its clip results through ConfigDelegate, and GetClipData
                // appends them to the list.
                gifSettingView.ConfigDelegate += GetClipData;
                gifSettingView.Owner = Application.Current.MainWindow;
                var vm = gifSettingView.DataContext as GifSettingViewModel;
                vm.CurrentMediaFile = mediaFileModel;
                gifSettingView.ShowDialog();
            }
        }
        //获取选中数据
        private void GetClipData(List<MediaFileModel> mediaFileModels)
        {
            // Each returned file is checked before being added, so a following batch run includes
            // it.
            foreach (var item in mediaFileModels)
            {
                item.IsChecked = true;
                MediaFiles.Add(item);
            }
        }


        /// <summary>
        /// 开始转换GIF
        /// </summary>
        /// <returns></returns>
        protected async override void StartVideoConvert(MediaFileModel mediaFileModel)
        {
            // Returns early for a file already converting, since ToFFMpegVideoToGif sets this
            // state when it starts.
            if (mediaFileModel.ConvertState == ConvertState.Converting)
            {
                return;
            }
            // A non-VIP user whose UseThe has reached 3 gets the upgrade dialog and nothing is
            // converted.
            if (!AppManager.Current.Account.User.IsVip && (ValueBase.UseThe < 3) == false)
            {
                var view = new TrialLimitView(LanguageHelper.GetValue("Message9"), () =>
                {
                    PayHelp.Instance.OpenBuyVipPage("视频转GIF-开通vip");
                });
                view.ShowDialog();
                return;
            }
            // Same condition as above but inverted, so for non-VIP users SetNumberUses is called
            // once per conversion that goes ahead.
            if (!AppManager.Current.Account.User.IsVip && (ValueBase.UseThe < 3) == true)
            {
                ValueBase.SetNumberUses();
            }
            List<Task> taskList = new List<Task>();

            Task task = StartVideoToGIFFile(mediaFileModel);
            taskList.Add(task);
            await Task.WhenAll(taskList);


            // The outcome is read from ConvertState only after the FFmpeg task has completed; a
            // stopped file shows no summary.
            if (AppManager.Current.Account.User.IsVip)
            {
                if (mediaFileModel.ConvertState != ConvertState.Stop)
                {
                    // A single file can fail at most once, so the failure count in the message is
                    // the literal 1.
                    var message = mediaFileModel.ConvertState == ConvertState.ConvertCompleted ? LanguageHelper.GetValue("BeenSuccessfully") : "1" + LanguageHelper.GetValue("FailedFileConversion");
                    if (Directory.Exists(DefaultExportPath))
                    {
                        var view = new SuccessTipView(LanguageHelper.GetValue("ConversionCompleted"), message, () =>
                        {
                            System.Diagnostics.Process.Start(DefaultExportPath);
                        });
                        view.ShowDialog();
                    }
                }
            }
            else
            {
                // Non-VIP users see the finish prompt only on success, with the current file
                // passed along.
                if (mediaFileModel.ConvertState == ConvertState.ConvertCompleted)
                {
                    var messageStr = LanguageHelper.GetValue("Message8");
                    var buryString = "视频转GIF-开通vip";
                    ShowTransFinishTrip(messageStr, buryString, mediaFileModel);
                }
            }
        }
        public Task StartVideoToGIFFile(MediaFileModel mediaFileModel)
        {
            // The output path is ValueBase.OutputFolder plus a name and the lower-cased format;
            // e.g. FileName "clip" with Foramt "GIF" gives "clip.gif". Without clip settings the
            // name comes from OutFileName instead.
            if (mediaFileModel.GifFormatInfo == null)
            {
                mediaFileModel.TransFileExportPath = Path.Combine(ValueBase.OutputFolder, mediaFileModel.OutFileName + "." + mediaFileModel.MediaFormatItem.Foramt.ToLower());
                return ToFFMpegVideoToGif(mediaFileModel);
            }
            else
            {
                mediaFileModel.TransFileExportPath = Path.Combine(ValueBase.OutputFolder, mediaFileModel.GifFormatInfo.FileName + "." + mediaFileModel.MediaFormatItem.Foramt.ToLower());
                return ToFFMpegVideoToGif(mediaFileModel);
            }
        }
        /// <summary>
        /// gif格式转换方法
        /// </summary>
        public Task ToFFMpegVideoToGif(MediaFileModel model)
        {
            // Marked as converting before FFmpeg starts, which is what makes the early-return
            // guards in the callers and the settings dialog work.
            model.ConvertState = ConvertState.Converting;
            var exportPath = model.TransFileExportPath;
            // Captured once so each progress callback can compare elapsed time against the full
            // duration.
            var totalSeconds = model.Duration.TotalSeconds;
            string argsString = string.Empty;
            if (model.GifFormatInfo == null)
            {
                argsString = ConvertHelp.GetVideoToGifArgram(model, this.QualityType, RateGifEnum, SpeedSeleGifEnum);
            }
            else
            {
                // Clip settings use a separate argument builder and the per-file quality, rate and
                // resolution rather than the shared ones.
                argsString = ConvertHelp.GetClipVideoToGifArgram(model, model.GifFormatInfo.QualityType, model.GifFormatInfo.RateGifEnum, model.GifFormatInfo.SpeedSeleGifEnum);
            }
            // The returned task is what callers await; progress callbacks go to UpdateProgress and
            // the exit code to ExitProcess, with the model passed to both.
            return FFmpegUtil.ExecuteFFmpegCommand(argsString, exportPath, (timeSpan, process) =>
            {
                UpdateProgress(timeSpan, totalSeconds, model, process);
            }, (code) =>
            {
                ExitProcess(code, model);
            });
        }

        /// <summary>
        /// 一键转换
        /// </summary>
        public void StartTransAll()
        {
            // Starts the batch only when CalculateIsContainSele reports true; the batch task is
            // started without being awaited here.
            if (CalculateIsContainSele() == true)
            {
                TransAllAsync();
            }
        }


        /// <summary>
        ///  异步一键转换
        /// </summary>
        /// <returns></returns>
        public async Task TransAllAsync()
        {
            // A snapshot of MediaFiles is scanned, and a batch is refused entirely while any file
            // is still converting.
            if (this.MediaFiles.ToList().FirstOrDefault(x => x.ConvertState == ConvertState.Converting) != null)
            {
                ToastHelper.ShowMessage(LanguageHelper.GetValue("正在转换请稍后"));
            }
            else
            {
                var transList = new List<MediaFileModel>();
                foreach (var item in this.MediaFiles)
                {
                    // The trial check runs for every item in MediaFiles, checked or not, and the
                    // loop breaks at the first item reached after UseThe hits 3, so items after
                    // that point are never queued.
                    if (!AppManager.Current.Account.User.IsVip && (ValueBase.UseThe < 3) == false)
                    {
                        var view = new TrialLimitView(LanguageHelper.GetValue("Message9"), () =>
                        {
                            PayHelp.Instance.OpenBuyVipPage("视频转GIF-开通vip");
                        });
                        view.ShowDialog();
                        break;
                    }
                    if (!AppManager.Current.Account.User.IsVip && (ValueBase.UseThe < 3) == true)
                    {
                        ValueBase.SetNumberUses();
                    }
                    // Only checked files that are not already converting are queued.
                    if (item.IsChecked && item.ConvertState != ConvertState.Converting)
                    {
                        transList.Add(item);
                    }
                }
                if (transList.Count > 0)
                {
                    // All queued files are started before any is awaited, so their FFmpeg runs
                    // overlap.
                    List<Task> taskList = new List<Task>();
                    foreach (var item in transList)
                    {
                        Task task = StartVideoToGIFFile(item);
                        taskList.Add(task);
                    }

                    await Task.WhenAll(taskList);

                    int errorCount = 0;
                    int stopCount = 0;
                    foreach (var item in transList)
                    {
                        // Failures and stops are tallied after every task has completed; e.g. 5
                        // queued files with 2 failed give the message "2" followed by the failure
                        // text.
                        if (item.IsChecked)
                        {
                            if (item.ConvertState == ConvertState.ConvertFail)
                            {
                                errorCount++;
                            }
                            if (item.ConvertState == ConvertState.Stop)
                            {
                                stopCount++;
                            }
                        }
                    }
                    if (AppManager.Current.Account.User.IsVip)
                    {
                        // The summary is skipped only when every queued file was stopped; if at
                        // least one was not stopped it still appears.
                        if (stopCount != transList.Count())
                        {
                            var message = errorCount == 0 ? LanguageHelper.GetValue("BeenSuccessfully") : $"{errorCount}" + LanguageHelper.GetValue("FailedFileConversion");
                            if (Directory.Exists(DefaultExportPath))
                            {
                                var view = new SuccessTipView(LanguageHelper.GetValue("ConversionCompleted"), message, () =>
                                {
                                    System.Diagnostics.Process.Start(DefaultExportPath);
                                });
                                view.ShowDialog();
                            }
                        }
                    }
                    else
                    {
                        // Non-VIP users get the finish prompt unless every queued file failed; no
                        // single file is passed to it.
                        if (errorCount != transList.Count())
                        {
                            var messageStr = LanguageHelper.GetValue("Message8");
                            var buryString = "视频转GIF-开通vip";
                            ShowTransFinishTrip(messageStr, buryString, null);
                        }
                    }
                }
            }
        }


    }
}
