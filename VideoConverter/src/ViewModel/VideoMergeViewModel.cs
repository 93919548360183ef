/*
 * Holds the list of clips to join and turns it into one FFmpeg run. AddFile adds a row at once,
 * then fills in resolution, bit rate, duration and a first-frame image from FFmpegUtil. The order
 * of MediaFiles is the order of the join, and the move commands and UpdateItemOrder keep it in
 * step. AllStartVideoMerge checks the trial count, builds one -filter_complex graph (an audio
 * concat labelled o179, a video concat, an optional watermark and resample steps) and awaits
 * FFmpegUtil.ExecuteFFmpegCommand. Its progress and exit callbacks set ConvertState on every row,
 * and the merge reads those states afterwards to choose between FinishTip and ConvertFail.
 */
using HandyControl.Controls;
using Microsoft.Win32;
using Torlavex.AppBase;
using Torlavex.AppBase.Account;
using MelreTix;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using VideoConverter.FFmpeg.Util;
using VideoConverter.Enums;
using VideoConverter.Help;
using VideoConverter.Language;
using VideoConverter.Model;
using Window = System.Windows.Window;
using System.Windows;
using VideoConverter.View;
using VideoConverterConfig;
using VideoConverter.Mvvm;

namespace VideoConverter.ViewModel
{
    /// <summary>
    /// View model for the merge page. Each public RelayCommand wraps one private handler below, and
    /// all handlers work on the shared MediaFiles collection.
    /// </summary>
    public class VideoMergeViewModel : ViewModelBase
    {
        /// <summary>
        /// Rows in join order. A checked row's position among the checked rows is also the number
        /// written as its stream index when the filter graph is built.
        /// </summary>
        private ObservableCollection<MediaFileModel> mediaFiles = new ObservableCollection<MediaFileModel>();
        public ObservableCollection<MediaFileModel> MediaFiles
        {
            get { return mediaFiles; }
            set { Set(ref mediaFiles, value); }
        }

        /// <summary>
        /// Shows whether every row is checked. It is recomputed after adds and deletes, and
        /// ChangeCheckState pushes it down to each row.
        /// </summary>
        private bool isAllChecked;
        public bool IsAllChecked
        {
            get { return isAllChecked; }
            set { Set(ref isAllChecked, value); }
        }

		/// <summary>
		/// Cleared while a merge is built and run, and set back in the finally block of
		/// AllStartVideoMerge whether or not the merge succeeded.
		/// </summary>
		private bool isCanMerge = true;
        public bool IsCanMerge
        {
            get { return isCanMerge; }
            set { Set(ref isCanMerge, value); }
        }

        /// <summary>
        /// Defaults to MP4. SetAllOutFormat replaces it. Its Foramt, MediaType, SoundQuality and
        /// IsOriginalQuality decide the output extension, the scaling target, and the extra audio
        /// and mapping steps of the merge.
        /// </summary>
        private MediaFormatItem outMediaFormat = new MediaFormatItem() { Foramt = "MP4" };
        public MediaFormatItem OutMediaFormat
        {
            get { return outMediaFormat; }
            set { Set(ref outMediaFormat, value); }
        }


        /// <summary>
        /// Folder the merged file is written to. It starts from ValueBase.OutputFolder and follows
        /// that folder's change event.
        /// </summary>
        private string targetOutPath;
        public string TargetOutPath
        {
            get { return targetOutPath; }
            set { Set(ref targetOutPath, value); }
        }

        /// <summary>
        /// Optional name for the merged file. When it is empty, the first checked row's file name
        /// is used, and any extension is dropped in favour of OutMediaFormat.
        /// </summary>
        private string targetOutFileName;
        public string TargetOutFileName
        {
            get { return targetOutFileName; }
            set { Set(ref targetOutFileName, value); }
        }

        /// <summary>
        /// Read from the signed-in account on every access, so the merge always sees the current
        /// account state.
        /// </summary>
        private bool IsVip
        {
            get
            {
                return AppManager.Current.Account.User.IsVip;
            }
        }

        /// <summary>
        /// Remaining free merges, counted down from three; for example, UseThe of 1 gives 2. It has
        /// no backing field, so it is refreshed through the UseTheChange handler.
        /// </summary>
        public int NumberTrials
        {
            get
            {
                return 3 - ValueBase.UseThe;
            }
        }

        public RelayCommand AddVideoFileCommand { get; set; }
        public RelayCommand AddFloderFileCommand { get; set; }
        public RelayCommand<MediaFileModel> ItemSelectionChangedCommand { get; set; }
        public RelayCommand<MediaFileModel> DeleteSelectFileCommand { get; set; }
        public RelayCommand<object> BatchDeleteFileCommand { get; set; }
        public RelayCommand<MediaFileModel> FormatSettingCommand { get; set; }
        public RelayCommand ChangeCheckStateCommand { get; set; }
        public RelayCommand SetAllOutFormatCommand { get; set; }
        public RelayCommand ChangeTargetOutPathCommand { get; set; }
        public RelayCommand OpenTargetOutPathCommand { get; set; }
        public RelayCommand<MediaFileModel> StopVideoMergeCommand { get; set; }
        public RelayCommand<MediaFileModel> PlayVideoCommand { get; set; }
        public RelayCommand AllStartVideoMergeCommand { get; set; }
        public RelayCommand<MediaFileModel> ItemMoveUpCommand { get; set; }
        public RelayCommand<MediaFileModel> ItemMoveDownCommand { get; set; }
        public RelayCommand<MediaFileModel> ClipSettingCommand { get; set; }

