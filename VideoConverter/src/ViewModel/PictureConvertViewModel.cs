/*
 * Converts the checked images, or a single one, to the chosen picture format and resolution by
 * running FFmpeg once per file. While each run lasts, a one-second timer for that file raises its
 * progress bar in random steps. Non-VIP users spend one trial use per file, and once the count
 * reaches three a purchase dialog opens and no more files are converted. After a run, the result
 * depends only on whether the output file exists: the state is set on the UI thread, then a result
 * summary or an upgrade prompt is shown. When the format or resolution choice changes, it is
 * copied into the format item of every listed file.
 */
using MelreTix;
using Torlavex.AppBase;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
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
    public class PictureConvertViewModel: BaseConverViewModel
    {
        /// <summary>
        /// Shared by every progress timer; it is only drawn from inside Dispatcher.Invoke in
        /// TimerCallbackMethod, so all draws happen one at a time on the UI thread.
        /// </summary>
        public Random random = new Random();
        private ResolutionPicEnum resolutionPicEnum;
        public ResolutionPicEnum ResolutionPicEnum { get => resolutionPicEnum;
            set {
                Set(ref resolutionPicEnum, value);
               
                // Runs after the field is stored so ChangeResolution reads the new value; it
                // rewrites every file already in MediaFiles, and files added later keep whatever
                // they were given elsewhere.
                ChangeResolution();
            }
        
        }
        private SuffixPicEnum suffixPicEnum;
        public SuffixPicEnum SuffixPicEnum { get => suffixPicEnum;
            set {
                Set(ref suffixPicEnum, value);
                // Same pattern: the new suffix goes into the Foramt of every current file;
                // StartPicToFile writes it again, so files added later take it too.
                ChangeSuffix();
                
            } 
        }

        public PictureConvertViewModel()
        {
            ConvertType = ConvertType.PictureToConvert;
            DefaultFormatItem = GetDefaultFormat();
            // The bulk command calls StartTransAll, which starts TransAllAsync without waiting for
            // it.
            StartTransAllCommand = new RelayCommand(StartTransAll);
        }

        protected async override void StartVideoConvert(MediaFileModel mediaFileModel)
        {
            // A file that is already converting is ignored; the null-conditional lets a null model
            // reach the null check below, which then does nothing.
            if(mediaFileModel?.ConvertState == ConvertState.Converting)
            {
                return;
            }
            if(mediaFileModel!=null)
            {
                // Trial gate: with UseThe at 0, 1 or 2, the use is recorded and conversion goes
                // on; at 3 or more, the trial-limit dialog opens, its button leads to the purchase
                // page, and the method returns without converting.
                if (!AppManager.Current.Account.User.IsVip)
                {
                    var value = ValueBase.UseThe;
                    if (value < 3)
                    {
                        ValueBase.SetNumberUses();
                    }
                    else
                    {
                        var view = new TrialLimitView(LanguageHelper.GetValue("Message9"), () =>
                        {
                            PayHelp.Instance.OpenBuyVipPage("图片转换-开通vip");
                        });
                        view.ShowDialog();
                        return;
                    }
                }
                if (mediaFileModel.ConvertState == ConvertState.Converting)
                {
                    return;
                }
                List<Task> transList = new List<Task>();
                var times = "0";
                //定时器传参
           
                Dictionary<string, string> param = new Dictionary<string, string>();
                // The timer callback finds its file by the ID entry, which is the FilePath, and
                // multiplies its step by times + 1; times stays "0", so each tick adds one random
                // step.
                param.Add("ID", mediaFileModel.FilePath);
                param.Add("times", times);
                TimerCallback timeCallBack = new TimerCallback(TimerCallbackMethod);
                // A due time of 0 makes the first tick fire at once and then every 1000 ms on a
                // thread-pool thread, alongside the FFmpeg run started next.
                Timer conversionTimerTasks = new Timer(timeCallBack, param, 0, 1000);
                var mediaTransTask = StartPicToFile(mediaFileModel);
                transList.Add(mediaTransTask);
                await Task.WhenAll(transList);
                conversionTimerTasks.Dispose();
                // Success is judged by the export file existing, not by the FFmpeg exit code; in
                // both outcomes Progress returns to 0 so no leftover estimate remains on the bar.
                if (!File.Exists(mediaFileModel.TransFileExportPath))
                {
                    Application.Current.Dispatcher.Invoke(() =>
                    {
                        mediaFileModel.ConvertState = ConvertState.ConvertFail;
                        mediaFileModel.Progress = 0;
                    });
                }
                else
                {
                    Application.Current.Dispatcher.Invoke(() =>
                    {
                        mediaFileModel.ConvertState = ConvertState.ConvertCompleted;
                        mediaFileModel.Progress = 0;
                    });
                }

                if (AppManager.Current.Account.User.IsVip)
                {
                    var title = LanguageHelper.GetValue("ConversionCompleted");
                    // For a single file, the failure text is the count 1 followed by the localized
                    // failure message.
                    var others = mediaFileModel.ConvertState == ConvertState.ConvertCompleted ? LanguageHelper.GetValue("BeenSuccessfully") : 1 + LanguageHelper.GetValue("FailedFileConversion");
                    var tipView = new SuccessTipView(title, others, () =>
                    {
                        // The dialog action opens DefaultExportPath in the shell, while
                        // StartPicToFile writes files under ValueBase.OutputFolder.
                        Process.Start(DefaultExportPath);
                    });
                    tipView.ShowDialog();
                }
                else
                {
                    // Non-VIP users get the finish prompt with the converted model instead of the
                    // result summary.
                    var dctitle = LanguageHelper.GetValue("Message7");
                    var dcothers = "视频转GIF-开通vip";
                    ShowTransFinishTrip(dctitle, dcothers, mediaFileModel);
                }
            }
        }




        #region 辅助方法
        /// <summary>
        /// 修改后缀设置
        /// </summary>
        public void ChangeSuffix()
        {
            foreach (var item in MediaFiles)
            {
                item.MediaFormatItem.Foramt = SuffixPicEnum.ToString();
            }
        }


        /// <summary>
        /// 修改分辨率
        /// </summary>
        public void ChangeResolution()
        {
            foreach (var item in MediaFiles)
            {
                // The same GetPicResoult value for the chosen resolution is written to both
                // SoundQuality and BitRate of each file.
                item.MediaFormatItem.SoundQuality = ConvertHelp.GetPicResoult(ResolutionPicEnum);
                item.MediaFormatItem.BitRate = ConvertHelp.GetPicResoult(ResolutionPicEnum);

            }
        }


        /// <summary>
        /// 定时器回调函数
        /// </summary>
        /// <param name="parameter"></param>
        private  void TimerCallbackMethod(object parameter)
        {
            // Runs on a thread-pool thread once per second for each converting file; the argument
            // is the dictionary built where the timer was created.
            Dictionary<string, string> param = (Dictionary<string, string>)parameter;

            foreach (var item in MediaFiles.ToList())
            {
                var ID = param["ID"];
                // Files are matched by FilePath, so if two entries share a path, each timer
                // advances both of them.
                if (item.FilePath.Equals(ID))
                {
                    // Completed or failed files are skipped, so a tick that arrives after the
                    // state is set leaves their bar alone.
                    if (item.ConvertState != ConvertState.ConvertCompleted && item.ConvertState != ConvertState.ConvertFail)
                    {
                        Application.Current.Dispatcher.Invoke(() =>
                        {
                            // Example: with times "0" and a random step of 7, the step is (0 + 1)
                            // * 7 = 7.
                            var tiems = (int.Parse(param["times"]) + 1) * ConvertHelp.GetRandomNum(random);
                            var index = item.Progress + tiems;
                            // A step that would pass 100 is dropped, not clamped: at 95 a step of
                            // 7 gives 102, so Progress stays at 95 until a smaller step comes.
                            if (index <= 100)
                            {
                                item.Progress = index;
                            }
                        });
                    }
                }
            }
        }

        /// <summary>
        /// 开始转换
        /// </summary>
        /// <param name="mediaFileModel"></param>
        /// <returns></returns>
        public Task StartPicToFile(MediaFileModel mediaFileModel)
        {
            //转换图片格式：修改后缀
            mediaFileModel.MediaFormatItem.Foramt = SuffixPicEnum.ToString();
            mediaFileModel.TransFileExportPath = Path.Combine(ValueBase.OutputFolder, mediaFileModel.OutFileName + "." + mediaFileModel.MediaFormatItem.Foramt.ToLower());
            // The export path is set before conversion starts; for example, OutFileName "photo"
            // with the format box at PNG gives photo.png under ValueBase.OutputFolder, and this is
            // the path the existence checks later test.
            return PicTransArgram(mediaFileModel);
        }

        public Task PicTransArgram(MediaFileModel model)
        {
            // Marking Converting here, before FFmpeg starts, is what the converting guards in
            // StartVideoConvert and TransAllAsync detect.
            model.ConvertState = ConvertState.Converting;

            var exportPath = model.TransFileExportPath;
            var totalSeconds = model.Duration.TotalSeconds;
            // The arguments are built from the model together with the current SuffixPicEnum and
            // ResolutionPicEnum; FFmpeg output goes to UpdateProgress with the file's duration in
            // seconds, and the process end goes to ExitProcess with the exit code.
            return FFmpegUtil.ExecuteFFmpegCommand(ConvertHelp.GetPicTransArgram(model,SuffixPicEnum,ResolutionPicEnum),
                exportPath, (x, process) =>
            {
                UpdateProgress(x, totalSeconds, model, process);
            }, (code) =>
            {
                ExitProcess(code,model);
            });
        }
        
        



        #endregion
        #region 多文件开启图片格式转换 && 日志记录
        public void  StartTransAll()
        {
            if(CalculateIsContainSele())
            {
                // The returned task is not awaited, so the command returns at once while the
                // conversions run.
                TransAllAsync();
            }

        }


        /// <summary>
        /// 异步并行转换文件
        /// </summary>
        public async Task TransAllAsync()
        {
            // Any file still converting blocks a new batch, and a toast asks the user to wait.
            var isConverting = MediaFiles.ToList().FirstOrDefault((x) => x.ConvertState == ConvertState.Converting);
            if (isConverting != null)
            {
                //已处于转换中禁止转换
                ToastHelper.ShowMessage(LanguageHelper.GetValue("ConvertingPleaseWait"));
                return;
            }

            List<MediaFileModel> transList = new List<MediaFileModel>();
            foreach (var item in MediaFiles)
            {
                if (item.IsChecked)
                {
                    // For a non-VIP user, each checked file spends one trial use; the first file
                    // that finds UseThe at 3 or more opens the trial-limit dialog and ends the
                    // loop, so files collected before it still convert and later ones are skipped.
                    if (!AppManager.Current.Account.User.IsVip)
                    {
                        var value = ValueBase.UseThe;
                        //试用版为3次
                        if (value < 3)
                        {
                            ValueBase.SetNumberUses();
                        }
                        else
                        {
                            var view = new TrialLimitView(LanguageHelper.GetValue("Message9"), () =>
                            {
                                PayHelp.Instance.OpenBuyVipPage("图片转换-开通vip");
                            });
                            view.ShowDialog();
                            break;
                        }
                    }
                    transList.Add(item);
                }
            }
            if (transList.Count > 0)
            {
                List<Task> transAllList = new List<Task>();
                List<Timer> conversionTimerTasks = new List<Timer>();

                foreach (var item in transList)
                {
                    var times = "0";
                    //定时器传参
                    Dictionary<string, string> param = new Dictionary<string, string>();
                    param.Add("ID", item.FilePath);
                    param.Add("times", times);
                    // Each file gets its own timer, keyed by its FilePath and started before its
                    // conversion, so every bar moves from the first second.
                    Timer conversionTimerTask = new Timer(new TimerCallback(TimerCallbackMethod), param, 0, 1000);

                    // Conversions are started one after another without awaiting, so all FFmpeg
                    // runs proceed in parallel and are awaited together below.
                    var transTask = StartPicToFile(item);
                    transAllList.Add(transTask);
                    conversionTimerTasks.Add(conversionTimerTask);
                }

                //等待所有都处理完毕
                await Task.WhenAll(transAllList);
                // All timers stay alive until the slowest conversion has finished.
                foreach (var timer in conversionTimerTasks)
                {
                    timer.Dispose();
                }

                int convertFail = 0;
                foreach (var item in transList)
                {
                    // IsChecked is read again here, so a file unchecked during the run keeps its
                    // current state and is not counted as failed.
                    if (item.IsChecked)
                    {
                        if (!File.Exists(item.TransFileExportPath))
                        {
                            convertFail++;
                            Application.Current.Dispatcher.Invoke(() =>
                            {
                                item.ConvertState = ConvertState.ConvertFail;
                                item.Progress = 0;
                            });
                        }
                        else
                        {
                            Application.Current.Dispatcher.Invoke(() =>
                            {
                                item.ConvertState = ConvertState.ConvertCompleted;
                                item.Progress = 0;
                            });
                        }
                    }
                }
                if (AppManager.Current.Account.User.IsVip)
                {
                    // Example: two missing outputs give "2" followed by the localized failure
                    // text; with none missing, the success text is shown.
                    var mesage = convertFail == 0
                        ? LanguageHelper.GetValue("BeenSuccessfully")
                        : $"{convertFail}" + LanguageHelper.GetValue("FailedFileConversion");
                    var title = LanguageHelper.GetValue("ConversionCompleted");
                    var tipView = new SuccessTipView(title, mesage, () =>
                    {
                        Process.Start(DefaultExportPath);
                    });
                    tipView.ShowDialog();
                }
                else
                {
                    var title = LanguageHelper.GetValue("Message8");
                    var others = "视频转GIF-开通vip";
                    // The batch finish passes null where the single-file path passes its model.
                    ShowTransFinishTrip(title, others, null);
                }
            }
        }

        

        #endregion
    }
}
