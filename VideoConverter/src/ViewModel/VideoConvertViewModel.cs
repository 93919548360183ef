/*
 * Keeps the list of media files and runs their batch conversion with FFmpeg. Adding files puts a
 * row in the list at once, then probes each file with FFmpegUtil to fill in duration, bitrate,
 * resolution and a first-frame image. Format, clip and speed-mode choices are stored on each
 * MediaFileModel. Conversion turns the model into an FFmpeg argument string, runs it, and updates
 * ConvertState and Progress from the progress and exit callbacks. ConvertState is also the shared
 * stop signal: setting it to Stop makes the next progress callback kill the process. Non-VIP users
 * are limited by the trial counter in ValueBase, and FinishTip shows the result and resets every
 * row afterwards.
 */
using MelreTix;
using Torlavex.AppBase;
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
using Path = System.IO.Path;

namespace VideoConverter.ViewModel
{
    /// <summary>
    /// Every command is wired to a private handler in the constructor. Per-row commands receive the
    /// row's MediaFileModel as their parameter, and each handler treats a null parameter in its own
    /// way.
    /// </summary>
    public class VideoConvertViewModel : ViewModelBase
    {
        /// <summary>
        /// Rows shown in the list. Running conversions read and write ConvertState on these same
        /// objects, so removing or editing a row affects any FFmpeg run still working on it.
        /// </summary>
        private ObservableCollection<MediaFileModel> mediaFiles = new ObservableCollection<MediaFileModel>();
        private bool isAllChecked;
        /// <summary>
        /// Batch output format shown in the UI. New files get their own "mp4" item in AddFile, so
        /// changing this initializer alone does not change what new files convert to.
        /// </summary>
        private MediaFormatItem outMediaFormat = new MediaFormatItem()
        {
            Foramt = "MP4"
        };
        /// <summary>
        /// Mirrors ValueBase.OutputFolder. The constructor and the OutputFolderChange handler copy
        /// the value in, and ChangeTargetOutPath writes it back. Every output path and the "open
        /// folder" action are built from it.
        /// </summary>
        private string targetOutPath;
        /// <summary>
        /// The file whose per-file mode popup was opened last. SelectChangeMode applies the chosen
        /// mode to this file whenever the batch popup is not showing.
        /// </summary>
        private MediaFileModel currentEditMediaFile;
        /// <summary>
        /// Selects the target of SelectChangeMode: true means the chosen mode goes to every file,
        /// false means only CurrentEditMediaFile.
        /// </summary>
        private bool isShowEditModePopup;
        private ConvertMode allFileConvertMode = ConvertMode.ExtremeSpeed;

        /// <summary>
        /// 媒体文件列表
        /// </summary>
        public ObservableCollection<MediaFileModel> MediaFiles
        {
            get { return mediaFiles; }
            set
            {
                Set(nameof(MediaFiles), ref mediaFiles, value);
            }
        }

        /// <summary>
        /// 是否全选
        /// </summary>
        public bool IsAllChecked
        {
            get { return isAllChecked; }
            set
            {
                Set(nameof(IsAllChecked), ref isAllChecked, value);
            }
        }

        /// <summary>
        /// 输出媒体格式
        /// </summary>
        public MediaFormatItem OutMediaFormat
        {
            get { return outMediaFormat; }
            set
            {
                Set(nameof(OutMediaFormat), ref outMediaFormat, value);
            }
        }

        /// <summary>
        /// 目标输出路径
        /// </summary>
        public string TargetOutPath
        {
            get { return targetOutPath; }
            set
            {
                Set(nameof(TargetOutPath), ref targetOutPath, value);
            }
        }

        /// <summary>
        /// 当前编辑媒体文件
        /// </summary>
        public MediaFileModel CurrentEditMediaFile
        {
            get { return currentEditMediaFile; }
            set
            {
                Set(nameof(CurrentEditMediaFile), ref currentEditMediaFile, value);
            }
        }

        /// <summary>
        /// 是否显示编辑模式弹窗
        /// </summary>
        public bool IsShowEditModePopup
        {
            get { return isShowEditModePopup; }
            set
            {
                Set(nameof(IsShowEditModePopup), ref isShowEditModePopup, value);
            }
        }

        /// <summary>
        /// 全部文件转换模式
        /// </summary>
        public ConvertMode AllFileConvertMode
        {
            get { return allFileConvertMode; }
            set
            {
                Set(nameof(AllFileConvertMode), ref allFileConvertMode, value);
            }
        }

        /// <summary>
        /// Trials left for a free user. For example, UseThe = 1 gives 2. The start methods allow a
        /// conversion only while UseThe &lt; 3, so this value reaches 0 at the same point.
        /// </summary>
        public int NumberTrials => 3 - ValueBase.UseThe;

        public RelayCommand AddVideoFileCommand { get; set; }

        public RelayCommand AddFloderFileCommand { get; set; }

        public RelayCommand<MediaFileModel> ItemSelectionChangedCommand { get; set; }

        public RelayCommand<MediaFileModel> DeleteSelectFileCommand { get; set; }

        public RelayCommand<MediaFileModel> EditFileNameCommand { get; set; }

        public RelayCommand<MediaFileModel> EditFinishCommand { get; set; }

        public RelayCommand<object> BatchDeleteFileCommand { get; set; }

        public RelayCommand<MediaFileModel> FormatSettingCommand { get; set; }

        public RelayCommand<MediaFileModel> ClipSettingCommand { get; set; }

        public RelayCommand ChangeCheckStateCommand { get; set; }

        public RelayCommand SetAllOutFormatCommand { get; set; }

        public RelayCommand ChangeTargetOutPathCommand { get; set; }

        public RelayCommand<MediaFileModel> OpenTargetOutPathCommand { get; set; }

        public RelayCommand<MediaFileModel> StartVideoConvertCommand { get; set; }

        public RelayCommand<MediaFileModel> StopVideoConvertCommand { get; set; }

        public RelayCommand<MediaFileModel> PlayVideoCommand { get; set; }

        public RelayCommand<MediaFileModel> PlayOutVideoCommand { get; set; }

        public RelayCommand AllStartVideoConvertCommand { get; set; }

        public RelayCommand<MediaFileModel> ShowModePopupCommand { get; set; }

        public RelayCommand EditAllModePopupCommand { get; set; }

        public RelayCommand<string> SelectChangeModeCommand { get; set; }