        /// <summary>
        /// Binds every command to its handler and seeds the output folder. It also subscribes to
        /// the two static ValueBase events, so folder and trial-count changes made elsewhere reach
        /// this view model.
        /// </summary>
        public VideoMergeViewModel()
        {
            AddVideoFileCommand = new RelayCommand(AddVideoFile);
            AddFloderFileCommand = new RelayCommand(AddFloderFile);
            ItemSelectionChangedCommand = new RelayCommand<MediaFileModel>(ItemSelectionChanged);
            DeleteSelectFileCommand = new RelayCommand<MediaFileModel>(DeleteSelectFile);
            BatchDeleteFileCommand = new RelayCommand<object>(BatchDeleteFile);
            ChangeCheckStateCommand = new RelayCommand(ChangeCheckState);
            SetAllOutFormatCommand = new RelayCommand(SetAllOutFormat);
            ChangeTargetOutPathCommand = new RelayCommand(ChangeTargetOutPath);
            OpenTargetOutPathCommand = new RelayCommand(OpenTargetOutPath);
            StopVideoMergeCommand = new RelayCommand<MediaFileModel>(StopVideoMerge);
            PlayVideoCommand = new RelayCommand<MediaFileModel>(PlayVideo);
            AllStartVideoMergeCommand = new RelayCommand(AllStartVideoMerge);
            ItemMoveUpCommand = new RelayCommand<MediaFileModel>(ItemMoveUp);
            ItemMoveDownCommand = new RelayCommand<MediaFileModel>(ItemMoveDown);
            ClipSettingCommand = new RelayCommand<MediaFileModel>(ClipSetting);

            TargetOutPath = ValueBase.OutputFolder;
            ValueBase.OutputFolderChange += ValueBase_OutputFolderChange;
            ValueBase.UseTheChange += ValueBase_UseTheChange;
        }


        /// <summary>
        /// NumberTrials is computed rather than stored, so it must be announced by hand whenever
        /// the use count changes.
        /// </summary>
        private void ValueBase_UseTheChange()
        {
            RaisePropertyChanged(nameof(NumberTrials));
        }

        private void ValueBase_OutputFolderChange()
        {
            TargetOutPath = ValueBase.OutputFolder;
        }

        /// <summary>
        /// Files are handled one at a time. Each row is added and shown before probing, and the
        /// video info and first frame for that file are awaited before the next path is taken. A
        /// file whose info comes back null keeps its row but never reaches LoadingSuccess and gets
        /// no resolution, duration or bit rate.
        /// </summary>
        public async void AddFile(string[] paths)
        {
            for (var i = 0; i < paths.Length; i++)
            {
                var item = paths[i];
                // FileFormat is the upper-case extension for display, while the per-file
                // MediaFormatItem keeps the extension as typed; for example, clip.Mp4 gives MP4
                // and Mp4. New rows start checked.
                MediaFileModel model = new MediaFileModel
                {
                    FilePath = item,
                    FileName = Path.GetFileName(item),
                    MediaType = MediaType.Video,
                    OutFileName = Path.GetFileNameWithoutExtension(item),
                    FileFormat = Path.GetExtension(item).TrimStart('.').ToUpper(),
                    Size = FileInfoHelp.ConvertFileSize(new FileInfo(item).Length),
                    MediaFormatItem = new MediaFormatItem() { Foramt = Path.GetExtension(item).TrimStart('.') },
                    IsChecked = true
                };

                MediaFiles.Add(model);
                // Refreshes the first/last flags before the await hands control back to the UI, so
                // the new row is marked correctly while it loads.
                UpdateItemOrder();

				var videoInfo = await FFmpegUtil.GetVideoInfo(item);
				if (videoInfo == null)
				{
					continue;
				}

				// The row is looked up again by FileGuid because the user can delete it while the
				// probe is awaited. A removed row is skipped instead of being filled in.
				var mediaInfo = MediaFiles.FirstOrDefault(x => x.FileGuid == model.FileGuid);
				if (mediaInfo == null)
				{
                    continue;
                }

				// Probe results are copied onto the row. For video, MediaFormatItem.SoundQuality
				// holds the resolution string, which SetMediaFormatItem and the merge later read
				// as a size.
				var firtFrame = await FFmpegUtil.GetVideoFirstFrame(item);
				mediaInfo.FirtFrameBitmap = firtFrame;
				mediaInfo.Resolution = videoInfo.Resolution;
				mediaInfo.BitRate = videoInfo.BitRate;
				mediaInfo.Duration = videoInfo.Duration;
				mediaInfo.MediaFormatItem.BitRate = videoInfo.BitRate;
				mediaInfo.VideoBitRate = videoInfo.VideoBitRate;
				mediaInfo.MediaFormatItem.SoundQuality = videoInfo.Resolution;
				mediaInfo.LoadFileState = LoadFileState.LoadingSuccess;
			}

            // Computed once after the whole batch, so the header box reflects all rows, including
            // rows that were already unchecked.
            IsAllChecked = MediaFiles.ToList().All(x => x.IsChecked);
        }

        /// <summary>
        /// Multi-select picker with a single filter listing every entry of
        /// FileFomatHelper.MediaFormats. With formats mp4 and avi, the pattern becomes *mp4;*avi.
        /// </summary>
        private void AddVideoFile()
        {
            var openFileDialog = new OpenFileDialog
            {
                Multiselect = true,
                Filter = string.Format("所有支持的格式|*{0}", string.Join(";*", FileFomatHelper.MediaFormats))
            };
            var dialog = openFileDialog.ShowDialog();
            // ShowDialog returns a nullable bool, and only an explicit true adds the chosen files.
            if (dialog != null && (bool)dialog)
            {
                AddFile(openFileDialog.FileNames);
            }
        }

        /// <summary>
        /// Adds the supported files that sit directly in the chosen folder; subfolders are not
        /// searched. Extensions match regardless of case, so CLIP.MP4 is taken when mp4 is listed.
        /// </summary>
        private void AddFloderFile()
        {
            var selectFolderDialog = new SelectFolderDialog();
            if (selectFolderDialog.ShowDialog())
            {
                var fileList = Directory.EnumerateFiles(selectFolderDialog.Folder)
                    .Where(file => FileFomatHelper.MediaFormats.Any(format => file.EndsWith("." + format, StringComparison.OrdinalIgnoreCase)))
                    .ToArray();
                AddFile(fileList);
            }
        }

        /// <summary>
        /// Handles a click on a row: recomputes the header box from all rows and ends editing on
        /// that row.
        /// </summary>
        private void ItemSelectionChanged(MediaFileModel mediaFile)
        {
            if (mediaFile != null)
            {
                mediaFile.IsChecked = !mediaFile.IsChecked;
                MediaFiles.FirstOrDefault(x => x == mediaFile).IsChecked = !mediaFile.IsChecked;
                IsAllChecked = MediaFiles.ToList().All(x => x.IsChecked);
                mediaFile.IsEditing = false;
            }
        }

