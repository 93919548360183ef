/*
 * Drives the video-compression screen: files picked from a dialog or a folder become
 * VideoCompressFileModel rows, each row is probed with FFmpeg, and per-row or batch settings are
 * written into its CompressFileOutInfo. VideoCompress turns one row's settings into an FFmpeg
 * argument string and runs it. Progress and exit callbacks then move the row through Converting,
 * ConvertCompleted, ConvertFail or back to WaitingConvert. Trial limits rely on shared static
 * state in ValueBase (use count, output folder) and on the account's IsVip flag, which is checked
 * before every run. Stopping works only through the row's ConvertState, which the progress
 * callback polls.
 */
using Microsoft.Win32;
using Torlavex.AppBase;
using MelreTix;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics;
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
    /// <summary>
    /// The only state shared with the rest of the app is the static ValueBase, which is read here
    /// and changed through its Set methods and change events.
    /// </summary>
    public class VideoCompressViewModel : ViewModelBase
    {

        /// <summary>
        /// The rows bound to the list view. Every single-file and batch action works on these same
        /// model instances, and later lookups match them by FileGuid or by reference.
        /// </summary>
        public ObservableCollection<VideoCompressFileModel> MediaFiles
        {
            get => mediaFiles;
            set => Set(nameof(MediaFiles), ref mediaFiles, value, true);
        }

        bool isAllChecked;

        public bool IsAllChecked
        {
            get => isAllChecked;
            set => Set(nameof(IsAllChecked), ref isAllChecked, value, true);
        }

        string targetOutPath;

        public string TargetOutPath
        {
            get => targetOutPath;
            set => Set(nameof(TargetOutPath), ref targetOutPath, value, true);
        }

        public bool IsOutMp4
        {
            get => isOutMp4;
            set => Set(nameof(IsOutMp4), ref isOutMp4, value, true);
        }

        CompreeMode selectCompreeMode;

        public CompreeMode SelectCompreeMode
        {
            get => selectCompreeMode;
            set => Set(nameof(SelectCompreeMode), ref selectCompreeMode, value, true);
        }

        VideoCompressFileModel currentEditMediaFile;

        public VideoCompressFileModel CurrentEditMediaFile
        {
            get => currentEditMediaFile;
            set => Set(nameof(CurrentEditMediaFile), ref currentEditMediaFile, value, true);
        }

        bool isShowEditModePopup;

        public bool IsShowEditModePopup
        {
            get => isShowEditModePopup;
            set => Set(nameof(IsShowEditModePopup), ref isShowEditModePopup, value, true);
        }

        /// <summary>
        /// 快捷转换模式
        /// </summary>
        public ConvertMode AllFileConvertMode
        {
            get => allFileConvertMode;
            set => Set(nameof(AllFileConvertMode), ref allFileConvertMode, value, true);
        }
        /// <summary>
        /// Free runs left for non-VIP users. For example, when ValueBase.UseThe is 1 this shows 2,
        /// and it goes negative only if UseThe goes past 3.
        /// </summary>
        public int NumberTrials=>3- ValueBase.UseThe;

        public RelayCommand AddVideoFileCommand
        {
            get;
            set;
        }

        public RelayCommand AddFloderFileCommand
        {
            get;
            set;
        }

        public RelayCommand<VideoCompressFileModel> ItemSelectionChangedCommand
        {
            get;
            set;
        }

        public RelayCommand<VideoCompressFileModel> DeleteSelectFileCommand
        {
            get;
            set;
        }

        public RelayCommand<VideoCompressFileModel> EditFileNameCommand
        {
            get;
            set;
        }

        public RelayCommand<VideoCompressFileModel> EditFinishCommand
        {
            get;
            set;
        }

        public RelayCommand<object> BatchDeleteFileCommand
        {
            get;
            set;
        }

        public RelayCommand ChangeCheckStateCommand
        {
            get;
            set;
        }

        public RelayCommand ChangeTargetOutPathCommand
        {
            get;
            set;
        }

        public RelayCommand<VideoCompressFileModel> OpenTargetOutPathCommand
        {
            get;
            set;
        }

        public RelayCommand<VideoCompressFileModel> StartVideoCompressCommand
        {
            get;
            set;
        }

        public RelayCommand<VideoCompressFileModel> StopVideoCompressCommand
        {
            get;
            set;
        }

        public RelayCommand<VideoCompressFileModel> PlayVideoCommand
        {
            get;
            set;
        }

        public RelayCommand<VideoCompressFileModel> PlayOutVideoCommand
        {
            get;
            set;
        }

        public RelayCommand AllStartVideoCompressCommand
        {
            get;
            set;
        }

        public RelayCommand BatchCompressSettingsCommand
        {
            get;
            set;
        }

        public RelayCommand<VideoCompressFileModel> CompressSettingsCommand
        {
            get;
            set;
        }


        /// <summary>
        /// Starts empty rather than null, so AddFile and the LINQ checks can always enumerate it.
        /// </summary>
        private ObservableCollection<VideoCompressFileModel> mediaFiles = new ObservableCollection<VideoCompressFileModel>();
        /// <summary>
        /// MP4 output is the default; when this is turned off, the source file's own format is kept
        /// as the extension.
        /// </summary>
        private bool isOutMp4 = true;
        private ConvertMode allFileConvertMode = ConvertMode.ExtremeSpeed;

        public VideoCompressViewModel()
        {
            AddVideoFileCommand = new RelayCommand(AddVideoFile);
            AddFloderFileCommand = new RelayCommand(AddFloderFile);
            ItemSelectionChangedCommand = new RelayCommand<VideoCompressFileModel>(ItemSelectionChanged);
            DeleteSelectFileCommand = new RelayCommand<VideoCompressFileModel>(DeleteSelectFile);
            BatchDeleteFileCommand = new RelayCommand<object>(BatchDeleteFile);
            EditFileNameCommand = new RelayCommand<VideoCompressFileModel>(EditFileName);
            EditFinishCommand = new RelayCommand<VideoCompressFileModel>(EditFinish);
            ChangeCheckStateCommand = new RelayCommand(ChangeCheckState);
            ChangeTargetOutPathCommand = new RelayCommand(ChangeTargetOutPath);
            OpenTargetOutPathCommand = new RelayCommand<VideoCompressFileModel>(OpenTargetOutPath);
            StartVideoCompressCommand = new RelayCommand<VideoCompressFileModel>(StartVideoCompress);
            StopVideoCompressCommand = new RelayCommand<VideoCompressFileModel>(StopVideoCompress);
            PlayVideoCommand = new RelayCommand<VideoCompressFileModel>(PlayVideo);
            PlayOutVideoCommand = new RelayCommand<VideoCompressFileModel>(PlayOutVideo);
            AllStartVideoCompressCommand = new RelayCommand(AllStartVideoCompress);
            BatchCompressSettingsCommand = new RelayCommand(BatchCompressSettings);
            CompressSettingsCommand = new RelayCommand<VideoCompressFileModel>(CompressSettings);
            // Takes the output folder saved in ValueBase first, then follows later changes to it
            // through the OutputFolderChange event.
            TargetOutPath = ValueBase.OutputFolder;
            ValueBase.OutputFolderChange += ValueBase_OutputFolderChange;
            // NumberTrials is calculated and has no setter, so this handler is what makes the view
            // read it again after the use count changes.
            ValueBase.UseTheChange += ValueBase_UseTheChange;
        }

        private void ValueBase_UseTheChange()
        {
            RaisePropertyChanged(nameof(NumberTrials));
        }

        private void ValueBase_OutputFolderChange()
        {
            TargetOutPath = ValueBase.OutputFolder;
        }

        /// <summary>
        /// Because this is async void, files are added one by one and each row shows up at once,
        /// before its FFmpeg probe finishes. A caller can't await it, and an exception here (for
        /// example from FileInfo on a missing path) isn't returned to the caller.
        /// </summary>
        public async void AddFile(string[] paths)
        {
            foreach (var item in paths)
            {
                VideoCompressFileModel model = new VideoCompressFileModel()
                {
                    FilePath = item,
                    FileName = Path.GetFileName(item),
                    MediaType = Enums.MediaType.Video,
                    OutFileName = Path.GetFileNameWithoutExtension(item),
                    FileFormat = Path.GetExtension(item).TrimStart('.').ToUpper(),
                    Size = FileInfoHelp.ConvertFileSize(new FileInfo(item).Length),
                    IsChecked = true,
                };
                // The row is added before probing so the user sees it while metadata and the
                // thumbnail load.
                MediaFiles.Add(model);

                // If the probe returns null, the row stays without metadata or
                // CompressFileOutInfo, and its LoadFileState isn't set to LoadingSuccess.
                VideoInfo info = await FFmpegUtil.GetVideoInfo(item);
                if (info != null)
                {
                    // The row is looked up again by FileGuid because it may have been deleted
                    // during the await; in that case the probe result is thrown away.
                    var file = MediaFiles.FirstOrDefault(x => x.FileGuid == model.FileGuid);
                    if (file != null)
                    {
                        Func<CompressFileInfo> probed = () => new CompressFileInfo()
                        {
                            FrameRate = info.FrameRate,
                            SamplingRate = info.SamplingRate,
                            Resolution = info.Resolution,
                            Foramt = file.FileFormat,
                        };
                        var TempBit=await FFmpegUtil.GetVideoFirstFrame(item);
                        file.FirtFrameBitmap = TempBit;
                        file.Resolution = info.Resolution;
                        file.Duration = info.Duration;
                        file.BitRate = info.BitRate;
                        file.VideoBitRate = info.VideoBitRate;
                        file.VideoEncode = info.VideoEncode;
                        file.AudioEncode = info.AudioEncode;
                        // Input and output info start from the probed values, so an untouched row
                        // compresses with its own resolution, frame rate and sample rate.
                        file.CompressFileInputInfo = probed();
                        file.CompressFileOutInfo = probed();
                        file.LoadFileState=Enums.LoadFileState.LoadingSuccess;
                    }
                }
            }
            // Worked out once, after every path has been handled, so the select-all box matches
            // the new rows, which all start checked.
            IsAllChecked = MediaFiles.ToList().All(x => x.IsChecked == true);
        }

        private void AddVideoFile()
        {
            OpenFileDialog openFileDialog = new OpenFileDialog();
            openFileDialog.Multiselect = true;
            // Builds a pattern such as "*mp4;*avi" from formats {"mp4","avi"}, so files are
            // matched by how their names end.
            openFileDialog.Filter = $"所有支持的格式|*{string.Join(";*", FileFomatHelper.MediaFormats)}";
            if (openFileDialog.ShowDialog() == true)
            {
                AddFile(openFileDialog.FileNames);
            }
        }

        private void AddFloderFile()
        {
            SelectFolderDialog folderDialog = new SelectFolderDialog();
            if (folderDialog.ShowDialog())
            {
                // Searches only the top level of the chosen folder and compares extensions without
                // regard to case, so "CLIP.MP4" matches the format "mp4".
                var files = Directory.EnumerateFiles(folderDialog.Folder)
                     .Where(file => FileFomatHelper.MediaFormats.Any(format => file.EndsWith("." + format, StringComparison.OrdinalIgnoreCase)))
                     .ToArray();

                AddFile(files);
            }
        }

        private void ItemSelectionChanged(VideoCompressFileModel mediaFile)
        {
            if (mediaFile != null)
            {
                //更新数据
                mediaFile.IsChecked = !mediaFile.IsChecked;
                MediaFiles.FirstOrDefault(x => x == mediaFile).IsChecked = !mediaFile.IsChecked;

                // The select-all box follows the rows, and any open rename on this row is closed.
                IsAllChecked = this.mediaFiles.ToList().All(x => x.IsChecked == true);
                mediaFile.IsEditing = false;
            }
        }

        private void DeleteSelectFile(VideoCompressFileModel mediaFile)
        {
            if (mediaFile != null)
            {
                // Setting Stop before removal means that if this row is converting, the next
                // progress callback kills its FFmpeg process.
                mediaFile.ConvertState = Enums.ConvertState.Stop;
                MediaFiles.Remove(mediaFile);
                // An empty list leaves select-all unchecked instead of vacuously true.
                IsAllChecked = MediaFiles.Count > 0 && MediaFiles.ToList().All(x => x.IsChecked == true);

            }
        }

        private void BatchDeleteFile(object obj)
        {
            // The selection is copied with ToArray first, so the loop doesn't walk a list that
            // changes as rows leave MediaFiles.
            foreach (var item in (obj as System.Collections.IList).Cast<VideoCompressFileModel>().ToArray())
            {
                item.ConvertState = Enums.ConvertState.Stop;
                MediaFiles.Remove(item);
            }
            IsAllChecked = MediaFiles.Count > 0 && MediaFiles.ToList().All(x => x.IsChecked == true);

        }

        private void EditFileName(VideoCompressFileModel mediaFile)
        {
            if (mediaFile != null)
            {
                mediaFile.IsEditing = true;
            }
        }

        private void EditFinish(VideoCompressFileModel mediaFile)
        {
            if (mediaFile != null)
            {
                mediaFile.IsEditing = false;
            }
        }

        private void ChangeCheckState()
        {
            // Pushes the value of IsAllChecked, already updated by the checkbox binding, down to
            // every row.
            MediaFiles.ToList().ForEach(x => { x.IsChecked = this.IsAllChecked; });
        }

        private void ChangeTargetOutPath()
        {
            SelectFolderDialog Folder = new SelectFolderDialog();
            if (Folder.ShowDialog())
            {
                TargetOutPath = Folder.Folder;
                // Saves the choice in ValueBase so other screens and later sessions use the same
                // folder.
                ValueBase.SetOutputFolder(TargetOutPath);
            }
        }


        private void OpenTargetOutPath(VideoCompressFileModel? videoCompress)
        {
            if (videoCompress == null)
            {
                // With no row, the output folder itself is opened through the shell.
                Process.Start(TargetOutPath);
            }
            else
            {
                // With a row, its exported file is selected; before any export,
                // TransFileExportPath is null and the output folder is used instead.
                SelectItemsHelper.SelectFileObjects(new string[] { videoCompress.TransFileExportPath ?? TargetOutPath });
            }
        }

        /// <summary>
        /// Builds the FFmpeg arguments in a fixed order (inputs, watermark and time cap, bitrate,
        /// size, frame rate, sample rate, quality fallback, output) and awaits the run. It returns
        /// the output path, or null when the row is null, has no output info, or its source file
        /// no longer exists.
        /// </summary>
        async Task<string> VideoCompress(VideoCompressFileModel model)
        {
            if (model != null && model.CompressFileOutInfo != null && File.Exists(model.FilePath))
            {
                // -progress pipe:1 makes FFmpeg write progress records to standard output, and
                // -loglevel warning keeps the rest of the output short.
                string ffcommand = $"-hide_banner -loglevel warning -progress pipe:1 -i \"{model.FilePath}\"";
                var Extension = IsOutMp4 ? ".mp4" : "." + model.CompressFileOutInfo.Foramt.ToLower();
                // The returned name is used both as the FFmpeg output path and as the row's export
                // path, so both always point to the same file.
                string name = FileFomatHelper.DuplicateNameVerify(Path.Combine(TargetOutPath, model.OutFileName), Extension);

                TimeSpan totalDuration = model.Duration;
                double totalSeconds = totalDuration.TotalSeconds;
                //不是会员水印处理
                if (!AppManager.Current.Account.User.IsVip)
                {
                    // For non-VIP users the watermark image becomes a second input, and overlay
                    // puts it in the centre: with a 1920x1080 frame and a 200x100 image it lands
                    // at (860, 490).
                    ffcommand += $" -i {FFmpegUtil.GetFFmpegWaterPng()} -filter_complex \"[0:v][1:v]overlay=(W-w)/2:(H-h)/2\"";
                    //限制视频时长3分钟
                    if (totalSeconds > 180)
                    {
                        // Lowering totalSeconds as well means progress is measured against the 180
                        // seconds actually written, not the full length.
                        totalSeconds = 180;
                        ffcommand += $" -t {totalSeconds}";
                    }
                }
                // Normalises the probed text to a plain number, for example "2000 kb/s" to "2000k"
                // and then 2000. If parsing fails, no -b:v is added and the CRF fallback below
                // decides quality.
                string inputVideoBitRate = model.VideoBitRate?.ToUpper().Replace("KBPS", "k").Replace("KB/S", "k").Replace(" ", "").Trim();
                if (int.TryParse(inputVideoBitRate?.Replace("k", ""), out var videoResult))
                {
                    if (model.CompressFileOutInfo.IsByBitrate)
                    {
                        // Percentage mode scales the source video bitrate: 2000k with
                        // BitratePercentage 0.6 gives -b:v 1200k.
                        ffcommand += $" -b:v {(int)(videoResult * model.CompressFileOutInfo.BitratePercentage)}k";
                    }
                    else
                    {
                        string inputBitRate = model.BitRate?.ToUpper().Replace("KBPS", "k").Replace("KB/S", "k").Replace(" ", "").Trim();
                        // Target-size mode needs both bitrates to parse and ExpectedSize to be a
                        // positive number of megabytes; if any of these is missing, no -b:v is
                        // added.
                        if (!string.IsNullOrEmpty(inputBitRate) && int.TryParse(inputBitRate.Replace("k", ""), out var result)
                        && double.TryParse(model.CompressFileOutInfo.ExpectedSize, out var expectedSizeMB) && expectedSizeMB > 0)
                        {
                            int videoBitrate = videoResult;
                            int audioBitrate = result;
                            // 总比特率包括视频和音频
                            double totalBitrate = ((double)videoBitrate + audioBitrate) * 1000; // 转换为 bit/s
                                                                                                // 计算估计大小
                            long estimatedBytes = (long)(totalBitrate * model.Duration.TotalSeconds / 8); // 总字节大小
                            // The size estimate takes kbit/s times 1000 as bit/s, divided by 8 for
                            // bytes, and compares it with the target in MiB.
                            long targetBytes = (long)(expectedSizeMB * 1024 * 1024); // 目标大小字节

                            // 调整比特率，直到满足大小限制
                            while (estimatedBytes > targetBytes)
                            {
                                // The video bitrate drops 10k at a time and never below 10% of the
                                // source. Example: video 1000k, the second parsed bitrate 1128k,
                                // 60 s, target 10 MB (10,485,760 bytes). The start estimate is
                                // 15,960,000 bytes, and the loop stops at 270k, where
                                // 1398*1000*60/8 = 10,485,000 bytes.
                                if (videoBitrate > videoResult * 0.1) // 确保比特率最低限制，避免过度压缩
                                {
                                    videoBitrate -= 10; // 逐步减少比特率
                                    totalBitrate = ((double)videoBitrate + audioBitrate) * 1000; // 重新计算比特率
                                    estimatedBytes = (long)(totalBitrate * model.Duration.TotalSeconds / 8); // 重新计算文件大小
                                }
                                else
                                {
                                    break;
                                }
                            }
                            // If the floor is reached first, the floored bitrate is used, even
                            // though the file may still be bigger than the target.
                            ffcommand += $" -b:v {videoBitrate}k";
                        }
                    }
                }
                // The resolution text goes to -s as it is, so it must already be in FFmpeg's WxH
                // form.
                if (!string.IsNullOrEmpty(model.CompressFileOutInfo.Resolution))
                {
                    // 输出分辨率
                    ffcommand += $" -s {model.CompressFileOutInfo.Resolution}";
                }
                if (!string.IsNullOrEmpty(model.CompressFileOutInfo.FrameRate))
                {
                    // Removes the unit, so "30 fps" becomes -r 30.
                    ffcommand += $" -r {model.CompressFileOutInfo.FrameRate.ToUpper().Replace("FPS", "").Trim()}";
                }
                if (!string.IsNullOrEmpty(model.CompressFileOutInfo.SamplingRate))
                {
                    // Removes the unit, so "44100Hz" becomes -ar 44100.
                    ffcommand += $" -ar {model.CompressFileOutInfo.SamplingRate.ToUpper().Replace("HZ", "").Trim()}";
                }

                // A CRF is added only when no -b:v was set: 18 for clarity, 23 for normal or any
                // other mode, and 28 for extreme. A set bitrate always takes priority.
                ffcommand += SelectCompreeMode switch
                {
                    CompreeMode.ClarityFirst => $" {(ffcommand.Contains("-b:v") ? "" : "-crf 18")}",
                    CompreeMode.NormalCompress => $" {(ffcommand.Contains("-b:v") ? "" : "-crf 23")}",
                    CompreeMode.ExtremeCompress => $" {(ffcommand.Contains("-b:v") ? "" : "-crf 28")}",
                    _ => $" {(ffcommand.Contains("-b:v") ? "" : "-crf 23")}"//默认
                };
                // -y lets FFmpeg overwrite without asking; otherwise it would wait for input that
                // the piped process can't give.
                ffcommand += $" \"{name}\" -y";
                model.ConvertState = Enums.ConvertState.Converting;
                // Recorded before the run, so open-location and play-output use this path even
                // while the file is still being written.
                model.TransFileExportPath = name;
                // 调用 FFmpeg 执行命令
                await FFmpegUtil.ExecuteFFmpegCommand(
                    ffcommand,
                    name,
                    (timeSpan, process) => UpdateProgress(timeSpan, totalSeconds, model, process),
                    code => ExitProcess(code, model));
                // The path is returned whatever the outcome; callers check ConvertState and
                // whether the file exists before they treat it as a success.
                return name;
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Called for each progress update. A row marked Stop has its process killed and goes back
        /// to WaitingConvert with zero progress, and any error while killing is ignored. Otherwise
        /// progress is elapsed time over totalSeconds.
        /// </summary>
        private void UpdateProgress(TimeSpan timeSpan, double totalSeconds, VideoCompressFileModel mediaFile, Process process)
        {
            if (mediaFile.ConvertState == Enums.ConvertState.Stop)
            {
                try
                {
                    process.Kill();
                    mediaFile.Progress = 0;
                    mediaFile.ConvertState = Enums.ConvertState.WaitingConvert;
                }
                catch (Exception)
                {

                }
            }
            else
            {
                // Example: 90 s done out of 180 s gives 50%.
                double progressPercentage = (timeSpan.TotalSeconds / totalSeconds) * 100;
                Console.WriteLine($"处理进度：{progressPercentage:F2}%");
                mediaFile.Progress = progressPercentage;
                // Reaching 99% already marks the row completed, so the final exit code may set the
                // same state again.
                if (progressPercentage >= 99)
                {
                    ConvertSuccess(mediaFile);
                }
            }
        }
      
        /// <summary>
        /// Exit code 0 means success; any other code marks the row failed.
        /// </summary>
        private void ExitProcess(int exitCode, VideoCompressFileModel videoCompressFile)
        {
            if (exitCode == 0)
            {
                ConvertSuccess(videoCompressFile);
            }
            else
            {
                ConvertFail(videoCompressFile);
            }
        }

        /// <summary>
        /// Progress is reset to 0 on both success and failure, so the state alone shows the result.
        /// </summary>
        private void ConvertSuccess(VideoCompressFileModel mediaFile)
        {
            mediaFile.Progress = 0;
            mediaFile.ConvertState = Enums.ConvertState.ConvertCompleted; ;
        }

        private void ConvertFail(VideoCompressFileModel mediaFile)
        {
            mediaFile.Progress = 0;
            mediaFile.ConvertState = Enums.ConvertState.ConvertFail; ;
        }

        /// <summary>
        /// Skips a row that is already converting. A non-VIP user spends one of three trial runs
        /// here, before compression starts; once the count reaches 3, the upgrade dialog is shown
        /// instead.
        /// </summary>
        private async void StartVideoCompress(VideoCompressFileModel? model)
        {
            if (model.ConvertState == Enums.ConvertState.Converting)
            {
                return;
            }
            if (!AppManager.Current.Account.User.IsVip)
            {
                if (ValueBase.UseThe < 3)
                {
                    ValueBase.SetNumberUses();
                }
                else
                {
                    TrialLimitView trialLimitView = new TrialLimitView(LanguageHelper.GetValue("Message9"), () =>
                    {
                        PayHelp.Instance.OpenBuyVipPage("压缩-开通vip");
                    });
                    trialLimitView.ShowDialog();
                    return;
                }
            }
            // The tip shows only when the output file exists and the row finished as completed,
            // not when it was stopped or failed.
            string outPath = await VideoCompress(model);
            if (!string.IsNullOrEmpty(outPath) && File.Exists(outPath) && model.ConvertState == Enums.ConvertState.ConvertCompleted)
            {
                FinishTip(outPath);
            }
        }

        private async void AllStartVideoCompress()
        {
            // The batch is refused while any row is converting, so the same row can't get two
            // FFmpeg processes at once.
            if (MediaFiles.ToList().FirstOrDefault(x => x.ConvertState == Enums.ConvertState.Converting) != null)
            {
                ToastHelper.ShowMessage(LanguageHelper.GetValue("CompressingPleaseWait"));
                return;
            }
            List<Task> tasks = new List<Task>();
            foreach (var item in MediaFiles)
            {
                // The trial check runs for every listed row before IsChecked is tested. When the
                // limit is hit, the dialog is shown and the loop ends, so rows after that point
                // aren't started.
                if (!AppManager.Current.Account.User.IsVip)
                {
                    if (ValueBase.UseThe < 3)
                    {
                        ValueBase.SetNumberUses();
                    }
                    else
                    {
                        TrialLimitView trialLimitView = new TrialLimitView(LanguageHelper.GetValue("Message9"), () =>
                        {
                            PayHelp.Instance.OpenBuyVipPage("视频压缩-开通vip");
                        });
                        trialLimitView.ShowDialog();
                        break;
                    }
                }
                if (item.IsChecked == true)
                {
                    // Tasks are started without awaiting each one, so all checked rows are
                    // compressed at the same time.
                    Task task = VideoCompress(item);
                    tasks.Add(task);
                }
            }
            await Task.WhenAll(tasks);
            // The summary shows once every checked row has ended as completed or failed.
            if (tasks.Count > 0 && MediaFiles.ToList().Where(x => x.IsChecked == true).All(x => x.ConvertState == Enums.ConvertState.ConvertCompleted || x.ConvertState == Enums.ConvertState.ConvertFail))
            {
                FinishTip(TargetOutPath);
            }
        }

        /// <summary>
        /// VIP users get a success dialog with a result message; others get the trial dialog. Both
        /// offer to open outPath and show any launch error in a message box.
        /// </summary>
        private void FinishTip(string outPath)
        {
            if (AppManager.Current.Account.User.IsVip)
            {
                // Only checked rows are counted, and stopped or waiting rows are neither successes
                // nor failures.
                var successCount = MediaFiles.Where(x => x.IsChecked == true && x.ConvertState == Enums.ConvertState.ConvertCompleted).Count();
                var failCount = MediaFiles.Where(x => x.IsChecked == true && x.ConvertState == Enums.ConvertState.ConvertFail).Count();
                string message;
                // Example: 3 checked rows, 2 completed and 1 failed, gives the message with count
                // 1; all 3 completed gives the plain success text.
                if (successCount == MediaFiles.Where(x => x.IsChecked == true).Count())
                {
                    message = $"{LanguageHelper.GetValue("CompressionSuccessfully")}";
                }
                else
                {
                    message = $"{failCount}{LanguageHelper.GetValue("FailedFileCompression")}";
                }
                SuccessTipView error = new SuccessTipView(LanguageHelper.GetValue("CompressionComplete"), message, () =>
                {
                    try
                    {
                        Process.Start(outPath);
                    }
                    catch (Exception ex)
                    {
                        HandyControl.Controls.MessageBox.Show(ex.Message, "打开文件");
                    }
                });
                error.ShowDialog();
            }
            else
            {
                TrialTipsView error = new TrialTipsView(LanguageHelper.GetValue("Message11"), "视频压缩试用提示-开通vip", () =>
                {
                    try
                    {
                        Process.Start(outPath);
                    }
                    catch (Exception ex)
                    {
                        HandyControl.Controls.MessageBox.Show(ex.Message, "打开文件");
                    }
                });
                error.ShowDialog();
            }
        }

        /// <summary>
        /// This only marks the row. The running process is killed by UpdateProgress when the next
        /// progress update arrives.
        /// </summary>
        private void StopVideoCompress(VideoCompressFileModel? model)
        {
            if (model != null)
            {
                model.ConvertState = Enums.ConvertState.Stop;
            }
        }

        /// <summary>
        /// Opens the source file with the system's default player and shows any launch error in a
        /// message box.
        /// </summary>
        private void PlayVideo(VideoCompressFileModel? model)
        {
            if (File.Exists(model?.FilePath))
            {
                try
                {
                    Process.Start(model.FilePath);
                }
                catch (Exception ex)
                {
                    HandyControl.Controls.MessageBox.Show(ex.Message);
                }
            }
        }

        private void PlayOutVideo(VideoCompressFileModel model)
        {
            if (File.Exists(model.TransFileExportPath))
            {
                try
                {
                    Process.Start(model.TransFileExportPath);
                }
                catch (Exception ex)
                {
                    HandyControl.Controls.MessageBox.Show(ex.Message);
                }
            }

        }

        /// <summary>
        /// Batch settings need at least one row and a VIP account. The dialog is seeded from the
        /// first row, and on OK its choices are applied to every row.
        /// </summary>
        private void BatchCompressSettings()
        {
            if (MediaFiles.Count > 0)
            {
                if (AppManager.Current.Account.User.IsVip)
                {
                    VideoCompressSettingView compressSettingView = new VideoCompressSettingView();
                    var viewmodel = (compressSettingView.DataContext as VideoCompressSettingViewModel)!;
                    viewmodel.IsBatchSetting = true;
                    // The first row is the one the dialog edits, so its bitrate share and target
                    // size are what get copied to the other rows.
                    viewmodel.VideoCompressFile = MediaFiles.FirstOrDefault();
                    if (compressSettingView.ShowDialog() == true)
                    {
                        foreach (var item in MediaFiles)
                        {
                            UpdateMediaFileWithSettings(item, viewmodel);
                        }
                    }
                }
                else
                {
                    TrialLimitView trialLimitView = new TrialLimitView(LanguageHelper.GetValue("vipFunctionDescription2"), () =>
                    {
                        PayHelp.Instance.OpenBuyVipPage("视频批量压缩设置-开通vip");
                    });
                    trialLimitView.ShowDialog();
                }
            }
        }

        /// <summary>
        /// Single-row settings have no VIP check and edit the given row through the dialog.
        /// </summary>
        private void CompressSettings(VideoCompressFileModel mediaFile)
        {
            VideoCompressSettingView compressSettingView = new VideoCompressSettingView();
            var viewmodel = (compressSettingView.DataContext as VideoCompressSettingViewModel)!;
            viewmodel.VideoCompressFile = mediaFile;
            if (compressSettingView.ShowDialog() == true)
            {
                UpdateMediaFileWithSettings(mediaFile, viewmodel);
            }
        }

        /// <summary>
        /// Copies the dialog's choices into a row's output info. An enum value of 0 keeps that
        /// row's own input value; any other value uses the enum's description text as the FFmpeg
        /// option.
        /// </summary>
        private void UpdateMediaFileWithSettings(VideoCompressFileModel mediaFile, VideoCompressSettingViewModel viewmodel)
        {
            mediaFile.CompressFileOutInfo.Resolution = (int)viewmodel.SelectResolution == 0 ? mediaFile.CompressFileInputInfo.Resolution : EnumHelp.GetEnumDescription(viewmodel.SelectResolution);
            mediaFile.CompressFileOutInfo.FrameRate = (int)viewmodel.SelectRate == 0 ? mediaFile.CompressFileInputInfo.FrameRate : EnumHelp.GetEnumDescription(viewmodel.SelectRate);
            mediaFile.CompressFileOutInfo.SamplingRate = (int)viewmodel.SelectSamplingRate == 0 ? mediaFile.CompressFileInputInfo.SamplingRate : EnumHelp.GetEnumDescription(viewmodel.SelectSamplingRate);
            // Rounded to two places, so 0.666 becomes 0.67 before it scales the bitrate.
            mediaFile.CompressFileOutInfo.BitratePercentage = Math.Round(viewmodel.VideoCompressFile.CompressFileOutInfo.BitratePercentage,2);
            mediaFile.CompressFileOutInfo.IsByBitrate = viewmodel.IsBitrate;
            mediaFile.CompressFileOutInfo.ExpectedSize = viewmodel.VideoCompressFile.CompressFileOutInfo.ExpectedSize;
        }
    }
}