        public VideoConvertViewModel()
        {
            AddVideoFileCommand = new RelayCommand(AddVideoFile);
            AddFloderFileCommand = new RelayCommand(AddFloderFile);
            ItemSelectionChangedCommand = new RelayCommand<MediaFileModel>(ItemSelectionChanged);
            DeleteSelectFileCommand = new RelayCommand<MediaFileModel>(DeleteSelectFile);
            BatchDeleteFileCommand = new RelayCommand<object>(BatchDeleteFile);
            EditFileNameCommand = new RelayCommand<MediaFileModel>(EditFileName);
            EditFinishCommand = new RelayCommand<MediaFileModel>(EditFinish);
            FormatSettingCommand = new RelayCommand<MediaFileModel>(FormatSetting);
            ClipSettingCommand = new RelayCommand<MediaFileModel>(ClipSetting);
            ChangeCheckStateCommand = new RelayCommand(ChangeCheckState);
            SetAllOutFormatCommand = new RelayCommand(SetAllOutFormat);
            ChangeTargetOutPathCommand = new RelayCommand(ChangeTargetOutPath);
            OpenTargetOutPathCommand = new RelayCommand<MediaFileModel>(OpenTargetOutPath);
            StartVideoConvertCommand = new RelayCommand<MediaFileModel>(StartVideoConvert);
            StopVideoConvertCommand = new RelayCommand<MediaFileModel>(StopVideoConvert);
            PlayVideoCommand = new RelayCommand<MediaFileModel>(PlayVideo);
            PlayOutVideoCommand = new RelayCommand<MediaFileModel>(PlayOutVideo);
            AllStartVideoConvertCommand = new RelayCommand(AllStartVideoConvert);
            ShowModePopupCommand = new RelayCommand<MediaFileModel>(ShowModePopup);
            SelectChangeModeCommand = new RelayCommand<string>(SelectChangeMode);
            EditAllModePopupCommand = new RelayCommand(EditAllModePopup);
            // The output folder is seeded before subscribing to its change event, so the first
            // value comes from ValueBase even if that event never fires.
            TargetOutPath = ValueBase.OutputFolder;
            // These are static events. The handlers only raise property notifications or copy a
            // value, so bindings refresh after a language switch, a folder change or a trial count
            // change made elsewhere.
            LanguageHelper.LanguageEvent += LanguageHelper_LanguageEvent;
            ValueBase.OutputFolderChange += ValueBase_OutputFolderChange;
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

        private void LanguageHelper_LanguageEvent()
        {
            // AllFileConvertMode itself is unchanged; raising it makes bindings re-read it so the
            // shown mode text follows the new language.
            RaisePropertyChanged(nameof(AllFileConvertMode));
        }

        /// <summary>
        /// Adds each path as a row and probes it. Because each probe is awaited inside the loop,
        /// files are probed one after another, and the method returns to its caller at the first
        /// await.
        /// </summary>
        public async void AddFile(string[] paths)
        {
            foreach (string filePath in paths)
            {
                // For "C:\v\clip.mov", FileName is "clip.mov", OutFileName is "clip" and
                // FileFormat is "MOV". Every new file starts with an mp4 output item and checked.
                var model = new MediaFileModel
                {
                    FilePath = filePath,
                    FileName = Path.GetFileName(filePath),
                    MediaType = MediaType.Video,
                    OutFileName = Path.GetFileNameWithoutExtension(filePath),
                    FileFormat = Path.GetExtension(filePath).TrimStart('.').ToUpper(),
                    Size = FileInfoHelp.ConvertFileSize(new FileInfo(filePath).Length),
                    MediaFormatItem = new MediaFormatItem { Foramt = "mp4" },
                    IsChecked = true
                };
                // The row is added before the FFmpeg probe, so it shows right away and keeps its
                // default load state until probing finishes.
                MediaFiles.Add(model);
                // A null result leaves the row unprobed: no frame, duration or bitrate, and
                // LoadFileState keeps its default.
                var videoInfo = await FFmpegUtil.GetVideoInfo(filePath);
                if (videoInfo != null)
                {
                    // The row is looked up again by FileGuid because the user may have deleted it
                    // while the probe was awaited. In that case the results are dropped.
                    var file = MediaFiles.FirstOrDefault(x => x.FileGuid == model.FileGuid);
                    if (file != null)
                    {
                        var bitmapImage = await FFmpegUtil.GetVideoFirstFrame(filePath);
                        file.FirtFrameBitmap = bitmapImage;
                        file.Resolution = videoInfo.Resolution;
                        file.Duration = videoInfo.Duration;
                        file.BitRate = videoInfo.BitRate;
                        file.MediaFormatItem.BitRate = videoInfo.BitRate;
                        file.VideoBitRate = videoInfo.VideoBitRate;
                        // The source resolution is stored in SoundQuality. The argument builders
                        // later use this field as the "-s" size and split it into target width and
                        // height.
                        file.MediaFormatItem.SoundQuality = videoInfo.Resolution;
                        file.LoadFileState = LoadFileState.LoadingSuccess;
                    }
                }
            }
            // Computed once after all files are added. It is true only if every row, old ones
            // included, is checked.
            IsAllChecked = MediaFiles.ToList().All(x => x.IsChecked);
        }

        private void AddVideoFile()
        {
            // The filter holds one entry listing every supported format, joined with ";*". For
            // example, formats mp4 and avi give the pattern list "*mp4;*avi".
            var fileOpenDialog = new Microsoft.Win32.OpenFileDialog
            {
                Multiselect = true,
                Filter =
                    $"所有支持的格式|*{string.Join(";*", FileFomatHelper.MediaFormats)}"
            };
            if (fileOpenDialog.ShowDialog() == true)
            {
                AddFile(fileOpenDialog.FileNames);
            }
        }

        private void AddFloderFile()
        {
            var dialog = new SelectFolderDialog();
            if (dialog.ShowDialog())
            {
                // Directory.EnumerateFiles without a search option reads only the top level of the
                // folder. Extensions are matched case-insensitively with a leading dot, so "A.MP4"
                // matches format "mp4".
                var files = Directory.EnumerateFiles(dialog.Folder)
                    .Where(file => FileFomatHelper.MediaFormats.Any(format =>
                        file.EndsWith("." + format, StringComparison.OrdinalIgnoreCase)))
                    .ToArray();
                AddFile(files);
            }
        }

        private void ItemSelectionChanged(MediaFileModel mediaFile)
        {
            if (mediaFile != null)
            {
                mediaFile.IsChecked = !mediaFile.IsChecked;
                //更新母文件状态
                MediaFiles.FirstOrDefault(x => x == mediaFile).IsChecked = !mediaFile.IsChecked;
                IsAllChecked = MediaFiles.ToList().All(x => x.IsChecked);
                mediaFile.IsEditing = false;
            }
        }

        private void DeleteSelectFile(MediaFileModel mediaFile)
        {
            try
            {
                if (mediaFile != null)
                {
                    // Setting Stop before removing the row means that, if this file is converting,
                    // the next progress callback in UpdateProgress kills its FFmpeg process.
                    mediaFile.ConvertState = ConvertState.Stop;
                    MediaFiles.Remove(mediaFile);
                    // The Count guard is needed because All on an empty list returns true, which
                    // would show "select all" as checked with nothing listed.
                    IsAllChecked = MediaFiles.Count > 0 && MediaFiles.ToList().All(x => x.IsChecked);
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
            }
        }
        private void BatchDeleteFile(object obj)
        {
            // The selection is copied to an array first, because removing rows from MediaFiles can
            // change the selected-items list being enumerated.
            var files = (obj as System.Collections.IList).Cast<MediaFileModel>().ToArray();
            foreach (var item in files)
            {
                // Each removed row is marked Stop, so a conversion still running for it is killed
                // on its next progress report.
                item.ConvertState = ConvertState.Stop;
                MediaFiles.Remove(item);
            }
            IsAllChecked = MediaFiles.Count > 0 && MediaFiles.ToList().All(x => x.IsChecked);
        }

        /// <summary>
        /// 编辑文件名
        /// </summary>
        private void EditFileName(MediaFileModel mediaFile)
        {
            if (mediaFile != null)
            {
                mediaFile.IsEditing = true;
            }
        }

        /// <summary>
        /// 编辑完成
        /// </summary>
        /// <param name="mediaFile"></param>
        private void EditFinish(MediaFileModel mediaFile)
        {
            if (mediaFile != null)
            {
                mediaFile.IsEditing = false;
            }
        }

        /// <summary>
        /// 设置媒体文件格式
        /// </summary>
        /// <param name="model"></param>
        /// <param name="outFormat"></param>
        private void SetMediaFormatItem(MediaFileModel model, MediaFormatItem outFormat)
        {
            // Fills BitRate and SoundQuality on the chosen format, then attaches the format to the
            // file. A null format leaves the file unchanged.
            if (outFormat != null)
            {
                if (outFormat.MediaType == MediaType.Audio)
                {
                    // With original quality, an audio target copies the source's overall BitRate,
                    // and its resolution into SoundQuality.
                    if (outFormat.IsOriginalQuality)
                    {
                        outFormat.BitRate = model.BitRate;
                        outFormat.SoundQuality = model.Resolution;
                    }
                    else
                    {
                        // Without original quality, the chosen quality string doubles as the
                        // bitrate. For example, SoundQuality "128" makes BitRate "128", which
                        // VideoTransSettingArgument can parse.
                        outFormat.BitRate = outFormat.SoundQuality;
                    }
                }
                else
                {
                    if (outFormat.IsOriginalQuality)
                    {
                        // A video target with original quality takes the source's VideoBitRate
                        // rather than its overall BitRate.
                        outFormat.BitRate = model.VideoBitRate;
                        outFormat.SoundQuality = model.Resolution;
                    }
                    else
                    {
                        outFormat.BitRate = outFormat.SoundQuality;
                    }
                }

                // The same MediaFormatItem instance is attached, not a copy. Later changes to it,
                // including the fallback below, show on every file holding it; SetAllOutFormat
                // hands each file its own.
                model.MediaFormatItem = outFormat;
                // If the format is in neither the audio list nor the media list (compared
                // lower-case), the file keeps its source format, for example "MOV". VideoConvert
                // lower-cases it again for the extension.
                if (!FileFomatHelper.AudioFormats.Contains(outFormat.Foramt.ToLower()) &&
                    !FileFomatHelper.MediaFormats.Contains(outFormat.Foramt.ToLower()))
                {
                    model.MediaFormatItem.Foramt = model.FileFormat;
                }
            }
        }

        /// <summary>
        /// 格式设置
        /// </summary>
        /// <param name="model"></param>
        private void FormatSetting(MediaFileModel model)
        {
            // The picker returns null on cancel, and the file's format is then left as it was.
            var outFormat = OutFormatHelp.SetOutFormat(MediaType.Video);
            if (outFormat != null)
            {
                SetMediaFormatItem(model, outFormat);
            }
        }

        /// <summary>
        /// 剪辑设置
        /// </summary>
        /// <param name="mediaFile"></param>
        private void ClipSetting(MediaFileModel mediaFile)
        {
            // File.Exists is false for a null path, so this guard covers both a null row and a
            // missing source file.
            if (File.Exists(mediaFile?.FilePath))
            {
                var dialog = new VideoClipView
                {
                    Owner = Application.Current.MainWindow
                };
                // The clip view reads its file from CurrentMediaFile, so it must be set before
                // ShowDialog.
                var vm = dialog.DataContext as VideoClipViewModel;
                vm.CurrentMediaFile = mediaFile;
                // Only an OK result replaces ClipInfo. Cancel keeps any earlier clip settings.
                if (dialog.ShowDialog().Value)
                {
                    // Times are parsed from the dialog's formatted strings. Resolution rounds the
                    // crop rectangle, so 1279.6 by 720.2 becomes "1280*720", with '*' as the
                    // separator.
                    mediaFile.ClipInfo = new VideoClipInfo
                    {
                        Speed = vm.SelectSpeed,
                        StartTime = TimeConvert.ConvertFormattedTimeToTimeSpan(vm.StartTime),
                        EndTime = TimeConvert.ConvertFormattedTimeToTimeSpan(vm.EndTime),
                        Resolution = $"{Math.Round(vm.RealRect.Width, 0)}*{Math.Round(vm.RealRect.Height, 0)}",
                        ClipRect = vm.RealRect,
                        IsFlippedHorizontally = vm.IsFlippedHorizontally,
                        IsFlippedVertically = vm.IsFlippedVertically,
                        Volume = vm.Volume
                    };
                }
            }
        }

        /// <summary>
        /// 设置全部文件输出格式
        /// </summary>
        private void SetAllOutFormat()
        {
            // With an empty list no picker is shown and OutMediaFormat stays as it was.
            if (MediaFiles.Count > 0)
            {
                var outFormat = OutFormatHelp.SetOutFormat(MediaType.Video);
                if (outFormat != null)
                {
                    foreach (var mediaFile in MediaFiles)
                    {
                        // Every file receives its own copy of outFormat, so with original quality
                        // each keeps its own BitRate and SoundQuality.
                        SetMediaFormatItem(mediaFile, new MediaFormatItem { Foramt = outFormat.Foramt, ForamtIcon = outFormat.ForamtIcon, FormatDetailInfos = outFormat.FormatDetailInfos, SoundQuality = outFormat.SoundQuality, IsOriginalQuality = outFormat.IsOriginalQuality });
                    }

                    OutMediaFormat = outFormat;
                }
            }
        }

        /// <summary>
        /// 修改所有文件选择状态
        /// </summary>
        private void ChangeCheckState()
        {
            // Copies the current IsAllChecked onto every row. It runs after the checkbox binding
            // has written IsAllChecked.
            MediaFiles.ToList().ForEach(x => x.IsChecked = IsAllChecked);
        }

        /// <summary>
        /// 更改目标输出路径
        /// </summary>
        private void ChangeTargetOutPath()
        {
            var dialog = new SelectFolderDialog();
            if (dialog.ShowDialog())
            {
                TargetOutPath = dialog.Folder;
                // Persists the folder so it survives restarts and so other listeners of ValueBase
                // see it.
                ValueBase.SetOutputFolder(TargetOutPath);
            }
        }

        /// <summary>
        /// /打开目标输出路径
        /// </summary>
        /// <param name="mediaFile"></param>
        private void OpenTargetOutPath(MediaFileModel mediaFile)
        {
            if(mediaFile == null)
            {
                // With no row, the output folder itself is opened through the shell.
                Process.Start(TargetOutPath);
                return;
            }
            // Selects the converted file in Explorer. A row that was never converted has no export
            // path, so the output folder is used instead.
            SelectItemsHelper.SelectFileObjects(new string[]
            {
            mediaFile.TransFileExportPath ?? TargetOutPath
            });
        }

        /// <summary>
        /// 视频转换
        /// </summary>
        /// <param name="model"></param>
        /// <returns></returns>
        private async Task VideoConvert(MediaFileModel model)
        {
            // A null model or a missing source returns at once. The task completes with
            // ConvertState unchanged, so no success or failure is recorded.
            if (model != null && File.Exists(model.FilePath))
            {
                // The base path is the output folder plus OutFileName, with the lower-cased format
                // as extension. For example, "D:\out", "clip" and "MP4" give "D:\out\clip" with
                // ".mp4". DuplicateNameVerify returns the path actually used.
                var outPath = FileFomatHelper.DuplicateNameVerify(Path.Combine(TargetOutPath, model.OutFileName), "." + model.MediaFormatItem.Foramt.ToLower());
                // Progress is measured against the full source duration, even when a clip range or
                // speed change makes the output shorter or longer.
                var totalSeconds = model.Duration.TotalSeconds;
                // The argument string comes from Video2TransHelp through the wrapper below. The
                // other two builders in this class are not used here.
                var arguments = Video2TransFormatterClipRectArgument(model, outPath);
                // The state and export path are set before FFmpeg starts. StopVideoConvert,
                // PlayOutVideo and ExitProcess rely on them while and after it runs.
                model.ConvertState = ConvertState.Converting;
                model.TransFileExportPath = outPath;
                // The first callback gets the elapsed output time and the FFmpeg Process on each
                // progress report. The second gets the exit code when the process ends.
                await FFmpegUtil.ExecuteFFmpegCommand(arguments, outPath, (timeSpan, process) =>
                {
                    UpdateProgress(timeSpan, totalSeconds, model, process);
                }, (code) =>
                {
                    ExitProcess(code, model);
                });
            }
        }

        /// <summary>
        /// 视频转换设置参数
        /// </summary>
        /// <param name="model"></param>
        /// <param name="outPath"></param>
        /// <returns></returns>
        private string VideoTransSettingArgument(MediaFileModel model, string outPath)
        {
            //-b:v 800k设置视频比特率  码率越高，视频越清晰，但体积大
            //-b:a 128k音频采样大小  码率越高，声音越清晰，但体积大
            //-r：帧率 视频文件播放流畅，提高帧率（帧速率）可以消除抖动，让视频更加流畅；降低帧率（帧速率）的效果则相反。
            //-vf crop:300:200:0:0从原始视频画面的左上角（0,0）截取300*200的区域
            //-preset:指定输出的视频质量，会影响文件的生成速度，有以下几个可用的值 ultrafast, superfast, veryfast, faster, fast, medium, slow, slower, veryslow。
            var argument = $"-hide_banner -loglevel warning -progress pipe:1 -i \"{model.FilePath}\"";
            //转换时间
            var totalSeconds = model.Duration.TotalSeconds;
            // Free users get a centred watermark on video and a 180-second cap on every output.
            if (!AppManager.Current.Account.User.IsVip)
            {
                //处理水印
                if (model.MediaFormatItem.MediaType != MediaType.Audio)//音频去掉水印
                {
                    // The watermark image is a second input. overlay=(W-w)/2:(H-h)/2 centres it,
                    // so a 200x100 image on 1920x1080 video lands at x=860, y=490.
                    argument += $" -i {FFmpegUtil.GetFFmpegWaterPng()} -filter_complex \"[0:v][1:v]overlay=(W-w)/2:(H-h)/2\"";
                    //免费用户视频最大3分钟
                    if (totalSeconds > 180)
                    {
                        totalSeconds = 180;
                        // For example, a 300-second source gets "-t 180", and FFmpeg stops writing
                        // output after 180 seconds.
                        argument += $" -t {totalSeconds}";
                    }
                }
                else
                {
                    if (totalSeconds > 180)
                    {
                        totalSeconds = 180;
                        argument += $" -t {totalSeconds}";
                    }
                }
            }
            if (model.MediaFormatItem.MediaType == MediaType.Audio)
            {
                // The encoder is looked up by the lower-cased format. An empty entry adds no codec
                // option and leaves FFmpeg's default for the container.
                var encode = FileFomatHelper.AudioEncodes[model.MediaFormatItem.Foramt.ToLower()];
                if (!string.IsNullOrEmpty(encode))
                {
                    // -vn drops the video stream, so the output holds audio only.
                    argument += " -vn " + encode;
                }
                // The bitrate text is upper-cased and unit words and spaces are stripped. "-b:a"
                // is added only when the result parses as a whole integer, for example "320" gives
                // "-b:a 320k".
                var bitRate = model.MediaFormatItem.BitRate?.ToUpper().Replace("KBPS", "k").Replace("KB/S", "k").Replace(" ", "").Trim();
                if (int.TryParse(bitRate, out int bit))
                {
                    argument += $" -b:a {bit}k";
                }
            }
            else
            {
                if (!string.IsNullOrEmpty(model.MediaFormatItem.SoundQuality))
                {
                    // For video targets, SoundQuality holds a frame size such as "1280x720" and is
                    // passed to -s as it is.
                    argument += " -s " + model.MediaFormatItem.SoundQuality;
                }
            }
            // Light maps to preset faster and ExtremeSpeed to medium. Any other mode adds no
            // preset, so FFmpeg's default applies.
            switch (model.ConvertMode)
            {
                case ConvertMode.Light://均衡模式
                    argument += " -preset faster";
                    break;
                case ConvertMode.ExtremeSpeed://极致速度
                    argument += " -preset medium";
                    break;
                default:
                    break;
            }
            // The output path must come after all options. -y overwrites an existing file without
            // prompting.
            argument += $" \"{outPath}\" -y";
            return argument;
        }

        private string Video2TransFormatterClipRectArgument(MediaFileModel model, string outPath)
        {
            // Helper-built options plus the quoted output path and -y. This is the argument string
            // VideoConvert runs.
            var argument = Video2TransHelp.VideoTransToArgumentString(model, outPath) + $" \"{outPath}\" -y";
            return argument;
        }

        /// <summary>
        /// 视频转换设置参数
        /// </summary>
        /// <param name="model"></param>
        /// <param name="outPath"></param>
        /// <returns></returns>
        private string VideoTransFormatterSettingArgument(MediaFileModel model, string outPath)
        {
            //-b:v 800k设置视频比特率  码率越高，视频越清晰，但体积大
            //-b:a 128k音频采样大小  码率越高，声音越清晰，但体积大
            //-r：帧率 视频文件播放流畅，提高帧率（帧速率）可以消除抖动，让视频更加流畅；降低帧率（帧速率）的效果则相反。
            //-vf crop:300:200:0:0从原始视频画面的左上角（0,0）截取300*200的区域
            //-preset:指定输出的视频质量，会影响文件的生成速度，有以下几个可用的值 ultrafast, superfast, veryfast, faster, fast, medium, slow, slower, veryslow。
            var argument = $"-hide_banner -loglevel warning -progress pipe:1 -i \"{model.FilePath}\"";
            // With no ClipInfo, these defaults describe the whole source frame with no speed
            // change, no flip and the full duration.
            double w = model.VideoWH.Item1;
            double h = model.VideoWH.Item2;
            var setpts = "1";
            // Single quotes keep the colons of the crop value inside one filter option. The
            // default crops the full frame from the origin.
            var crop = $"'{model.VideoWH.Item1}:{model.VideoWH.Item2}:0:0'";
            // Source aspect ratio, width over height. It is used below to size the scaled frame.
            double paddingWH = model.VideoWH.Item1 / model.VideoWH.Item2;
            var padding = 0;
            var newWH = 0;
            //裁切框大小WH
            var clipWH = 0;
            var StartTime = 0; //开始时间
            // Both values are in milliseconds despite their names. clipSeconds is the end point of
            // the range, not its length.
            var clipSeconds = (int)model.Duration.TotalMilliseconds;//转换时间
            var flipV = false;//垂直翻转（上下）
            var flipH = false;//水平翻转（左右）
            if (model.ClipInfo != null)
            {
                w = model.ClipInfo.ClipRect.Width;
                h = model.ClipInfo.ClipRect.Height;
                // The speed is turned into a timestamp factor. Speed 2 gives "0.5", so
                // setpts=0.5*PTS halves timestamps and the video plays twice as fast.
                setpts = (1 / model.ClipInfo.Speed).ToString();
                // Fractions are truncated. A rect of 640.7x360.2 at (100.9, 50) becomes
                // '640:360:100:50'.
                crop = $"'{(int)model.ClipInfo.ClipRect.Width}:{(int)model.ClipInfo.ClipRect.Height}:{(int)model.ClipInfo.ClipRect.X}:{(int)model.ClipInfo.ClipRect.Y}'";
                paddingWH = model.ClipInfo.ClipRect.Width / model.ClipInfo.ClipRect.Height;
                StartTime = (int)model.ClipInfo.StartTime.TotalMilliseconds;
                clipSeconds = (int)model.ClipInfo.EndTime.TotalMilliseconds;
                flipV = model.ClipInfo.IsFlippedVertically;
                flipH = model.ClipInfo.IsFlippedHorizontally;
            }
            //裁剪框大小
            var clpWh = (model.MediaFormatItem.SoundQuality).Split('x')[0];
            //补边宽高
            var pd = (model.MediaFormatItem.SoundQuality).Split('x').Last();
            // The target size uses 'x' by default and '*' when present, so both "1280x720" and
            // "1280*720" give width "1280" and height "720".
            if ((model.MediaFormatItem.SoundQuality).Contains("*"))
            {
                clpWh = (model.MediaFormatItem.SoundQuality).Split('*')[0];
                pd = (model.MediaFormatItem.SoundQuality).Split('*').Last();
            }
            // newWH is the height the target width needs at the crop's aspect ratio. padding is
            // half the gap to the target height.
            newWH = (int)(double.Parse(clpWh) / paddingWH);
            padding = (int)(double.Parse(pd) - newWH) / 2;
            // resFlags is set when the source height is smaller than that needed height. The graph
            // then fits by width and pads left and right instead of top and bottom.
            var resFlags = model.VideoWH.Item2 < newWH;
            if (resFlags)
            {
                paddingWH = h / w;
                clipWH = (int)(double.Parse(pd) / paddingWH);
                // Example: a 720x720 crop on a 1920x1080 source with target "1280x720". The needed
                // height is 1280, which is more than 1080, so clipWH = 720 / 1 = 720 and padding =
                // (1280 - 720) / 2 = 280.
                padding = (int)(double.Parse(clpWh) - clipWH) / 2;
            }
            else
            {
                newWH = (int)(double.Parse(clpWh) / paddingWH);
                // Example: a 1000x500 source with no clip and target "1000x500". Aspect 2.0 gives
                // newWH = 500 and padding = 0, so scale and pad both stay at 1000x500.
                padding = (int)(double.Parse(pd) - newWH) / 2;
            }


            //补位
            var formatterString = model.MediaFormatItem.Foramt.ToString();
            // The check uses the format string as stored. A match adds a 25 fps output rate
            // further down.
            var fmMp4 = FileFomatHelper.GetVideo2.Contains(model.MediaFormatItem.Foramt);
            string transformArgument = "";
            bool audioFlag = (model.MediaFormatItem.MediaType == MediaType.Audio) ;
            if (!AppManager.Current.Account.User.IsVip)
            {
                // Free users' video ends two-thirds of the way through the selected range while
                // audio keeps the full range. For start 0 and end 90000 ms, video stops at 60000
                // ms.
                var clipCenterMillis = (clipSeconds - StartTime)*2/3 + StartTime;
                //处理水印
                if (model.MediaFormatItem.MediaType != MediaType.Audio)//音频去掉水印
                {
                    if (resFlags)
                    {
                        // Audio input stream 1 is trimmed and its timestamps reset. Video stream 0
                        // is trimmed, reset to zero, retimed for speed, cropped, scaled, padded
                        // with black, and overlaid with the centred watermark loaded by the movie
                        // source.
                        transformArgument = $"{argument} -filter_complex \"[0:1]atrim=start={StartTime}ms:end={clipSeconds}ms,asetpts=PTS-STARTPTS[o65535];[0:0]trim=start={StartTime}ms:end={clipCenterMillis}ms,setpts=PTS-STARTPTS,setpts={setpts}*PTS,crop={crop}[o59];[o59]scale=w={clipWH}:h={model.VideoWH.Item2.ToString()},pad={model.VideoWH.Item1}:{model.VideoWH.Item2}:{padding}:0:0x000000[o119];movie={FFmpegUtil.GetFFmpegWaterPng()}[wm];[o119][wm]overlay=(W-w)/2:(H-h)/2[o120]\" -map [\"o65535\"] -map [\"o120\"] -b:1 2413452";
                        if (flipH)
                        {
                            // hflip mirrors left to right before the speed and crop steps. The
                            // crop rectangle therefore applies to the mirrored frame.
                            transformArgument = $"{argument} -filter_complex \"[0:1]atrim=start={StartTime}ms:end={clipSeconds}ms,asetpts=PTS-STARTPTS[o65535];[0:0]trim=start={StartTime}ms:end={clipCenterMillis}ms,setpts=PTS-STARTPTS,hflip,setpts={setpts}*PTS,crop={crop}[o59];[o59]scale=w={clipWH}:h={model.VideoWH.Item2.ToString()},pad={model.VideoWH.Item1}:{model.VideoWH.Item2}:{padding}:0:0x000000[o119];movie={FFmpegUtil.GetFFmpegWaterPng()}[wm];[o119][wm]overlay=(W-w)/2:(H-h)/2[o120]\" -map [\"o65535\"] -map [\"o120\"] -b:1 2413452";
                            if (flipV)
                            {
                                // With both flips, a 180-degree rotation alone gives the same
                                // result as mirroring on both axes.
                                transformArgument = $"{argument} -filter_complex \"[0:1]atrim=start={StartTime}ms:end={clipSeconds}ms,asetpts=PTS-STARTPTS[o65535];[0:0]trim=start={StartTime}ms:end={clipCenterMillis}ms,setpts=PTS-STARTPTS,rotate=180*PI/180,setpts={setpts}*PTS,crop={crop}[o59];[o59]scale=w={clipWH}:h={model.VideoWH.Item2.ToString()},pad={model.VideoWH.Item1}:{model.VideoWH.Item2}:{padding}:0:0x000000[o119];movie={FFmpegUtil.GetFFmpegWaterPng()}[wm];[o119][wm]overlay=(W-w)/2:(H-h)/2[o120]\" -map [\"o65535\"] -map [\"o120\"] -b:1 2413452";
                            }
                        }
                        else if (flipV)
                        {
                            // Rotating 180 degrees and then mirroring left to right leaves a
                            // top-to-bottom flip, which is the vertical-only case.
                            transformArgument = $"{argument} -filter_complex \"[0:1]atrim=start={StartTime}ms:end={clipSeconds} ms,asetpts=PTS-STARTPTS[o65535];[0:0]trim=start= {StartTime}ms:end={clipCenterMillis}ms,setpts=PTS-STARTPTS,rotate=180*PI/180,hflip,setpts={setpts}*PTS,crop={crop}[o59];[o59]scale=w={clipWH}:h={model.VideoWH.Item2.ToString()},pad={model.VideoWH.Item1}:{model.VideoWH.Item2}:{padding}:0:0x000000[o119];movie={FFmpegUtil.GetFFmpegWaterPng()}[wm];[o119][wm]overlay=(W-w)/2:(H-h)/2[o120]\" -map [\"o65535\"] -map [\"o120\"] -b:1 2413452";
                        }
                    }
                    else
                    {
                        // In the fit-by-height case, the frame is scaled to the source width and
                        // newWH, then padded vertically by padding to the source size.
                        transformArgument = $"{argument} -filter_complex \"[0:1]atrim=start={StartTime}ms:end={clipSeconds}ms,asetpts=PTS-STARTPTS[o65535];[0:0]trim=start={StartTime}ms:end={clipCenterMillis}ms,setpts=PTS-STARTPTS,setpts={setpts}*PTS,crop={crop}[o59];[o59]scale=w={model.VideoWH.Item1.ToString()}:h={newWH},pad={model.VideoWH.Item1}:{model.VideoWH.Item2}:0:{padding}:0x000000[o119];movie={FFmpegUtil.GetFFmpegWaterPng()}[wm];[o119][wm]overlay=(W-w)/2:(H-h)/2[o120]\" -map [\"o65535\"] -map [\"o120\"] -b:1 2413452";
                        if (flipH)
                        {
                            transformArgument = $"{argument} -filter_complex \"[0:1]atrim=start={StartTime}ms:end={clipSeconds}ms,asetpts=PTS-STARTPTS[o65535];[0:0]trim=start={StartTime}ms:end={clipCenterMillis}ms,setpts=PTS-STARTPTS,setpts={setpts}*PTS,hflip,crop={crop}[o59];[o59]scale=w={model.VideoWH.Item1.ToString()}:h={newWH},pad={model.VideoWH.Item1}:{model.VideoWH.Item2}:0:{padding}:0x000000[o119];movie={FFmpegUtil.GetFFmpegWaterPng()}[wm];[o119][wm]overlay=(W-w)/2:(H-h)/2[o120]\" -map [\"o65535\"] -map [\"o120\"] -b:1 2413452";
                            if (flipV)
                            {
                                transformArgument = $"{argument} -filter_complex \"[0:1]atrim=start={StartTime}ms:end={clipSeconds} ms,asetpts=PTS-STARTPTS[o65535];[0:0]trim=start= {StartTime}ms:end={clipCenterMillis}ms,setpts=PTS-STARTPTS,setpts={setpts}*PTS,rotate=180*PI/180,crop={crop}[o59];[o59]scale=w={model.VideoWH.Item1.ToString()}:h={newWH},pad={model.VideoWH.Item1}:{model.VideoWH.Item2}:0:{padding}:0x000000[o119];movie={FFmpegUtil.GetFFmpegWaterPng()}[wm];[o119][wm]overlay=(W-w)/2:(H-h)/2[o120]\" -map [\"o65535\"] -map [\"o120\"] -b:1 2413452";
                            }
                        }
                        else if (flipV)
                        {
                            argument = $"{argument} -filter_complex \"[0:1]atrim=start={StartTime}ms:end={clipSeconds} ms,asetpts=PTS-STARTPTS[o65535];[0:0]trim=start= {StartTime}ms:end={clipCenterMillis}ms,setpts=PTS-STARTPTS,setpts={setpts}*PTS,rotate=180*PI/180,hflip,crop={crop}[o59];[o59]scale=w={model.VideoWH.Item1.ToString()}:h={newWH},pad={model.VideoWH.Item1}:{model.VideoWH.Item2}:0:{padding}:0x000000[o119];movie={FFmpegUtil.GetFFmpegWaterPng()}[wm];[o119][wm]overlay=(W-w)/2:(H-h)/2[o120]\" -map [\"o65535\"] -map [\"o120\"] -b:1 2413452";
                        }
                    }
                    // The assembled graph replaces the plain input arguments. Output options are
                    // appended after it.
                    argument = transformArgument;
                    //-pix_fmt:1 yuv420p 调整画面质量问题
                    argument += " -pix_fmt:1 yuv420p";
                    // Formats listed in GetVideo2 get a fixed 25 fps output rate.
                    if (fmMp4)
                    {
                        argument += $"  -r:1 25.0";
                    }
                    // In this watermark path Light maps to veryfast, while the other branches map
                    // it to faster.
                    switch (model.ConvertMode)
                    {
                        case ConvertMode.Light://均衡模式
                            argument += " -preset veryfast";
                            break;
                        case ConvertMode.ExtremeSpeed://极致速度
                            argument += " -preset medium";
                            break;
                        default:
                            break;
                    }
                    //设置队列中的最大分组数
                    argument += $" -max_muxing_queue_size 32000";
                }
                else
                {
                    // Free audio output keeps only the trimmed audio stream, with no watermark and
                    // no two-thirds cut, at a fixed audio bitrate.
                    argument = $"{argument} -filter_complex \"[0:1]atrim=start={StartTime}ms:end={clipSeconds}ms,asetpts=PTS-STARTPTS[o65535]\" -map [\"o65535\"] -b:0 320000";
                    switch (model.ConvertMode)
                    {
                        case ConvertMode.Light://均衡模式
                            argument += " -preset faster";
                            break;
                        case ConvertMode.ExtremeSpeed://极致速度
                            argument += " -preset medium";
                            break;
                        default:
                            break;
                    }
                    //设置队列中的最大分组数
                    argument += $" -max_muxing_queue_size 32000";
                }
            }
            else
            {
                // For VIP users the video end equals the range end, so audio and video cover the
                // same span.
                var clipCenterMillis = clipSeconds - StartTime + StartTime;
                //处理水印
                if (model.MediaFormatItem.MediaType != MediaType.Audio)//音频去掉水印
                {
                    if (resFlags)
                    {
                        // Same graph as the free path without the watermark steps, so the padded
                        // frame [o119] is mapped directly.
                        transformArgument = $"{argument} -filter_complex \"[0:1]atrim=start={StartTime}ms:end={clipSeconds}ms,asetpts=PTS-STARTPTS[o65535];[0:0]trim=start={StartTime}ms:end={clipCenterMillis}ms,setpts=PTS-STARTPTS,setpts={setpts}*PTS,crop={crop}[o59];[o59]scale=w={clipWH}:h={model.VideoWH.Item2.ToString()},pad={model.VideoWH.Item1}:{model.VideoWH.Item2}:{padding}:0:0x000000[o119]\" -map [\"o65535\"] -map [\"o119\"] -b:1 2413452";
                        if (flipH)
                        {
                            transformArgument = $"{argument} -filter_complex \"[0:1]atrim=start={StartTime}ms:end={clipSeconds}ms,asetpts=PTS-STARTPTS[o65535];[0:0]trim=start={StartTime}ms:end={clipCenterMillis}ms,setpts=PTS-STARTPTS,hflip,setpts={setpts}*PTS,crop={crop}[o59];[o59]scale=w={clipWH}:h={model.VideoWH.Item2.ToString()},pad={model.VideoWH.Item1}:{model.VideoWH.Item2}:{padding}:0:0x000000[o119]\" -map [\"o65535\"] -map [\"o119\"] -b:1 2413452";
                            if (flipV)
                            {
                                transformArgument = $"{argument} -filter_complex \"[0:1]atrim=start={StartTime}ms:end={clipSeconds} ms,asetpts=PTS-STARTPTS[o65535];[0:0]trim=start= {StartTime}ms:end={clipCenterMillis}ms,setpts=PTS-STARTPTS,rotate=180*PI/180,setpts={setpts}*PTS,crop={crop}[o59];[o59]scale=w={clipWH}:h={model.VideoWH.Item2.ToString()},pad={model.VideoWH.Item1}:{model.VideoWH.Item2}:{padding}:0:0x000000[o119]\" -map [\"o65535\"] -map [\"o119\"] -b:1 2413452";
                            }
                        }
                        else if (flipV)
                        {
                            transformArgument = $"{argument} -filter_complex \"[0:1]atrim=start={StartTime}ms:end={clipSeconds} ms,asetpts=PTS-STARTPTS[o65535];[0:0]trim=start= {StartTime}ms:end={clipCenterMillis}ms,setpts=PTS-STARTPTS,rotate=180*PI/180,hflip,setpts={setpts}*PTS,crop={crop}[o59];[o59]scale=w={clipWH}:h={model.VideoWH.Item2.ToString()},pad={model.VideoWH.Item1}:{model.VideoWH.Item2}:{padding}:0:0x000000[o119]\" -map [\"o65535\"] -map [\"o119\"] -b:1 2413452";
                        }
                    }
                    else
                    {
                        transformArgument = $"{argument} -filter_complex \"[0:1]atrim=start={StartTime}ms:end={clipSeconds}ms,asetpts=PTS-STARTPTS[o65535];[0:0]trim=start={StartTime}ms:end={clipCenterMillis}ms,setpts=PTS-STARTPTS,setpts={setpts}*PTS,crop={crop}[o59];[o59]scale=w={model.VideoWH.Item1.ToString()}:h={newWH},pad={model.VideoWH.Item1}:{model.VideoWH.Item2}:0:{padding}:0x000000[o119]\" -map [\"o65535\"] -map [\"o119\"] -b:1 2413452";
                        if (model.MediaFormatItem.Foramt.ToLower().Contains("3gp")){
                            // For 3gp, audio is resampled to 8000 Hz and the frame is scaled and
                            // padded to exactly the target size. If a flip is also requested, the
                            // flip branches below replace this graph.
                            transformArgument = $"{argument} -filter_complex \"[0:1]atrim=start={StartTime}ms:end={clipSeconds}ms,asetpts=PTS-STARTPTS[o65535];[o65535]aresample=8000,aformat=channel_layouts=4[o59];[0:0]trim=start={StartTime}ms:end={clipCenterMillis}ms,setpts=PTS-STARTPTS,setpts={setpts}*PTS,crop={crop}[o119];[o119]scale=w={double.Parse(clpWh)}:h={double.Parse(pd)},pad={(int)double.Parse(clpWh)}:{(int)double.Parse(pd)}:{padding}:0:0x000000[o179]\" -map [\"o59\"] -map [\"o179\"] -b:1 2413452";
                        }
                        if (flipH)
                        {
                            transformArgument = $"{argument} -filter_complex \"[0:1]atrim=start={StartTime}ms:end={clipSeconds}ms,asetpts=PTS-STARTPTS[o65535];[0:0]trim=start={StartTime}ms:end={clipCenterMillis}ms,setpts=PTS-STARTPTS,hflip,setpts={setpts}*PTS,crop={crop}[o59];[o59]scale=w={model.VideoWH.Item1.ToString()}:h={newWH},pad={model.VideoWH.Item1}:{model.VideoWH.Item2}:0:{padding}:0x000000[o119]\" -map [\"o65535\"] -map [\"o119\"] -b:1 2413452";
                            if (flipV)
                            {
                                transformArgument = $"{argument} -filter_complex \"[0:1]atrim=start={StartTime}ms:end={clipSeconds} ms,asetpts=PTS-STARTPTS[o65535];[0:0]trim=start= {StartTime}ms:end={clipCenterMillis}ms,setpts=PTS-STARTPTS,rotate=180*PI/180,setpts={setpts}*PTS,crop={crop}[o59];[o59]scale=w={model.VideoWH.Item1.ToString()}:h={newWH},pad={model.VideoWH.Item1}:{model.VideoWH.Item2}:0:{padding}:0x000000[o119]\" -map [\"o65535\"] -map [\"o119\"] -b:1 2413452";
                            }
                        }
                        else if (flipV)
                        {
                            transformArgument = $"{argument} -filter_complex \"[0:1]atrim=start={StartTime}ms:end={clipSeconds} ms,asetpts=PTS-STARTPTS[o65535];[0:0]trim=start= {StartTime}ms:end={clipCenterMillis}ms,setpts=PTS-STARTPTS,rotate=180*PI/180,hflip,setpts={setpts}*PTS,crop={crop}[o59];[o59]scale=w={model.VideoWH.Item1.ToString()}:h={newWH},pad={model.VideoWH.Item1}:{model.VideoWH.Item2}:0:{padding}:0x000000[o119]\" -map [\"o65535\"] -map [\"o119\"] -b:1 2413452";
                        }
                    }
                    // Same output options as the free path, except that Light maps to faster here.
                    argument = transformArgument;
                    //-pix_fmt:1 yuv420p 调整画面质量问题
                    argument += " -pix_fmt:1 yuv420p";
                    if (fmMp4)
                    {
                        argument += $"  -r:1 25.0";
                    }

                    switch (model.ConvertMode)
                    {
                        case ConvertMode.Light://均衡模式
                            argument += " -preset faster";
                            break;
                        case ConvertMode.ExtremeSpeed://极致速度
                            argument += " -preset medium";
                            break;
                        default:
                            break;
                    }
                    //设置队列中的最大分组数
                    argument += $" -max_muxing_queue_size 32000";
                }
                else
                {
                    // VIP audio output: the trimmed audio stream only, at the same fixed bitrate
                    // as the free path.
                    argument = $"{argument} -filter_complex \"[0:1]atrim=start={StartTime}ms:end={clipSeconds}ms,,asetpts=PTS-STARTPTS[o65535]\" -map [\"o65535\"] -b:0 320000";
                    switch (model.ConvertMode)
                    {
                        case ConvertMode.Light://均衡模式
                            argument += " -preset faster";
                            break;
                        case ConvertMode.ExtremeSpeed://极致速度
                            argument += " -preset medium";
                            break;
                        default:
                            break;
                    }
                    //设置队列中的最大分组数
                    argument += $" -max_muxing_queue_size 32000";
                }
            }
            // The output path goes last with -y, as in the other builders.
            argument += $" \"{outPath}\" -y";
            return argument;
        }
        /// <summary>
        /// 移除指定的子字符串并合并剩余部分
        /// </summary>
        /// <param name="input">原始字符串</param>
        /// <param name="substringToRemove">要移除的子字符串</param>
        /// <returns>移除子字符串后的合并字符串</returns>
        private static string RemoveAndMerge(string input, string substringToRemove)
        {
            // 查找子字符串的第一个匹配项
            int index = input.IndexOf(substringToRemove);

            // Only the first match is removed. ("a-b-c", "-") gives "ab-c". An empty substring
            // matches at index 0, so the input comes back unchanged.
            if (index != -1) // 如果找到了子字符串
            {
                // 获取子字符串之前的部分
                string part1 = input.Substring(0, index);

                // 获取子字符串之后的部分
                string part2 = input.Substring(index + substringToRemove.Length);

                // 合并两部分
                return part1 + part2;
            }
            else
            {
                // 如果没有找到子字符串，返回原始字符串
                return input;
            }
        }

        /// <summary>
        /// 开始转换
        /// </summary>
        /// <param name="mediaFile"></param>
        private async void StartVideoConvert(MediaFileModel mediaFile)
        {
            try
            {
                // Blocks starting the same row twice. Only the row's own state is checked, so
                // other rows may still be converting.
                if (mediaFile.ConvertState == ConvertState.Converting)
                {
                    ToastHelper.ShowMessage(LanguageHelper.GetValue("ConvertingPleaseWait"));
                    return;
                }
                // A free user under the limit uses one trial and continues. At the limit, a dialog
                // offers the upgrade and no conversion starts.
                if (!AppManager.Current.Account.User.IsVip)
                {
                    if (ValueBase.UseThe < 3)
                    {
                        ValueBase.SetNumberUses();
                    }
                    else
                    {
                        // The callback runs only if the user chooses to upgrade in the dialog, and
                        // opens the purchase page.
                        var dialog = new TrialLimitView(LanguageHelper.GetValue("Message9"), () =>
                        {
                            PayHelp.Instance.OpenBuyVipPage(
                                $"视频转换-开通vip");
                        });
                        dialog.ShowDialog();
                        return;
                    }
                }
                // The trial use is counted before this call, so a file missing on disk still uses
                // up a trial.
                await VideoConvert(mediaFile);
            }
            catch (Exception ex)
            {
                // Errors are only logged. Because this handler is async void, nothing above it
                // would see the exception.
                Console.WriteLine(ex.Message);
            }

            // FinishTip is shown only when this row ended as completed. A stopped or failed row
            // shows nothing.
            if (mediaFile.ConvertState == ConvertState.ConvertCompleted)
            {
                FinishTip(mediaFile.TransFileExportPath);
            }
        }
        private async void AllStartVideoConvert()
        {
            try
            {
                // The whole batch is refused if any row is converting.
                if (MediaFiles.ToList().FirstOrDefault(x => x.ConvertState == ConvertState.Converting) != null)
                {
                    ToastHelper.ShowMessage(LanguageHelper.GetValue("ConvertingPleaseWait"));
                    return;
                }
                List<Task> tasks = new List<Task> { };
                // For free users, one trial is counted for each row visited in list order. When
                // the limit is hit, the dialog appears and the break stops queuing further rows.
                foreach (var item in MediaFiles)
                {
                    if (!AppManager.Current.Account.User.IsVip)
                    {
                        if (ValueBase.UseThe < 3)
                        {
                            ValueBase.SetNumberUses();
                        }
                        else
                        {
                            var dialog = new TrialLimitView(LanguageHelper.GetValue("Message9"), () =>
                            {
                                PayHelp.Instance.OpenBuyVipPage(
                                    $"视频转换-开通vip");
                            });
                            dialog.ShowDialog();
                            break;
                        }
                    }
                    if (item.IsChecked)
                    {
                        // Each conversion starts without being awaited, so all queued rows run
                        // FFmpeg at the same time.
                        var task = VideoConvert(item);
                        tasks.Add(task);
                    }
                }

                await Task.WhenAll(tasks);
                // The finish tip appears once every checked row has ended as completed or
                // failed.
                if (tasks.Count > 0 && MediaFiles.ToList().Where(x => x.IsChecked).All(x => x.ConvertState == ConvertState.ConvertCompleted || x.ConvertState == ConvertState.ConvertFail))
                {
                    IEnumerable<MediaFileModel> completeds = MediaFiles.ToList().Where(x => x.ConvertState == ConvertState.ConvertCompleted).ToList();
                    // With more than one completed file the output folder is offered. With exactly
                    // one, that file's path is offered, and with none the output folder.
                    if (completeds.Count() > 1)
                    {
                        FinishTip(TargetOutPath);
                    }
                    else
                    {
                        var First = completeds.FirstOrDefault();
                        FinishTip(First?.TransFileExportPath ?? TargetOutPath);
                    }
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
            }
        }

        /// <summary>
        /// 提示窗口
        /// </summary>
        /// <param name="outPath"></param>
        private void FinishTip(string outPath)
        {
            if (AppManager.Current.Account.User.IsVip)
            {
                // Success and failure counts are taken only over checked rows.
                var completedCount = MediaFiles.Where(x => (x.IsChecked && x.ConvertState == ConvertState.ConvertCompleted)).Count();
                var failCount = MediaFiles.Where(x => (x.IsChecked && x.ConvertState == ConvertState.ConvertFail)).Count();

                string message;
                // If every checked row completed, a success message is shown. Otherwise, with say
                // three checked and one failed, the message starts with "1".
                if (completedCount == MediaFiles.Where(x => x.IsChecked).Count())
                {
                    message = LanguageHelper.GetValue("BeenSuccessfully");
                }
                else
                {
                    message = $"{failCount}" + LanguageHelper.GetValue("FailedFileConversion");
                }

                var dialg = new SuccessTipView(LanguageHelper.GetValue("ConversionCompleted"), message, () =>
                {
                    try
                    {
                        // Opening goes through the shell. An error is shown in a message box
                        // instead of being thrown.
                        Process.Start(outPath);
                    }
                    catch (Exception ex)
                    {
                        HandyControl.Controls.MessageBox.Show(ex.Message, "打开文件");
                        return;
                    }
                });
                dialg.ShowDialog();
            }
            else
            {
                // The free-user message depends on whether the output extension is in
                // AudioFormats. The second argument is the label passed to the upgrade page.
                var dialg = new TrialTipsView(
                    FileFomatHelper.AudioFormats.Contains(
                        Path.GetExtension(outPath).TrimStart('.')) ? LanguageHelper.GetValue("Message12") : LanguageHelper.GetValue("Message13"),
                    "视频转换试用提示-开通vip", () =>
                    {
                        try
                        {
                            Process.Start(outPath);
                        }
                        catch (Exception ex)
                        {
                            HandyControl.Controls.MessageBox.Show(ex.Message, "打开文件");
                            return;
                        }
                    });
                dialg.ShowDialog();
            }
            // After the dialog closes, every row is reset to waiting, unchecked and zero progress,
            // including completed and failed ones, so the next batch starts clean.
            MediaFiles.ToList().ForEach(x =>
            {
                x.Progress = 0;
                x.IsChecked = false;
                x.ConvertState = ConvertState.WaitingConvert;
            });
            IsAllChecked = false;
        }

        private void UpdateProgress(TimeSpan timeSpan, double totalSeconds, MediaFileModel mediaFile, Process process)
        {
            // This is where a Stop request takes effect. The process is killed during a progress
            // report, and the row goes back to waiting.
            if (mediaFile.ConvertState == ConvertState.Stop)
            {
                try
                {
                    // A failed kill, for example when the process has already exited, is ignored,
                    // and the row then stays in Stop.
                    process.Kill();
                    mediaFile.Progress = 0;
                    mediaFile.ConvertState = ConvertState.WaitingConvert;
                }
                catch (Exception)
                {
                }
            }
            else
            {
                // Percent of the source duration, so 45 s of output on a 60 s source gives 75.
                var progress = (timeSpan.TotalSeconds / totalSeconds) * 100;
                Console.WriteLine($"处理进度：{progress:F2}%");
                mediaFile.Progress = progress;
                // From 99 percent on, the row is marked completed before FFmpeg exits. ExitProcess
                // later sets the final state again.
                if (progress >= 99)
                {
                    ConvertSuccess(mediaFile);
                }
            }
        }

        private void ExitProcess(int exitCode, MediaFileModel mediaFile)
        {
            if (exitCode == 0)
            {
                ConvertSuccess(mediaFile);
            }
            else
            {
                // A run stopped by the user is back in waiting and keeps that state.
                if (mediaFile.ConvertState == ConvertState.WaitingConvert)
                {
                    return;
                }
                // A non-zero exit still counts as success when the output exists and is larger
                // than 1024 bytes.
                if (File.Exists(mediaFile.TransFileExportPath) && new FileInfo(mediaFile.TransFileExportPath).Length > 1024)
                {
                    ConvertSuccess(mediaFile);
                }
                else
                {
                    ConvertFail(mediaFile);
                }
            }
        }

        /// <summary>
        /// 转换失败
        /// </summary>
        /// <param name="mediaFile"></param>
        private void ConvertFail(MediaFileModel mediaFile)
        {
            // Progress goes back to 0 on both failure and success. Only ConvertState tells them
            // apart.
            mediaFile.Progress = 0;
            mediaFile.ConvertState = ConvertState.ConvertFail;
        }

        /// <summary>
        /// 转换成功
        /// </summary>
        /// <param name="mediaFile"></param>
        private void ConvertSuccess(MediaFileModel mediaFile)
        {
            mediaFile.Progress = 0;
            mediaFile.ConvertState = ConvertState.ConvertCompleted;
        }


        /// <summary>
        /// 停止转换
        /// </summary>
        /// <param name="model"></param>
        private void StopVideoConvert(MediaFileModel model)
        {
            if (model != null)
            {
                // This only sets the flag. The process is killed on its next progress report in
                // UpdateProgress.
                model.ConvertState = ConvertState.Stop;
            }
        }

        /// <summary>
        /// 试看转换前
        /// </summary>
        /// <param name="model"></param>
        private void PlayVideo(MediaFileModel model)
        {
            if (File.Exists(model?.FilePath))
            {
                try
                {
                    // Opens the source with its default program through the shell. Errors are
                    // shown to the user instead of thrown.
                    Process.Start(model.FilePath);
                }
                catch (Exception ex)
                {
                    HandyControl.Controls.MessageBox.Show(ex.Message);
                }
            }
        }

        /// <summary>
        /// 试看转换后
        /// </summary>
        /// <param name="model"></param>
        private void PlayOutVideo(MediaFileModel model)
        {
            if (File.Exists(model.TransFileExportPath))
            {
                try
                {
                    // Plays the converted file only if it still exists at the recorded export
                    // path.
                    Process.Start(model.TransFileExportPath);
                }
                catch (Exception ex)
                {
                    HandyControl.Controls.MessageBox.Show(ex.Message);
                }
            }
        }

        /// <summary>
        /// 显示模式弹窗
        /// </summary>
        /// <param name="mediaFile"></param>
        private void ShowModePopup(MediaFileModel mediaFile)
        {
            if (mediaFile != null)
            {
                // Clears the flag on every row first, so only one per-file mode popup is open. The
                // row is remembered for SelectChangeMode.
                MediaFiles.ToList().ForEach(x => x.IsEditingConvertMode = false);
                mediaFile.IsEditingConvertMode = true;
                CurrentEditMediaFile = mediaFile;
            }
        }

        private void EditAllModePopup()
        {
            // Opens the batch popup. While it is showing, SelectChangeMode applies to all rows.
            IsShowEditModePopup = true;
        }

        /// <summary>
        /// 选择切换模式
        /// </summary>
        /// <param name="convertMode">极致速度、均衡模式</param>
        private void SelectChangeMode(string convertMode)
        {
            // Parsing ignores case. If it fails, mode keeps the enum's zero value and that value
            // is applied.
            _ = Enum.TryParse(convertMode, true, out ConvertMode mode);
            // Light is reserved for VIP users. A free user picking it is switched to ExtremeSpeed
            // and shown the upgrade dialog instead.
            if (mode == ConvertMode.Light && !AppManager.Current.Account.User.IsVip)
            {
                // From the batch popup, every row and the batch display fall back to ExtremeSpeed,
                // and the popup closes.
                if (IsShowEditModePopup)
                {
                    foreach (var item in MediaFiles)
                    {
                        item.ConvertMode = ConvertMode.ExtremeSpeed;
                        item.IsEditingConvertMode = false;
                    }
                    AllFileConvertMode = ConvertMode.ExtremeSpeed;
                    IsShowEditModePopup = false;
                }
                else
                {
                    // From a per-file popup, only that row falls back to ExtremeSpeed and its
                    // popup closes.
                    if (CurrentEditMediaFile != null)
                    {
                        CurrentEditMediaFile.IsEditingConvertMode = false;
                        CurrentEditMediaFile.ConvertMode = ConvertMode.ExtremeSpeed;
                    }
                }
                var dialog = new TrialLimitView(LanguageHelper.GetValue("vipFunctionDescription3"),
                    () =>
                    {
                        PayHelp.Instance.OpenBuyVipPage(
                            $"视频批量压缩设置-开通vip");
                    });
                dialog.ShowDialog();
            }
            else
            {
                if (IsShowEditModePopup)
                {
                    // An allowed mode is applied to every row and to the batch display, and then
                    // the batch popup closes.
                    foreach (var item in MediaFiles)
                    {
                        item.ConvertMode = mode;
                    }
                    AllFileConvertMode = mode;
                    IsShowEditModePopup = false;
                }
                else
                {
                    if (CurrentEditMediaFile != null)
                    {
                        CurrentEditMediaFile.ConvertMode = mode;
                        CurrentEditMediaFile.IsEditingConvertMode = false;
                    }
                }
            }
        }
    }
}