        private void DeleteSelectFile(MediaFileModel mediaFile)
        {
            if (mediaFile != null)
            {
                mediaFile.ConvertState = ConvertState.Stop;
                MediaFiles.Remove(mediaFile);
                // The Count guard matters because All on an empty list is true. Without it,
                // deleting the last row would leave the header box checked.
                IsAllChecked = MediaFiles.Count > 0 && MediaFiles.ToList().All(x => x.IsChecked);
                UpdateItemOrder();
            }
        }

        /// <summary>
        /// Receives the list box's selected items as an untyped IList. They are copied into an
        /// array first, because removing rows from MediaFiles can change that selection while it is
        /// being walked.
        /// </summary>
        private void BatchDeleteFile(object obj)
        {
            var arr = (obj as IList).Cast<MediaFileModel>().ToArray();
            foreach (var item in arr)
            {
                item.ConvertState = ConvertState.Stop;
                MediaFiles.Remove(item);
            }

            IsAllChecked = MediaFiles.Count > 0 && MediaFiles.ToList().All(x => x.IsChecked);
            UpdateItemOrder();
        }

        /// <summary>
        /// Copies the current IsAllChecked value onto every row.
        /// </summary>
        private void ChangeCheckState()
        {
            MediaFiles.ToList().ForEach(x => { x.IsChecked = IsAllChecked; });
        }

        /// <summary>
        /// Fills in the bit rate fields of the chosen output format before attaching it to a row.
        /// With original quality, the row's own values are copied (audio bit rate for audio output,
        /// video bit rate for video output) and the row's resolution goes into SoundQuality.
        /// Otherwise, the quality picked in the dialog, held in SoundQuality, is copied into
        /// BitRate.
        /// </summary>
        private void SetMediaFormatItem(MediaFileModel model, MediaFormatItem outFormat)
        {
            if (outFormat != null)
            {
                if (outFormat.MediaType == MediaType.Audio)
                {
                    if (outFormat.IsOriginalQuality)
                    {
                        outFormat.BitRate = model.BitRate;
                        outFormat.SoundQuality = model.Resolution;
                    }
                    else
                    {
                        outFormat.BitRate = outFormat.SoundQuality;
                    }
                }
				else
                {
                    if (outFormat.IsOriginalQuality)
                    {
                        outFormat.BitRate = model.VideoBitRate;
                        outFormat.SoundQuality = model.Resolution;
                    }
                    else
                    {
                        outFormat.BitRate = outFormat.SoundQuality;
                    }
                }

                model.MediaFormatItem = outFormat;

				// If the chosen extension is in neither the audio list nor the media list, the row
				// falls back to its source extension; for example, a source MKV keeps MKV.
				if (!FileFomatHelper.AudioFormats.Contains(outFormat.Foramt.ToLower()) && !FileFomatHelper.MediaFormats.Contains(outFormat.Foramt.ToLower()))
				{
					model.MediaFormatItem.Foramt = model.FileFormat;
				}
            }
        }

        /// <summary>
        /// Does nothing when the list is empty. Otherwise it asks OutFormatHelp for a video-type
        /// choice and, if one is returned, applies it to every row. The same MediaFormatItem
        /// instance is attached to each row and then stored as OutMediaFormat, so they all share
        /// one object.
        /// </summary>
        private void SetAllOutFormat()
        {
            if (MediaFiles.Count > 0)
            {
                var item = OutFormatHelp.SetOutFormat(MediaType.Video);
                if (item != null)
                {
                    foreach (var mediaFileModel in MediaFiles)
                    {
                        SetMediaFormatItem(mediaFileModel, item);
                    }

                    OutMediaFormat = item;
                }
            }
        }

        /// <summary>
        /// The new folder is also handed to ValueBase, the shared store the constructor reads the
        /// folder from.
        /// </summary>
        private void ChangeTargetOutPath()
        {
            var selectFolderDialog = new SelectFolderDialog();
            if (selectFolderDialog.ShowDialog())
            {
                TargetOutPath = selectFolderDialog.Folder;
                ValueBase.SetOutputFolder(TargetOutPath);
            }
        }

        /// <summary>
        /// Opens the folder with the shell's default handler.
        /// </summary>
        private void OpenTargetOutPath()
        {
            Process.Start(TargetOutPath);
        }

        /// <summary>
        /// Builds and runs the whole merge, in this order. The busy check and the trial check come
        /// first, so a refused merge changes nothing. Then rows are marked Converting and the
        /// filter graph is built, audio first, because the video part is appended after its o179
        /// label. Finally FFmpeg is awaited. Any exception, including one raised while the graph is
        /// built, ends in the MergeFailure toast, and the finally block always re-enables merging.
        /// </summary>
        private async void AllStartVideoMerge()
        {
            try
            {

                // Only one merge runs at a time: any row still Converting means a run is in
                // progress.
                if (MediaFiles.ToList().FirstOrDefault(x => x.ConvertState == ConvertState.Converting) != null)
                {
                    ToastHelper.ShowMessage(LanguageHelper.GetValue("MergingPleaseWait"));
                    return;
                }

                // Non-VIP users spend one of three trial uses here, before anything is built. Once
                // three uses are spent, the limit dialog is shown and nothing runs.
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
                            PayHelp.Instance.OpenBuyVipPage("视频合并-开通vip");
                        });
                        trialLimitView.ShowDialog();
                        return;
                    }
                }

                IsCanMerge = false;

                // The output name comes from TargetOutFileName or the first checked row. With no
                // checked row, FirstOrDefault yields null, and the resulting exception is caught
                // below as a merge failure.
                string outputFileName = !string.IsNullOrEmpty(TargetOutFileName) ? TargetOutFileName : MediaFiles.Where(x => x.IsChecked).FirstOrDefault().FileName;

                // -progress pipe:1 asks FFmpeg to write machine-readable progress to standard
                // output, and -loglevel warning keeps other output short. The inputs are the
                // checked rows in list order; the graph below joins them alone.
                var files = MediaFiles.Where(x => x.IsChecked).ToList();
                string cmd = "-hide_banner -loglevel warning -progress pipe:1 " +
                    string.Join(" ", files.Select(n => $"-i \"{n.FilePath}\""));

                // The extension always comes from OutMediaFormat; for example, holiday.avi with
                // MP4 output becomes holiday plus .mp4 in TargetOutPath.
                // FileFomatHelper.DuplicateNameVerify receives the base path and the extension
                // separately.
                var outPath = FileFomatHelper.DuplicateNameVerify(Path.Combine(this.TargetOutPath, Path.GetFileNameWithoutExtension(outputFileName)), "." + OutMediaFormat.Foramt.ToLower());

                // Only checked rows turn Converting, which also makes the busy check above refuse
                // a second start.
                foreach (var item in MediaFiles)
                {
                    if (item.IsChecked)
                    {
                        item.ConvertState = ConvertState.Converting;
                    }
                }

                // Denominator for progress: the plain durations of the checked rows, so 60 s and
                // 90 s give 150.
                double totalSeconds = MediaFiles.Where(item => item.IsChecked).Sum(item => item.Duration.TotalSeconds);

                // Only checked rows with a non-empty BitRate take part in the audio concat.
                // BitRate is filled in from the probe when a file with sound loads.
                var allAudioMediaFiles = files.Where(x => !string.IsNullOrEmpty(x.BitRate)).ToList();
                int index = 0;
                {
                    double videoWidth = 0;
                    double videoHeight = 0;
                    // The whole graph is one quoted argument. The closing quote is added before
                    // the -map options are appended.
                    string filter_complex = " -filter_complex \"";



                    // Free path: each audio stream is cut to at most an equal share of 180 s. The
                    // share uses integer division before the multiply, so with 7 rows 180 / 7 is
                    // 25 and maxClipTime is 25000 ms; with 3 rows it is 60000 ms.
                    if (!this.IsVip)
                    {
                        //avoid non-VIP users breaking the 3-minute timing limit

                        double maxClipTime = 180 / allAudioMediaFiles.Count * 1000;

                        // index is the row's position among the checked rows, the inputs, and is
                        // written as the input number in [index:a].
                        foreach (var fm in allAudioMediaFiles)
                        {
                            index = files.IndexOf(fm);
                            var beginTime = 0.0;
                            var endTime = 0.0;
                            // With a clip range, the start is kept and the end is capped at start
                            // plus the share. For example, a 60000 ms share and a range of 10 s to
                            // 100 s give start 10000 ms and end 70000 ms. Speed becomes an atempo
                            // factor, and Volume, a percent, becomes a volume factor, such as 80
                            // to 0.8.
                            if (fm.ClipInfo != null)
                            {
                                //The starting time can be obtained from  fm.ClipInfo.StartTime.TotalMilliseconds;
                                beginTime = fm.ClipInfo.StartTime.TotalMilliseconds;
                                //If it's smaller than the maximum shear time , it's the file's own shear time
                                if (fm.ClipInfo.EndTime.TotalMilliseconds - fm.ClipInfo.StartTime.TotalMilliseconds > maxClipTime)
                                {
                                    //beyond the maximum shear time
                                    endTime = fm.ClipInfo.StartTime.TotalMilliseconds + maxClipTime;
                                }
                                else
                                {
                                    //if it's within the limit
                                    endTime = fm.ClipInfo.EndTime.TotalMilliseconds;
                                }
                                // Each output label is o plus a number in 1000..4999, drawn from a
                                // Random seeded with the hash of FileGuid plus a. The same seed
                                // gives the same number, so the concat list below can rebuild the
                                // same labels.
                                filter_complex += $"[{index}:a]atrim=start={beginTime}ms:end={endTime}ms,asetpts=PTS-STARTPTS,atempo={fm.ClipInfo.Speed.ToString(CultureInfo.InvariantCulture)},atempo=1.0,volume=" + 
                                    $"{(fm.ClipInfo.Volume / 100d).ToString(CultureInfo.InvariantCulture)}[o{new Random((fm.FileGuid + "a").GetHashCode()).Next(1000, 5000)}];";
                            }
                            else
                            {
                                //beyond the maximum shear time
                                endTime = fm.Duration.TotalMilliseconds > maxClipTime ? maxClipTime : fm.Duration.TotalMilliseconds;
								// Without a clip range, the stream runs from 0 to its duration or
								// the share, whichever is smaller.
								filter_complex += $"[{index}:a]atrim=start={beginTime}ms:end={endTime}ms,asetpts=PTS-STARTPTS,atempo=1.0[o{new Random((fm.FileGuid + "a").GetHashCode()).Next(1000, 5000)}];";
                            }
                        }

                        var num = string.Join("", allAudioMediaFiles.Select(item => "[o" + new Random((item.FileGuid + "a").GetHashCode()).Next(1000, 5000) + "]"));
                        // All trimmed audio streams are joined in row order into the fixed label
                        // o179. The fixed labels 179 to 181 cannot collide with the drawn ones,
                        // which are at least 1000.
                        filter_complex += $"{num}concat=n={allAudioMediaFiles.Count()}:v=0:a=1[o179]";
                    }
                    else
                    {
                      
                        //vip users can use it freely

                        string concatstr = string.Empty;
                        // VIP path: only rows with a clip range are trimmed, changed in speed and
                        // volume, and relabelled. Other rows feed their raw [index:a] stream
                        // straight into the concat list, with no time cap.
                        foreach (var fm in allAudioMediaFiles)
                        {
                            index = files.IndexOf(fm);
                            if (fm.ClipInfo != null)
                            {
                                //The starting time can be obtained from  fm.ClipInfo.StartTime.TotalMilliseconds;
                                var beginTime = fm.ClipInfo.StartTime.TotalMilliseconds;
                                var endTime = fm.ClipInfo.EndTime.TotalMilliseconds;

                                var concatName = $"[o{new Random((fm.FileGuid + "a").GetHashCode()).Next(1000, 5000)}]";
                                filter_complex += $"[{index}:a]atrim=start={beginTime}ms:end={endTime}ms,asetpts=PTS-STARTPTS,atempo={fm.ClipInfo.Speed.ToString(CultureInfo.InvariantCulture)},atempo=1.0,volume=" +
                                    $"{(fm.ClipInfo.Volume / 100d).ToString(CultureInfo.InvariantCulture)}{concatName};";
                                concatstr += concatName;
                            }
                            else
                            {
                                concatstr += $"[{index}:a]";
                            }
                            index++;
                        }

                        filter_complex += $"{concatstr}concat=n={allAudioMediaFiles.Count()}:v=0:a=1[o179]";
                    }

                    // Video labels use the same scheme but are seeded with FileGuid alone. item1
                    // is the ordered concat input list, and item2, the sum of those numbers, names
                    // the joined video; for example, labels 1200 and 3400 give o4600.
                    var item1 = string.Join("", files.Select(item => "[o" + new Random(item.FileGuid.GetHashCode()).Next(1000, 5000) + "]"));
                    var item2 = files.Sum(x => new Random(x.FileGuid.GetHashCode()).Next(1000, 5000));
                    if (OutMediaFormat.MediaType == MediaType.Video)
                    {
                        index = 0;

                        // Free-use share for video, computed as for audio but over the checked rows.
                        double maxClipTime = 180 / files.Count() * 1000;

                        // The first checked row sets the reference frame size videoMax: its probed
                        // resolution, or its rounded crop size when it has a clip. For example, a
                        // first row cropped to 1280.4 by 720 gives 1280 by 720.
                        var refWidth = files.FirstOrDefault();
                        var videoMax = GetVideoWidhtAndHeight(files.FirstOrDefault().Resolution);
                        if (refWidth.ClipInfo != null)
                        {
                            double width = Math.Round(refWidth.ClipInfo.ClipRect.Width, 0);
                            double height = Math.Round(refWidth.ClipInfo.ClipRect.Height, 0);
                            videoMax = new Tuple<int, int>((int)width, (int)height);
                        }

						//Splice all the video streams into a new stream and adjust the resolution ratio of the streaming environment
						if (!filter_complex.EndsWith("\"") & !filter_complex.EndsWith(";"))
							filter_complex += ";";

                        foreach (var fm in files)
                        {
                            var beginTime = 0.0;
                            var endTime = 0.0;
                            // The free path mirrors the audio one: the trim is capped to the
                            // share, and speed is applied by stretching timestamps, so Speed 2
                            // gives setpts=0.5*PTS. Flips are applied only on the VIP path.
                            if(!IsVip)
                            {
                                if (fm.ClipInfo != null)
                                {
                                    //The starting time can be obtained from  fm.ClipInfo.StartTime.TotalMilliseconds;
                                    beginTime = fm.ClipInfo.StartTime.TotalMilliseconds;
                                    //If it's smaller than the maximum shear time , it's the file's own shear time
                                    if (fm.ClipInfo.EndTime.TotalMilliseconds - fm.ClipInfo.StartTime.TotalMilliseconds > maxClipTime)
                                    {
                                        //beyond the maximum shear time
                                        endTime = fm.ClipInfo.StartTime.TotalMilliseconds + maxClipTime;
                                    }
                                    else
                                    {
                                        //if it's within the limit
                                        endTime = fm.ClipInfo.EndTime.TotalMilliseconds;
                                    }
                                    filter_complex += $"[{index}:v]trim=start={beginTime}ms:end={endTime}ms,setpts=PTS-STARTPTS,setpts={(1 / fm.ClipInfo.Speed).ToString(CultureInfo.InvariantCulture)}*PTS,";
                                }
                                else
                                {
                                    //beyond the maximum shear time
                                    endTime = fm.Duration.TotalMilliseconds > maxClipTime ? maxClipTime : fm.Duration.TotalMilliseconds;
                                    filter_complex += $"[{index}:v]trim=start=0ms:end={endTime}ms,setpts=PTS-STARTPTS,";
                                }
                            }
                            else
                            {
                                if (fm.ClipInfo != null)
                                {
                                    //The starting time can be obtained from  fm.ClipInfo.StartTime.TotalMilliseconds;
                                    beginTime = fm.ClipInfo.StartTime.TotalMilliseconds;
                                    endTime = fm.ClipInfo.EndTime.TotalMilliseconds;
                                    filter_complex += $"[{index}:v]trim=start={beginTime}ms:end={endTime}ms,setpts=PTS-STARTPTS,setpts={(1 / fm.ClipInfo.Speed).ToString(CultureInfo.InvariantCulture)}*PTS,";

                                    // Flip filters join the same chain right after the speed
                                    // change, each followed by a comma for the next filter.
                                    if (fm.ClipInfo.IsFlippedHorizontally && fm.ClipInfo.IsFlippedVertically)
                                    {
                                        filter_complex += "hflip,vflip,";
                                    }
                                    else if (fm.ClipInfo.IsFlippedHorizontally)
                                    {
                                        filter_complex += "hflip,";
                                    }
                                    else if (fm.ClipInfo.IsFlippedVertically)
                                    {
                                        filter_complex += "vflip,";
                                    }
                                }
                            }


                            // When an output resolution is set, every row is fitted inside the
                            // target box item. The box is videoMax for original quality; otherwise
                            // it is the chosen size, parsed with the * separator.
                            if (OutMediaFormat.MediaType == MediaType.Video && OutMediaFormat.SoundQuality != null)
                            {
                                Tuple<int, int> item;
                                if (OutMediaFormat.IsOriginalQuality)
                                {
                                    item = videoMax;
                                }
                                else
                                {
                                    item = GetVideoWidhtAndHeight(OutMediaFormat.SoundQuality, '*');

                                }

                                var videoRight = GetVideoWidhtAndHeight(fm.Resolution);
                                // Fits while keeping the aspect ratio. Landscape sources are first
                                // scaled to the box width, portrait and square ones to the box
                                // height, and if the other side then overflows, the scale is
                                // redone from that side. For example, 720x1280 into 1280x720 gives
                                // height 720 and width round(720 × 720 / 1280) = 405.
                                if (videoRight.Item1 > videoRight.Item2)
                                {
                                    //if the width exceeds the length
                                    //videoWidth is width
                                    videoWidth = item.Item1;
                                    videoHeight = Math.Round(videoRight.Item2 * ((double)item.Item1 / (double)videoRight.Item1), 0);
                                    if (videoHeight > item.Item2)
                                    {
                                        videoHeight = item.Item2;
                                        videoWidth = Math.Round(videoRight.Item1 * ((double)item.Item2 / (double)videoRight.Item2), 0);
                                    }
                                }
                                else
                                {
                                    //if the length exceeds the width 
                                    //videoHeight is length
                                    videoHeight = item.Item2;
                                    videoWidth = Math.Round(videoRight.Item1 * ((double)item.Item2 / (double)videoRight.Item2), 0);
                                    if (videoWidth > item.Item1)
                                    {
                                        videoWidth = item.Item1;
                                        videoHeight = Math.Round(videoRight.Item2 * ((double)item.Item1 / (double)videoRight.Item1), 0);
                                    }
                                }

                                // Crop is applied before scaling and uses the clip rectangle
                                // rounded to whole pixels.
                                if (fm.ClipInfo != null)
                                {
                                    // These guards put exactly one comma between the filters of a
                                    // chain, whatever the previous step ended with.
                                    if (!filter_complex.EndsWith(",") && !filter_complex.EndsWith(";"))
                                        filter_complex += ",";

                                    filter_complex += $"crop='{Math.Round(fm.ClipInfo.ClipRect.Width, 0)}:{Math.Round(fm.ClipInfo.ClipRect.Height, 0)}:{Math.Round(fm.ClipInfo.ClipRect.X, 0)}:{Math.Round(fm.ClipInfo.ClipRect.Y, 0)}'";
                                }

                                if (!filter_complex.EndsWith(",") && !filter_complex.EndsWith(";"))
                                    filter_complex += ",";

                                // Pad centres the scaled frame in a black box one pixel larger
                                // than the target on each axis. For the 405x720 frame in a
                                // 1280x720 target, the x offset is (1280 - 405) / 2 = 437.5 and y
                                // is 0.
                                filter_complex += $"scale=w={videoWidth}:h={videoHeight},pad={item.Item1 + 1}:{item.Item2 + 1}:{(item.Item1 > videoWidth ? (item.Item1 - videoWidth) / 2 : 0)}:{(item.Item2 > videoHeight ? (item.Item2 - videoHeight) / 2 : 0)}:0x000000,";

                            }
                            else
                            {
                                // Without an output resolution, rows keep their crop if they have
                                // one. The first row sets the frame, while later rows are fitted
                                // into videoMax the same way as above.
                                double cropX = 0;
                                double cropY = 0;
                                double cropWidth = 0;
                                double cropHeight = 0;
                                if (fm.ClipInfo != null)
                                {
                                    cropX = Math.Round(fm.ClipInfo.ClipRect.X, 0);
                                    cropY = Math.Round(fm.ClipInfo.ClipRect.Y, 0);
                                    cropWidth = Math.Round(fm.ClipInfo.ClipRect.Width, 0);
                                    cropHeight = Math.Round(fm.ClipInfo.ClipRect.Height, 0);

                                    if (!filter_complex.EndsWith(",") && !filter_complex.EndsWith(";"))
                                        filter_complex += ",";
                                    filter_complex += $"crop='{cropWidth}:{cropHeight}:{cropX}:{cropY}',";
                                }

                                // index counts rows in this loop, so only the first row skips
                                // fitting.
                                if (index > 0)
                                {
                                    var videoRight = GetVideoWidhtAndHeight(fm.Resolution);
                                    if (videoRight.Item1 > videoRight.Item2)
                                    {
                                        //如果宽度超过长度
                                        //videoWidth 为宽度
                                        videoWidth = videoMax.Item1;
                                        videoHeight = Math.Round(videoRight.Item2 * ((double)videoMax.Item1 / (double)videoRight.Item1), 0);
                                        if (videoHeight > videoMax.Item2)
                                        {
                                            videoHeight = videoMax.Item2;
                                            videoWidth = Math.Round(videoRight.Item1 * ((double)videoMax.Item2 / (double)videoRight.Item2), 0);
                                        }
                                    }
                                    else
                                    {
                                        //如果长度超过宽度
                                        //videoHeight 为长度
                                        videoHeight = videoMax.Item2;
                                        videoWidth = Math.Round(videoRight.Item1 * ((double)videoMax.Item2 / (double)videoRight.Item2), 0);
                                        if (videoWidth > videoMax.Item1)
                                        {
                                            videoWidth = videoMax.Item1;
                                            videoHeight = Math.Round(videoRight.Item2 * ((double)videoMax.Item1 / (double)videoRight.Item1), 0);
                                        }
                                    }

                                    if (!filter_complex.EndsWith(",") && !filter_complex.EndsWith(";"))
                                        filter_complex += ",";
                                    filter_complex += $"scale=w={videoWidth}:h={videoHeight},pad={videoMax.Item1 + 1}:{videoMax.Item2 + 1}:{(videoMax.Item1 > videoWidth ? (videoMax.Item1 - videoWidth) / 2 : 0)}:{(videoMax.Item2 > videoHeight ? (videoMax.Item2 - videoHeight) / 2 : 0)}:0x000000,";
                                }
                                else
                                {
                                    if (fm.ClipInfo != null)
                                    {
                                        if (!filter_complex.EndsWith(",") && !filter_complex.EndsWith(";"))
                                            filter_complex += ",";
                                        // For a cropped first row, scale and pad use the crop size
                                        // itself; for example, a 1280 by 720 crop is scaled to
                                        // 1280x720 and padded to 1281x721 at 0,0.
                                        filter_complex += $"scale=w={cropWidth}:h={cropHeight},pad={cropWidth + 1.0}:{cropHeight + 1.0}:0:0:0x000000,";
                                    }
                                    else
                                    {
                                        // An uncropped first row is padded at 0,0 like the others,
                                        // so all concat inputs have one size.
                                        filter_complex += $"pad={videoMax.Item1 + 1}:{videoMax.Item2 + 1}:0:0:0x000000,";
                                    }
                                }
                            }


                            // concat needs matching sample aspect ratios on its inputs, so every
                            // chain ends with setsar=1. The label is redrawn from the FileGuid
                            // seed so it matches the entry in item1.
                            int indi = new Random(fm.FileGuid.GetHashCode()).Next(1000, 5000);
                            filter_complex += $"setsar=sar=1.000[o{indi}]";
                            filter_complex += ";";

                            index++;
                        }

                        //将所有视频流拼接进一个新的流
                        filter_complex += $"{item1}concat=n={files.Count()}:v=1:a=0,fps=fps=30[o{item2}]";

                        // Free output loads the watermark image from FFmpegUtil as a movie source
                        // and overlays it at the centre, producing o180.
                        if (!IsVip)
                        {
                            filter_complex += $";movie={FFmpegUtil.GetFFmpegWaterPng()}[wm];[o{item2}][wm]overlay=(W-w)/2:(H-h)/2[o180]";
                        }

                    }

                    // For 3gp, 3g2 and amr output, the joined audio is resampled to 8000 Hz, and
                    // for amv to 22050 Hz, under the new label o181. Other formats use o179
                    // unchanged.
                    switch (this.OutMediaFormat.Foramt.ToLower())
                    {
                        case "3gp":
                        case "3g2":
                        case "amr":
                            filter_complex += ";[o179]aresample=8000,aformat=channel_layouts=4[o181]";
                            break;
                        case "amv":
                            filter_complex += ";[o179]aresample=22050,aformat=channel_layouts=4[o181]";
                            break;
                    }

                    // After the quoted graph is closed, the streams to keep are chosen with -map.
                    // Free users get the watermarked o180 for video output, and the Contains
                    // checks add a map only when that label was created.
                    if (!IsVip)
                    {
                        if (!filter_complex.EndsWith("\""))
                            filter_complex += "\"";

                        if (OutMediaFormat.MediaType == MediaType.Video)
                        {
                            if (filter_complex.Contains("o180"))
                            {
                                filter_complex += " -map [\"o180\"]";
                            }
                        }

                        // Same format list as the switch above, so o181 is mapped exactly when it
                        // was made.
                        if (this.OutMediaFormat.Foramt.ToLower() == "3gp" || this.OutMediaFormat.Foramt.ToLower() == "3g2" || this.OutMediaFormat.Foramt.ToLower() == "amr" || this.OutMediaFormat.Foramt.ToLower() == "amv")
                        {
                            if (filter_complex.Contains("o181"))
                            {
                                filter_complex += " -map [\"o181\"]";
                            }
                        }
                        else
                        {
                            if (filter_complex.Contains("o179"))
                            {
                                filter_complex += " -map [\"o179\"]";
                            }
                        }
                    }
                    else
                    { 
                        if (!filter_complex.EndsWith("\""))
                            filter_complex += "\"";

                        // VIP video output maps the unwatermarked joined video o{item2} directly.
                        if (OutMediaFormat.MediaType == MediaType.Video)
                        {
                            filter_complex += $" -map [\"o{item2}\"]";
                        }

                        if (this.OutMediaFormat.Foramt.ToLower() == "3gp" || this.OutMediaFormat.Foramt.ToLower() == "3g2" || this.OutMediaFormat.Foramt.ToLower() == "amr" || this.OutMediaFormat.Foramt.ToLower() == "amv")
                        {
                            if (filter_complex.Contains("o181"))
                            {
                                filter_complex += " -map [\"o181\"]";
                            }
                        }
                        else
                        {
                            if (filter_complex.Contains("o179"))
                            {
                                filter_complex += " -map [\"o179\"]";
                            }
                        }
                    }
                    

                    //special treatment
                    if (OutMediaFormat.Foramt.ToLower() == "amv")
                    {
                        // amv gets a fixed frame rate on the first output stream and a fixed block
                        // size. Every format gets -strict -2, which lets FFmpeg use experimental
                        // encoders, plus the veryfast preset and a larger muxing queue.
                        filter_complex += " -r:0 25.0 -block_size 882 -strict -2 -preset veryfast -max_muxing_queue_size 32000";
                    }
                    else
                    {
                        filter_complex += " -strict -2 -preset veryfast -max_muxing_queue_size 32000";
                    }

                    cmd += filter_complex;
                }



                // The output path is quoted to allow spaces, and -y lets FFmpeg overwrite without
                // asking.
                cmd += $" \"{outPath}\" -y";

                // Two callbacks are passed: the progress one receives a processed time and updates
                // every row, and the exit one receives the process exit code. Either one can mark
                // the rows completed.
                await FFmpegUtil.ExecuteFFmpegCommand(cmd, outPath, (timeSpan, process) =>
                {
                    this.UpdateProgress(timeSpan, totalSeconds);
                }, (code) =>
                {
                    this.ExitProcess(code);
                });

                // The run counts as successful only when every row, checked or not, ended
                // ConvertCompleted. ConvertSuccess sets that on all rows, so this holds after a
                // zero exit code or after progress of 99% or more.
                if (MediaFiles.ToList().All(x => x.ConvertState == ConvertState.ConvertCompleted))
                {
                    this.FinishTip(outPath);
                }
                else
                {
                    ConvertFail();
                }

            }
            catch (Exception)
            {
				// Exceptions from building the command, from the trial dialogs or from FFmpegUtil
				// all end here; rows the run had marked Converting end failed, so a new run can start.
				if (MediaFiles.ToList().Any(x => x.ConvertState == ConvertState.Converting))
				{
					ConvertFail();
				}
				ToastHelper.ShowMessage(LanguageHelper.GetValue("MergeFailure"));
			}
            finally
            {
                IsCanMerge = true;

            }

        }



        /// <summary>
        /// Splits a size string on charStr and parses both parts. 1920x1080 gives (1920, 1080), and
        /// 1280*720 with '*' gives (1280, 720). A string without the separator gives (0, 0), and an
        /// unparsable height gives (width, 0). Probed resolutions use the default x, while output
        /// sizes use *.
        /// </summary>
        private Tuple<int, int> GetVideoWidhtAndHeight(string resolution, char charStr = 'x')
        {
            var reses = resolution.Split(charStr);
            int width = 0;
            int height = 0;
            if (reses != null && reses.Length > 1)
            {
                if (int.TryParse(reses[0], out width))
                {
                    int.TryParse(reses[1], out height);
                    return new Tuple<int, int>(width, height);
                }
                else
                {
                    return new Tuple<int, int>(width, height);
                }
            }
            else
            {
                return new Tuple<int, int>(width, height);
            }
        }


        /// <summary>
        /// Shows the VIP success dialog or the trial tip; both offer to open the merged file and
        /// report open errors in a message box. Afterwards every row is reset to waiting, unchecked
        /// and zero progress, so the next merge starts only after rows are checked again.
        /// </summary>
        private void FinishTip(string outPath)
        {
			if (AppManager.Current.Account.User.IsVip)
			{
				SuccessTipView successTipView = new SuccessTipView(LanguageHelper.GetValue("MergeCompleted"), LanguageHelper.GetValue("MergedSuccessfully"), () =>
				{
					try { Process.Start(outPath); } catch (Exception ex) { HandyControl.Controls.MessageBox.Show(ex.Message, "打开文件", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None); }

				});
				successTipView.ShowDialog();
			}
			else
			{
				TrialTipsView trialTipsView = new TrialTipsView(LanguageHelper.GetValue("Message14"), "视频合并试用提示-开通vip", () => {
                    try { Process.Start(outPath); } catch (Exception ex) { HandyControl.Controls.MessageBox.Show(ex.Message, "打开文件", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None); }

                });
				trialTipsView.ShowDialog();
			}


			MediaFiles.ToList().ForEach(x =>
            {
                x.Progress = 0;
                x.IsChecked = false;
                x.ConvertState = ConvertState.WaitingConvert;
            });
            IsAllChecked = false;
        }

        /// <summary>
        /// Progress is processed time over the summed duration; for example, 90 s of 120 s is 75%.
        /// Every row shows the same value because all rows feed one output, and reaching 99%
        /// already marks all rows completed.
        /// </summary>
        private void UpdateProgress(TimeSpan timeSpan, double totalSeconds)
        {
            // alculate the progress percentage
            double percentage = (timeSpan.TotalSeconds / totalSeconds) * 100;
            Console.WriteLine($"处理进度：{percentage:F2}%");
            MediaFiles.ToList().ForEach(x =>
            {
                x.Progress = percentage;
            });
            if (percentage >= 99)
            {
                this.ConvertSuccess();
            }

        }

        /// <summary>
        /// Exit code 0 marks all rows completed. Any other code marks them failed, overriding a
        /// completion set earlier by progress.
        /// </summary>
        private void ExitProcess(int exitCode)
        {
            if (exitCode == 0)
            {
                ConvertSuccess();
            }
            else
            {
                ConvertFail();
            }
        }


        /// <summary>
        /// Sets all rows, not only the checked ones, so the All check after the run can pass.
        /// Progress returns to 0 for the next run.
        /// </summary>
        private void ConvertSuccess()
        {
            MediaFiles.ToList().ForEach(x =>
            {
                x.Progress = 0;
                x.ConvertState = ConvertState.ConvertCompleted;
            });
        }

        private void ConvertFail()
        {
            MediaFiles.ToList().ForEach(x =>
            {
                x.Progress = 0;
                x.ConvertState = ConvertState.ConvertFail;
            });
        }


        /// <summary>
        /// Only the row's state changes here.
        /// </summary>
        private void StopVideoMerge(MediaFileModel model)
        {
            if (model != null)
            {
                model.ConvertState = ConvertState.Stop;
            }
        }

        /// <summary>
        /// Opens the source file with its default player. File.Exists returns false for a null
        /// path, so a null row is ignored.
        /// </summary>
        private void PlayVideo(MediaFileModel model)
        {
            if (File.Exists(model?.FilePath))
            {
                try { Process.Start(model.FilePath); } catch (Exception ex) { HandyControl.Controls.MessageBox.Show(ex.Message); }
            }
        }

        /// <summary>
        /// Removes the row, then inserts it one slot earlier: in [A, B, C], moving B gives [B, A,
        /// C]. The first row, and a row not in the list (IndexOf -1), are left alone.
        /// </summary>
        private void ItemMoveUp(MediaFileModel mediaFile)
        {
            var targetIndex = MediaFiles.IndexOf(mediaFile);
            if (targetIndex <= 0)
            {
                return;
            }

            MediaFiles.Remove(mediaFile);
            MediaFiles.Insert(targetIndex - 1, mediaFile);
            UpdateItemOrder();
        }

        /// <summary>
        /// After the removal, inserting at the old index plus one places the row after its former
        /// neighbour: in [A, B, C], moving B gives [A, C, B]. The last row is left alone.
        /// </summary>
        private void ItemMoveDown(MediaFileModel mediaFile)
        {
            var targetIndex = MediaFiles.IndexOf(mediaFile);
            if (targetIndex == MediaFiles.Count - 1)
            {
                return;
            }

            MediaFiles.Remove(mediaFile);
            MediaFiles.Insert(targetIndex + 1, mediaFile);
            UpdateItemOrder();
        }

        /// <summary>
        /// Clears the first/last flags on every row, then sets them on the current ends. It is
        /// called after every change to the list's order or size, and an empty list ends with no
        /// flags set.
        /// </summary>
        private void UpdateItemOrder()
        {
            foreach (var item in MediaFiles)
            {
                item.IsFirst = false;
                item.IsEnd = false;
            }

            if (MediaFiles.Count() < 1) { return; }

            MediaFiles.FirstOrDefault().IsFirst = true;
            MediaFiles.LastOrDefault().IsEnd = true;
        }

        /// <summary>
        /// Opens the clip editor as a modal dialog owned by the main window and hands it the row.
        /// Only on OK is a new VideoClipInfo built from the editor's values, replacing any earlier
        /// one; cancelling keeps the old settings. Resolution is stored as rounded width*height,
        /// such as 1280*720.
        /// </summary>
        private void ClipSetting(MediaFileModel mediaFile)
        {
            if (File.Exists(mediaFile?.FilePath))
            {
                VideoClipView window = new VideoClipView { Owner = Application.Current.MainWindow };
                VideoClipViewModel model = window.DataContext as VideoClipViewModel;
                model.CurrentMediaFile = mediaFile;
                if (window.ShowDialog().Value)
                {
                    mediaFile.ClipInfo = new VideoClipInfo()
                    {
                        Speed = model.SelectSpeed,
                        StartTime = TimeConvert.ConvertFormattedTimeToTimeSpan(model.StartTime),
                        EndTime = TimeConvert.ConvertFormattedTimeToTimeSpan(model.EndTime),
                        Resolution = $"{Math.Round(model.RealRect.Width, 0)}*{Math.Round(model.RealRect.Height, 0)}",
                        ClipRect = model.RealRect,
                        IsFlippedHorizontally = model.IsFlippedHorizontally,
                        IsFlippedVertically = model.IsFlippedVertically,
                        Volume = model.Volume
                    };
                }
            }
        }

    }
}
