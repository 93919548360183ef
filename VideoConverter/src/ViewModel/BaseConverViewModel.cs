/*
 * Drives one conversion screen: it loads user-picked media files into an observable list, probes
 * each with FFmpeg or Magick.NET to fill in duration, resolution and bitrate, lets the user choose
 * output formats per file or for all, and runs one ffmpeg process per conversion. ConvertType, set
 * by the owning view, decides the file filters, the media type given to loaded files, how format
 * choices are applied and which argument builder is used. Loading adds a row first and fills it in
 * after async probing, finding it again by FileGuid. A conversion moves a file's ConvertState
 * through Converting to Completed, Fail, Stop or back to Waiting, while the static ValueBase
 * config supplies the output folder and the trial-use count.
 */
using Microsoft.Win32;
using Microsoft.WindowsAPICodePack.Dialogs;
using Torlavex.AppBase;
using MelreTix;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Media.Imaging;
using VideoConverter.Enums;
using VideoConverter.Help;
using VideoConverter.Language;
using VideoConverter.Model;
using VideoConverter.Mvvm;
using VideoConverter.TorlaVexHelp;
using VideoConverter.Utils;
using VideoConverter.View;
using VideoConverterConfig;

namespace VideoConverter.ViewModel
{
    public class BaseConverViewModel : ViewModelBase
    {


        /// <summary>
        /// Every loader appends here, and everything that edits or converts files reads from here;
        /// loaders look rows up again by FileGuid after each await, so a row removed during probing
        /// is skipped.
        /// </summary>
        private ObservableCollection<MediaFileModel> _mediaFiles = new ObservableCollection<MediaFileModel>();
        public ObservableCollection<MediaFileModel> MediaFiles
        {
            get
            {
                return _mediaFiles;
            }
            set
            {
                Set("MediaFiles", ref _mediaFiles, value, true);

            }
        }
        private ObservableCollection<MediaFileModel> _selectMediaFiles;
        public ObservableCollection<MediaFileModel> SelectMediaFiles
        {
            get
            {
                return _selectMediaFiles;
            }
            set
            {
                Set("SelectMediaFiles", ref _selectMediaFiles, value, true);

            }
        }

        /// <summary>
        /// Starts from the configured output folder and is reassigned whenever ValueBase raises
        /// OutputFolderChange, so a folder change made through the config also shows up on this
        /// screen.
        /// </summary>
        private string _defaultExportPath;
        public string DefaultExportPath
        {
            get
            {
                return _defaultExportPath;
            }
            set
            {
                Set("DefaultExportPath", ref _defaultExportPath, value, true);
            }
        }
        /// <summary>
        /// Set only by ChangedFormat. Files whose chosen format is known may hold this very
        /// instance, so later edits to its fields show up in all of them.
        /// </summary>
        private MediaFormatItem _defaultFormatItem;
        public MediaFormatItem DefaultFormatItem
        {
            get
            {
                return _defaultFormatItem;
            }
            set
            {
                Set("DefaultFormatItem", ref _defaultFormatItem, value, true);
            }
        }
        /// <summary>
        /// Trial conversions left out of a fixed allowance of 3, e.g. UseThe = 1 gives 2;
        /// StartVideoConvert blocks non-VIP users once UseThe reaches 3.
        /// </summary>
        public int NumberTrials => 3 - VideoConverterConfig.ValueBase.UseThe;
        /// <summary>
        /// Read when files are added, when formats are applied and when a conversion starts, so it
        /// must be set before the user loads any files.
        /// </summary>
        public ConvertType ConvertType { get; set; }
        public RelayCommand AddVideoFileCommand { get; set; }
        public RelayCommand<MediaFileModel> DeleteSelectFileCommand { get; set; }
        public RelayCommand<object> BatchDeleteFileCommand { get; set; }
        public RelayCommand<object> ItemSelectionChangedCommand { get; set; }
        public RelayCommand<object> OpenExportPathCommand { get; set; }
        public RelayCommand ChangeCheckStateCommand { get; set; }
        public RelayCommand<MediaFileModel> FormatSettingCommand { get; set; }
        public RelayCommand<MediaFileModel> ClipSettingCommand { get; set; }
        public RelayCommand<MediaFileModel> GifSettingCommand { get; set; }
        public RelayCommand ChangedFormatCommand { get; set; }
        public RelayCommand StartTransAllCommand { get; set; }
        public RelayCommand<MediaFileModel> StartVideoConvertCommand { get; set; }
        public RelayCommand<MediaFileModel> OpenTargetOutPathCommand { get; set; }
        public RelayCommand<MediaFileModel> PlayVideoCommand { get; set; }
        public RelayCommand<MediaFileModel> PlayFileLoadCommand { get; set; }

        public RelayCommand<MediaFileModel> EditFileNameCommand { get; set; }
        public RelayCommand<MediaFileModel> EditFinishCommand { get; set; }
        public RelayCommand AddFloderFileCommand { get; set; }
        public RelayCommand<MediaFileModel> StopVideoConvertCommand { get; set; }



        /// <summary>
        /// Binds every command to its handler and subscribes to the static ValueBase events;
        /// nothing in this class removes those handlers, so the events keep each instance
        /// reachable.
        /// </summary>
        public BaseConverViewModel()
        {
            AddVideoFileCommand = new RelayCommand(AddVideoFile);
            DeleteSelectFileCommand = new RelayCommand<MediaFileModel>(DeleteSelectFile);
            BatchDeleteFileCommand = new RelayCommand<object>(BatchDeleteFile);
            ItemSelectionChangedCommand = new RelayCommand<object>(ItemSelectionAction);
            ChangeCheckStateCommand = new RelayCommand(ChangeCheckState);
            OpenExportPathCommand = new RelayCommand<object>(OpenExportAction);

            FormatSettingCommand = new RelayCommand<MediaFileModel>(FormatSetting);
            ChangedFormatCommand = new RelayCommand(ChangedFormat);
            StartVideoConvertCommand = new RelayCommand<MediaFileModel>(StartVideoConvert);
            OpenTargetOutPathCommand = new RelayCommand<MediaFileModel>(OpenTargetOutPath);
            PlayVideoCommand = new RelayCommand<MediaFileModel>(PlayTargetFile);
            PlayFileLoadCommand = new RelayCommand<MediaFileModel>(PlayFileLoad);

            EditFileNameCommand = new RelayCommand<MediaFileModel>(EditFileName);
            EditFinishCommand = new RelayCommand<MediaFileModel>(EditFinish);
            AddFloderFileCommand = new RelayCommand(AddFloderFile);
            StopVideoConvertCommand = new RelayCommand<MediaFileModel>(StopVideoConvert);
            DefaultExportPath = VideoConverterConfig.ValueBase.OutputFolder;
            ValueBase.OutputFolderChange += ValueBase_OutputFolderChange;
            ValueBase.UseTheChange += ValueBase_UseTheChange;
        }

        private void ValueBase_UseTheChange()
        {
            // NumberTrials is computed and has no setter, so a change to the stored use count must
            // be announced here for the binding to read it again.
            RaisePropertyChanged("NumberTrials");
        }

        private void ValueBase_OutputFolderChange()
        {
            DefaultExportPath = VideoConverterConfig.ValueBase.OutputFolder;
        }

        /// <summary>
        /// Loads every matching file from the top level of a chosen folder; subfolders are not
        /// searched because EnumerateFiles is called without a search option.
        /// </summary>
        private void AddFloderFile()
        {
            SelectFolderDialog selectFolder = new SelectFolderDialog();
            if (selectFolder.ShowDialog())
            {
                // Allowed extensions for the current ConvertType; a null result means this screen
                // has no folder import, so the command ends without changes.
                List<string> FormatHelp = FileFomatHelper.AudioConvert(ConvertType);
                if (FormatHelp == null)
                {
                    return;
                }
                // Matches on the extension with its dot and ignoring case, e.g. "Track.MP3"
                // matches "mp3" but "notmp3" does not.
                string[] files = Directory.EnumerateFiles(selectFolder.Folder).Where(file => FormatHelp.Any(format => file.EndsWith("." + format, StringComparison.OrdinalIgnoreCase))).ToArray();
                // Not awaited: the command returns while files load, and an exception inside
                // AddFileAsync ends loading of the remaining files without reaching this caller.
                _ = AddFileAsync(files);
            }

        }
        /// <summary>
        /// Loads files one at a time: each row is added at once and then completed after its
        /// metadata probe finishes, so rows show up before their details.
        /// </summary>
        private async Task AddFileAsync(string[] paths)
        {
            foreach (var item in paths)
            {
                // The output format starts as the source's own extension, except for audio
                // extraction, which always starts at mp3.
                MediaFormatItem mediaFormatItem = new MediaFormatItem { Foramt = Path.GetExtension(item).TrimStart('.') };
                MediaFormatItem dedItem = mediaFormatItem;
                if (ConvertType == ConvertType.AudioToExtract)
                {
                    dedItem = new MediaFormatItem { Foramt = "mp3" };
                }
                // Audio is the fallback; extraction and GIF screens treat inputs as video, and the
                // picture screen as pictures.
                MediaType mediaType = MediaType.Audio;
                if (ConvertType == ConvertType.AudioToExtract || ConvertType == ConvertType.VideoToGif)
                {
                    mediaType = MediaType.Video;
                }
                if (ConvertType == ConvertType.PictureToConvert)
                {
                    mediaType = MediaType.Picture;
                }
                // OutFileName defaults to the source name without its extension and is later
                // joined with the output format to build the export path.
                MediaFileModel model = new MediaFileModel
                {
                    FilePath = item,

                    FileName = Path.GetFileName(item),
                    MediaType = mediaType,
                    OutFileName = Path.GetFileNameWithoutExtension(item),
                    FileFormat = Path.GetExtension(item).TrimStart('.').ToUpper(),
                    Size = FFmpeg.Util.FileInfoHelp.ConvertFileSize(new FileInfo(item).Length),
                    MediaFormatItem = dedItem,
                    IsChecked = true
                };
                // Added before probing so the row appears at once; LoadFileState is set to
                // LoadingSuccess only after the probe below succeeds.
                MediaFiles.Add(model);

                if (ConvertType == ConvertType.AudioToExtract || ConvertType == ConvertType.VideoToGif)
                {

                    // The probe is awaited, so the user may remove the row meanwhile; hence the
                    // FileGuid lookup and null check that follow.
                    FFmpeg.Util.VideoInfo videoInfo = await FFmpeg.Util.FFmpegUtil.GetVideoInfo(item);
                    MediaFileModel file = MediaFiles.FirstOrDefault(x => x.FileGuid == model.FileGuid);
                    if (videoInfo != null && file != null)
                    {
                        if (ConvertType == ConvertType.AudioToExtract || ConvertType == ConvertType.VideoToGif)
                        {
                            BitmapImage bitmapImage = await FFmpeg.Util.FFmpegUtil.GetVideoFirstFrame(item);
                            file.FirtFrameBitmap = bitmapImage;
                        }
                        file.Resolution = videoInfo.Resolution;
                        file.Duration = videoInfo.Duration;
                        // The clip covers the whole source by default, from zero to the probed
                        // duration.
                        VideoClipInfo clipInfo = new VideoClipInfo
                        {
                            StartTime = TimeSpan.Zero,
                            EndTime = videoInfo.Duration,
                            StartToEnd = videoInfo.Duration
                        };
                        file.ClipInfo = clipInfo;
                        // A missing bitrate is stored as an empty string rather than null, so the
                        // display and later string work get a non-null value.
                        file.MediaFormatItem.BitRate = string.IsNullOrEmpty(videoInfo.BitRate) ? "" : videoInfo.BitRate;
                        file.MediaFormatItem.SoundQuality = string.IsNullOrEmpty(videoInfo.BitRate) ? "" : videoInfo.BitRate;
                        file.BitRate = string.IsNullOrEmpty(videoInfo.BitRate) ? "" : videoInfo.BitRate;
                        file.LoadFileState = LoadFileState.LoadingSuccess;
                    }
                }
                else if (ConvertType == ConvertType.PictureToConvert)
                {
                    MediaFileModel file = MediaFiles.FirstOrDefault(x => x.FileGuid == model.FileGuid);
                    // FileFormat was upper-cased when the row was built, so lower-casing it here
                    // matches "GIF", "Gif" and so on.
                    if (file.FileFormat.ToLower() == "gif")
                    {
                        using (ImageMagick.MagickImageCollection images = new ImageMagick.MagickImageCollection(item))
                        {
                            // Stored as height then width, e.g. a 1080 high, 1920 wide first frame
                            // gives "1080*1920"; for pictures this string also fills both rate
                            // fields.
                            file.Resolution = images[0].Height.ToString() + "*" + images[0].Width.ToString();

                            file.MediaFormatItem.Foramt= "GIF";
                            file.MediaFormatItem.BitRate = file.Resolution;
                            file.MediaFormatItem.SoundQuality = file.Resolution;
                            file.BitRate = file.Resolution;
                            BitmapImage bitmapImage = await FFmpeg.Util.FFmpegUtil.GetVideoFirstFrame(item);
                            file.FirtFrameBitmap = bitmapImage;
                        }

                    }
                    else
                    {
                        // Reads only the image's basic info, which is enough for its size, instead
                        // of loading a frame collection as the GIF branch does.
                        ImageMagick.MagickImageInfo magickImageInfo = new ImageMagick.MagickImageInfo(item);
                        if (file != null)
                        {
                            file.Resolution = magickImageInfo.Height.ToString()+ "*" + magickImageInfo.Width.ToString();
                            file.MediaFormatItem.BitRate = file.Resolution;
                            file.MediaFormatItem.SoundQuality = file.Resolution;
                            file.BitRate = file.Resolution;
                            BitmapImage bitmapImage = await FFmpeg.Util.FFmpegUtil.GetVideoFirstFrame(item);
                            file.FirtFrameBitmap = bitmapImage;
                        }
                    }

                    file.LoadFileState = LoadFileState.LoadingSuccess;
                }
                else
                {

                    // On a null probe result the row stays in the list but never reaches
                    // LoadingSuccess and gets no duration or clip.
                    FFmpeg.Util.AudioInfo audioInfo = await FFmpeg.Util.FFmpegUtil.GetAudioInfo(item);
                    MediaFileModel file = MediaFiles.FirstOrDefault(x => x.FileGuid == model.FileGuid);
                    if (audioInfo != null && file != null)
                    {
                        file.Resolution = null;
                        file.Duration = audioInfo.Duration;
                        VideoClipInfo clipInfo = new VideoClipInfo
                        {
                            StartTime = TimeSpan.Zero,
                            EndTime = audioInfo.Duration,
                            StartToEnd = audioInfo.Duration
                        };
                        file.ClipInfo = clipInfo;
                        file.MediaFormatItem.BitRate = audioInfo.BitRate;
                        file.BitRate = audioInfo.BitRate;
                        file.LoadFileState = LoadFileState.LoadingSuccess;
                    }
                }

                // Set after every file, since each new row starts checked.
                IsAllChecked = true;

            }

        }

        /// <summary>
        /// Lets the user pick an output format for one row; the picker is always opened with
        /// MediaType.Audio, and a null result leaves the row unchanged.
        /// </summary>
        private void FormatSetting(MediaFileModel model)
        {
            if (model != null)
            {
                MediaFormatItem value = OutFormatHelp.SetOutFormat(MediaType.Audio);
                if (value != null)
                {
                    MediaFileModel file = MediaFiles.FirstOrDefault(x => x.FileGuid == model.FileGuid);
                    if (file != null)
                    {
                        string bit = value.SoundQuality;
                        // The bitrate value is the text before the first 'K', e.g. "320Kbps" gives
                        // "320"; the full text is kept separately as the sound quality.
                        string quaity = value.SoundQuality.Split('K').First();
                        string foramt = value.Foramt;
                        // A format not in either known list falls back to the row's own source
                        // format, so the output keeps its original container.
                        if (!FileFomatHelper.AudioFormats.Contains(value.Foramt.ToLower()) && !FileFomatHelper.MediaFormats.Contains(value.Foramt.ToLower()))
                        {
                            foramt = file.FileFormat;
                        }
                        // Written to the row's current item before that item is replaced below;
                        // the extraction branch still reads that current item's MediaType.
                        file.MediaFormatItem.Foramt = foramt;
                        bool isContine = true;
                        if (ConvertType == ConvertType.AudioToConvert)
                        {

                            // A non-audio choice together with the 原始 marker in its quality text
                            // gets the fixed "48*48" value in both fields.
                            if (value.MediaType != MediaType.Audio)
                            {
                                isContine = false;
                                if (value.SoundQuality.Contains("原始"))
                                {
                                    bit = "48*48";
                                    quaity = "48*48";

                                }


                            }
                            else
                            {
                                // An audio choice with the 原始 marker keeps the source bitrate
                                // probed at load time.
                                if (value.SoundQuality.Contains("原始"))
                                {
                                    bit = file.BitRate;
                                    quaity = file.BitRate;
                                }
                            }
                        }
                        else if (ConvertType == ConvertType.AudioToExtract)
                        {
                            // On the extraction screen, a row whose current item is not video
                            // takes its probed bitrate when the 原始 marker is present; a video row
                            // takes its resolution instead.
                            if (file.MediaFormatItem.MediaType != MediaType.Video)
                            {
                                isContine = false;
                                if (value.SoundQuality.Contains("原始"))
                                {
                                    if (value.SoundQuality.Contains("原始"))
                                    {
                                        bit = file.BitRate;
                                        quaity = file.BitRate;
                                    }
                                }
                            }
                            else
                            {

                                if (value.SoundQuality.Contains("原始") && value.SoundQuality.Contains("原始"))
                                {
                                    bit = file.Resolution;
                                    quaity = file.Resolution;
                                }
                            }
                        }


                        // Both branches build a fresh item from the same values, so the row never
                        // shares an item with the picker's result.
                        if (isContine)
                        {
                            file.MediaFormatItem = new MediaFormatItem
                            {
                                Foramt = foramt,
                                BitRate = quaity,
                                SoundQuality = bit
                            };
                        }
                        else
                        {
                            file.MediaFormatItem = new MediaFormatItem
                            {
                                Foramt = foramt,
                                BitRate = quaity,
                                SoundQuality = bit
                            };
                        }

                    }

                }
            }
        }
        /// <summary>
        /// Applies one picker choice to every row and records it as DefaultFormatItem; a null
        /// picker result changes nothing.
        /// </summary>
        public void ChangedFormat()
        {
            MediaFormatItem value = OutFormatHelp.SetOutFormat(MediaType.Audio);
            if (value != null)
            {
                string bit = value.SoundQuality;
                string quaity = value.SoundQuality.Split('K').First();
                DefaultFormatItem = new MediaFormatItem
                {
                    Foramt = value.Foramt,
                    ForamtIcon = value.ForamtIcon,
                    BitRate = value.SoundQuality.Split('K').First(),
                    SoundQuality = value.SoundQuality
                };
                if (ConvertType == ConvertType.AudioToConvert)
                {

                    // On the audio screen, picking a non-audio format with the 原始 marker leaves
                    // the default with no rates and gives every row the fixed "48*48" value.
                    if (value.MediaType != MediaType.Audio && value.SoundQuality.Contains("原始"))
                    {
                        bit = "48*48";
                        quaity = "48*48";
                        DefaultFormatItem.SoundQuality = null;
                        DefaultFormatItem.BitRate = null;

                    }
                }
                // Each row gets its own format item when the marker is present or the format is
                // unknown; otherwise all rows share DefaultFormatItem.
                foreach (var model in MediaFiles)
                {
                    // The 原始 marker means each row keeps values from its own probe, so a new item
                    // is built per row and filled below.
                    if (value.SoundQuality.Contains("原始"))
                    {
                        MediaFormatItem mediaFormatItem = new MediaFormatItem
                        {
                            Foramt = DefaultFormatItem.Foramt,
                            BitRate = quaity,
                            SoundQuality = bit
                        };
                        model.MediaFormatItem = mediaFormatItem;
                        // The item is already attached to the row, so the field writes below
                        // change the row's values in place.
                        if (ConvertType == ConvertType.AudioToExtract)
                        {
                            if (value.MediaType != MediaType.Video)
                            {
                                mediaFormatItem.BitRate = model.BitRate;
                                mediaFormatItem.SoundQuality = model.BitRate;
                            }
                            else
                            {

                                mediaFormatItem.BitRate = model.Resolution;
                                mediaFormatItem.SoundQuality = model.Resolution;
                            }
                        }
                        else if (ConvertType == ConvertType.AudioToConvert)
                        {
                            // Copies the full picked quality text into the shared default on every
                            // iteration; with several rows the result is the same each time.
                            if (value.MediaType == MediaType.Audio && value.SoundQuality.Contains("原始"))
                            {
                                mediaFormatItem.SoundQuality = model.BitRate;
                                mediaFormatItem.BitRate = model.BitRate;
                                DefaultFormatItem.SoundQuality = bit;
                                DefaultFormatItem.BitRate = bit;
                            }

                        }
                    }
                    else
                    {
                        // An unknown format again falls back to each row's source format, with the
                        // default's rates copied into a per-row item.
                        string foramt = DefaultFormatItem.Foramt;
                        if (!FileFomatHelper.AudioFormats.Contains(value.Foramt.ToLower())
                             && !FileFomatHelper.MediaFormats.Contains(value.Foramt.ToLower()))
                        {

                            foramt = model.FileFormat;
                            model.MediaFormatItem = new MediaFormatItem
                            {
                                Foramt = foramt,
                                BitRate = DefaultFormatItem.BitRate,
                                SoundQuality = DefaultFormatItem.SoundQuality
                            };
                        }
                        else
                        {
                            // The same instance goes to every row here, so a later edit to
                            // DefaultFormatItem fields changes all of these rows at once.
                            model.MediaFormatItem = DefaultFormatItem;
                        }

                    }
                }
            }
        }

        /// <summary>
        /// Opens a multi-select file dialog filtered for the current screen and passes the chosen
        /// paths to AddFile.
        /// </summary>
        private async void AddVideoFile()
        {
            OpenFileDialog openFileDialog = new OpenFileDialog();
            openFileDialog.Multiselect = true;
            // Filter text in the dialog's "description|patterns" form; screen types with no list
            // return an empty string.
            openFileDialog.Filter = GetFileTypeForConverType();
            //加载文件并解析成媒体资源视图
            if (openFileDialog.ShowDialog() == true)
            {

                // AddFile is async void, so this call returns once the first await inside it is
                // reached, while loading goes on.
                AddFile(openFileDialog.FileNames);
            }
        }
        /// <summary>
        /// Public counterpart of AddFileAsync with the same per-file flow, but it probes video with
        /// GetVideoSubInfo, prepares GIF-specific fields, and catches all failures.
        /// </summary>
        public async void AddFile(string[] paths)
        {
            try
            {
                foreach (var item in paths)
                {

                    MediaFormatItem mediaFormatItem = new MediaFormatItem { Foramt = Path.GetExtension(item).TrimStart('.') };
                    MediaFormatItem dedItem = mediaFormatItem;
                    if (ConvertType == ConvertType.AudioToExtract)
                    {
                        dedItem = new MediaFormatItem { Foramt = "mp3" };
                    }
                    MediaType mediaType = MediaType.Audio;
                    if (ConvertType == ConvertType.AudioToExtract || ConvertType == ConvertType.VideoToGif)
                    {
                        mediaType = MediaType.Video;
                    }
                    else if (ConvertType == ConvertType.PictureToConvert)
                    {
                        mediaType = MediaType.Picture;
                    }
                    MediaFileModel model = new MediaFileModel
                    {
                        FilePath = item,

                        FileName = Path.GetFileName(item),
                        MediaType = mediaType,
                        OutFileName = Path.GetFileNameWithoutExtension(item),
                        FileFormat = Path.GetExtension(item).TrimStart('.').ToUpper(),
                        Size = FFmpeg.Util.FileInfoHelp.ConvertFileSize(new FileInfo(item).Length),
                        MediaFormatItem = dedItem,
                        IsChecked = true
                    };

                    MediaFiles.Add(model);
                    if (ConvertType == ConvertType.AudioToExtract || ConvertType == ConvertType.VideoToGif)
                    {
                        // Probes the video; the FileGuid lookup after it covers a row removed
                        // during the await, and a failed probe leaves the row unfilled, as the
                        // audio branch does, so the next file still loads.
                        FFmpeg.Util.VideoInfo videoInfo = await FFmpeg.Util.FFmpegUtil.GetVideoSubInfo(item);
                        MediaFileModel file = MediaFiles.FirstOrDefault(x => x.FileGuid == model.FileGuid);
                        if (videoInfo != null && file != null)
                        {
                            if (ConvertType == ConvertType.AudioToExtract || ConvertType == ConvertType.VideoToGif)
                            {
                                BitmapImage bitmapImage = await FFmpeg.Util.FFmpegUtil.GetVideoFirstFrame(item);
                                file.FirtFrameBitmap = bitmapImage;
                            }

                            file.Resolution = videoInfo.Resolution;
                            file.Duration = videoInfo.Duration;
                            VideoClipInfo clipInfo = new VideoClipInfo
                            {
                                StartTime = TimeSpan.Zero,
                                EndTime = videoInfo.Duration,
                                StartToEnd = videoInfo.Duration
                            };
                            file.ClipInfo = clipInfo;
                            // On the GIF screen the source path and name are also stored as the
                            // original, the output is set to GIF, and the source resolution goes
                            // into the row's BitRate field.
                            if (ConvertType == ConvertType.VideoToGif)
                            {
                                file.OrginFilePath = item;
                                file.OrginFileName = Path.GetFileName(item);
                                file.MediaFormatItem.Foramt = "GIF";
                                file.MediaFormatItem.BitRate = string.IsNullOrEmpty(videoInfo.BitRate) ? "" : videoInfo.BitRate;
                                // A fixed starting size for GIF output; IsGifFormatInfo is cleared
                                // alongside it.
                                file.MediaFormatItem.SoundQuality = "640x360";
                                file.BitRate = string.IsNullOrEmpty(videoInfo.Resolution) ? "" : videoInfo.Resolution;
                                file.IsGifFormatInfo = false;
                            }
                            else
                            {
                                file.MediaFormatItem.BitRate = string.IsNullOrEmpty(videoInfo.BitRate) ? "" : videoInfo.BitRate;
                                file.MediaFormatItem.SoundQuality = string.IsNullOrEmpty(videoInfo.BitRate) ? "" : videoInfo.BitRate;
                                file.BitRate = string.IsNullOrEmpty(videoInfo.BitRate) ? "" : videoInfo.BitRate;
                            }

                            file.LoadFileState = LoadFileState.LoadingSuccess;
                        }
                    }
                    else if (ConvertType == ConvertType.PictureToConvert)
                    {
                        MediaFileModel file = MediaFiles.FirstOrDefault(x => x.FileGuid == model.FileGuid);
                        if (file.FileFormat.ToLower() == "gif")
                        {
                            using (ImageMagick.MagickImageCollection images = new ImageMagick.MagickImageCollection(item))
                            {
                                file.Resolution = images[0].Height.ToString() + "*" + images[0].Width.ToString();
                                file.MediaFormatItem.Foramt =  "GIF";
                                file.MediaFormatItem.BitRate = file.Resolution;
                                file.MediaFormatItem.SoundQuality = file.Resolution;
                                file.BitRate = file.Resolution;
                                BitmapImage bitmapImage = await FFmpeg.Util.FFmpegUtil.GetVideoFirstFrame(item);
                                file.FirtFrameBitmap = bitmapImage;
                            }

                        }
                        else
                        {
                            ImageMagick.MagickImageInfo magickImageInfo = new ImageMagick.MagickImageInfo(item);
                            if (file != null)
                            {
                                file.Resolution = magickImageInfo.Height.ToString() + "*" + magickImageInfo.Width.ToString();

                                file.MediaFormatItem.BitRate = file.Resolution;
                                file.MediaFormatItem.SoundQuality = file.Resolution;
                                file.BitRate = file.Resolution;
                                BitmapImage bitmapImage = await FFmpeg.Util.FFmpegUtil.GetVideoFirstFrame(item);
                                file.FirtFrameBitmap = bitmapImage;
                            }
                        }
                        file.LoadFileState = LoadFileState.LoadingSuccess;
                    }

                    else
                    {

                        FFmpeg.Util.AudioInfo audioInfo = await FFmpeg.Util.FFmpegUtil.GetAudioInfo(item);
                        MediaFileModel file = MediaFiles.FirstOrDefault(x => x.FileGuid == model.FileGuid);
                        if (audioInfo != null && file != null)
                        {
                            file.Resolution = null;
                            file.Duration = audioInfo.Duration;
                            VideoClipInfo clipInfo = new VideoClipInfo
                            {
                                StartTime = TimeSpan.Zero,
                                EndTime = audioInfo.Duration,
                                StartToEnd = audioInfo.Duration
                            };
                            file.ClipInfo = clipInfo;
                            file.MediaFormatItem.BitRate = audioInfo.BitRate;
                            file.BitRate = audioInfo.BitRate;
                            file.LoadFileState = LoadFileState.LoadingSuccess;
                        }
                    }
                }
                // Reached only when every file loaded without an exception.
                IsAllChecked = true;
            }
            catch (Exception)
            {

            }

        }


        /// <summary>
        /// A null argument removes nothing, but the IsAllChecked notification is raised either way;
        /// the stored value itself is not recomputed here.
        /// </summary>
        private void DeleteSelectFile(MediaFileModel mediaFile)
        {
            if (mediaFile != null)
            {

                MediaFiles.Remove(mediaFile);
            }
            RaisePropertyChanged("IsAllChecked");
        }
        /// <summary>
        /// Expects obj to be a list of MediaFileModel rows, such as a list view's selected items.
        /// </summary>
        private void BatchDeleteFile(object obj)
        {
            var selected = obj as System.Collections.IList;
            // Copied to an array first, because if obj is a selection list over MediaFiles it
            // shrinks as rows are removed, and enumerating it while it changes would throw.
            var arr = selected.Cast<MediaFileModel>().ToArray();
            foreach (var item in arr)
            {
                MediaFiles.Remove(item);
            }
            RaisePropertyChanged("IsAllChecked");
        }
        private void ItemSelectionAction(object obj)
        {

            var mediaFile = (MediaFileModel)obj;
            if (mediaFile != null)
            {
                mediaFile.IsChecked = !mediaFile.IsChecked;
                MediaFiles.FirstOrDefault(x => x == mediaFile).IsChecked = !mediaFile.IsChecked;
                // Recomputed from all rows after the toggle; an empty list gives true, since All
                // over no rows is true.
                IsAllChecked = MediaFiles.ToList().All(x => x.IsChecked == true);
            }
        }
        /// <summary>
        /// True as soon as one checked row is found; an empty list gives false.
        /// </summary>
        public bool CalculateIsContainSele()
        {
            bool hasSele = false;
            foreach (var item in MediaFiles)
            {
                if (item.IsChecked == true)
                {
                    hasSele = true;
                    break;
                }
            }
            return hasSele;
        }
        /// <summary>
        /// obj picks the action: the string "0" opens a folder picker to change the output folder,
        /// and any other value opens Explorer on the current folder.
        /// </summary>
        public void OpenExportAction(object obj)
        {
            string type = (string)obj;
            if ("0".Equals(obj))
            {
                CommonOpenFileDialog dialog = new CommonOpenFileDialog();
                dialog.IsFolderPicker = true;
                if (dialog.ShowDialog() == CommonFileDialogResult.Ok)
                {
                    DefaultExportPath = dialog.FileName;
                    // Stores the folder in config and sends a custom report event naming the audio
                    // page and the path change.
                    VideoConverterConfig.ValueBase.SetOutputFolder(DefaultExportPath);
                    TorlaVexHelp.TorlaVexHelp.SendCustomReporty("音频转换", "音频页面", "更换保存路径", "", "");
                }
            }
            else
            {
                if (Directory.Exists(DefaultExportPath))
                {

                    Process process = new Process();
                    process.StartInfo.FileName = "explorer";
                    // Explorer's "/select," switch opens the parent folder with the output folder
                    // highlighted; nothing happens if the folder no longer exists.
                    process.StartInfo.Arguments = "/select," + DefaultExportPath;
                    process.Start();
                }
            }
        }
        /// <summary>
        /// The setter always raises a change, even when the value is the same, so bound check boxes
        /// refresh after deletes and loads.
        /// </summary>
        private bool _isAllChecked;
        public bool IsAllChecked
        {
            get
            {
                return _isAllChecked;
            }
            set
            {
                _isAllChecked = value;
                RaisePropertyChanged("IsAllChecked");
            }
        }
        /// <summary>
        /// Pushes the current IsAllChecked into every row; it relies on the binding having already
        /// written the header check box's new value.
        /// </summary>
        private void ChangeCheckState()
        {
            MediaFiles.ToList().ForEach(x =>
            {
                x.IsChecked = IsAllChecked;
            });
        }


        private void FormatSetting()
        {
            FormatSettingView settingView = new FormatSettingView();
            settingView.ShowDialog();
        }

        /// <summary>
        /// Converts one row, with a trial check for non-VIP users before the start and a result
        /// dialog afterwards; any exception along the way is swallowed.
        /// </summary>
        protected virtual async void StartVideoConvert(MediaFileModel mediaFileModel)
        {
            try
            {
                // Ignores a second start while this row is already converting.
                if (mediaFileModel.ConvertState == ConvertState.Converting)
                {
                    return;
                }
                // A non-VIP use is recorded as soon as the conversion is allowed, before it runs,
                // so a failed conversion still uses up a trial.
                if (!AppManager.Current.Account.User.IsVip)
                {
                    // Below 3 uses the conversion goes ahead; at 3 or more a limit dialog opens
                    // whose action leads to the VIP purchase page, and nothing is converted.
                    if (ValueBase.UseThe < 3)
                    {
                        ValueBase.SetNumberUses();
                    }
                    else
                    {
                        TrialLimitView trialLimitView = new TrialLimitView(LanguageHelper.GetValue("Message9"), () =>
                        {
                            PayHelp.Instance.OpenBuyVipPage("单个转换-开通vip");
                        });
                        trialLimitView.ShowDialog();
                        return;
                    }
                }

                // If AudioConvertTask failed, the row is marked failed and its task is already
                // complete.
                List<Task> tasks = new List<Task> { AudioConvertTask(mediaFileModel) };
                await Task.WhenAll(tasks);
                // VIP users get a result dialog only when the output file exists; non-VIP users
                // get the trial tip only after a completed conversion.
                if (AppManager.Current.Account.User.IsVip)
                {
                    // The dialog title reports success, or one failed file by prefixing "1" to the
                    // failure message.
                    string titles = mediaFileModel.ConvertState == ConvertState.ConvertCompleted ? LanguageHelper.GetValue("BeenSuccessfully") : "1" + LanguageHelper.GetValue("FailedFileConversion");
                    if (File.Exists(mediaFileModel.TransFileExportPath))
                    {
                        SuccessTipView successTipView = new SuccessTipView(LanguageHelper.GetValue("ConversionCompleted"), titles, () =>
                        {
                            Process.Start(mediaFileModel.TransFileExportPath);
                        });
                        successTipView.ShowDialog();
                    }
                }
                else if (mediaFileModel.ConvertState == ConvertState.ConvertCompleted)
                {
                    string tipTrips = "";
                    string tipEvent = "";
                    if (ConvertType == ConvertType.AudioToConvert)
                    {
                        tipTrips = LanguageHelper.GetValue("Message15");
                        tipEvent = "音频转换-开通vip";
                    }
                    else if (ConvertType == ConvertType.AudioToExtract)
                    {
                        tipTrips = LanguageHelper.GetValue("Message16");
                        tipEvent = "音频提取-开通vip";
                    }
                    // Screens other than audio conversion and extraction pass empty title and
                    // event strings.
                    ShowTransFinishTrip(tipTrips, tipEvent, mediaFileModel);
                }
            }
            catch
            {

            }

        }
        /// <summary>
        /// Shows the trial tip dialog; its action opens the converted file, or the default output
        /// folder when no row is given.
        /// </summary>
        public void ShowTransFinishTrip(string titles, string eventLocation, MediaFileModel mediaFileModel = null)
        {
            try
            {
                TrialTipsView trialTipsView = new TrialTipsView(titles, eventLocation, () =>
                {
                    // Process.Start on a file or folder path opens it with its associated program
                    // through the shell.
                    Process.Start(mediaFileModel == null ? DefaultExportPath : mediaFileModel.TransFileExportPath);
                });
                // Owned by the main window so the modal dialog stays above it.
                trialTipsView.Owner = Application.Current.MainWindow;
                trialTipsView.ShowDialog();
            }
            catch (Exception)
            {

            }



        }

        /// <summary>
        /// Opens Explorer with the converted file selected; it does nothing if the file is missing,
        /// and any failure is swallowed.
        /// </summary>
        public void OpenTargetOutPath(MediaFileModel mediaFileModel)
        {
            try
            {
                if (File.Exists(mediaFileModel.TransFileExportPath))
                {
                    string args = string.Format(" /select, {0}", mediaFileModel.TransFileExportPath);
                    Process.Start("Explorer.exe", args);
                }
            }
            catch (Exception)
            {

            }
        }
        /// <summary>
        /// Opens the converted file in its default program; a missing path throws and the catch
        /// swallows it.
        /// </summary>
        public void PlayTargetFile(MediaFileModel mediaFileModel)
        {
            try
            {
                Process.Start(mediaFileModel.TransFileExportPath);
            }
            catch (Exception)
            {

            }

        }

        /// <summary>
        /// Opens the source file, not the output, and only if it still exists.
        /// </summary>
        public void PlayFileLoad(MediaFileModel mediaFileModel)
        {
            try
            {
                if (File.Exists(mediaFileModel.FilePath))
                {
                    Process.Start(mediaFileModel.FilePath);
                }
            }
            catch (Exception)
            {

            }

        }
        /// <summary>
        /// Null is ignored; IsEditing only flips the row into or out of name editing, and
        /// EditFinish below ends it.
        /// </summary>
        public void EditFileName(MediaFileModel mediaFileModel)
        {
            if (mediaFileModel != null)
            {
                mediaFileModel.IsEditing = true;
            }
        }
        public void EditFinish(MediaFileModel mediaFileModel)
        {
            if (mediaFileModel != null)
            {
                mediaFileModel.IsEditing = false;
            }
        }

        /// <summary>
        /// Works out a free export path and starts the ffmpeg run; any exception marks the row
        /// failed and returns a completed task, so the other rows go on.
        /// </summary>
        public Task AudioConvertTask(MediaFileModel mediaFileModel)
        {
            try
            {
                // Output folder plus OutFileName plus the lower-cased format, e.g. "song" with
                // "MP3" gives "<folder>\song.mp3".
                mediaFileModel.TransFileExportPath =Path.Combine(VideoConverterConfig.ValueBase.OutputFolder,mediaFileModel.OutFileName +"."+ mediaFileModel.MediaFormatItem.Foramt.ToLower());

                string exportfile = mediaFileModel.TransFileExportPath;

                // The bare file name is what TransPathUntil receives; the full path is rebuilt
                // from the output folder.
                string fileExtenstion = mediaFileModel.OutFileName + "." + mediaFileModel.MediaFormatItem.Foramt.ToLower();
            
                // A name that is free is used as is; a taken name is replaced with the one
                // ConfigNoExitFileName returns, so an existing file is not overwritten in place.
                if (!File.Exists(exportfile))
                {
                    TransPathUntil.CreatUserRoleFilePath(fileExtenstion);

                }
                else
                {
                    var exportFileNmae = TransPathUntil.ConfigNoExitFileName(fileExtenstion);
                    mediaFileModel.TransFileExportPath = Path.Combine(VideoConverterConfig.ValueBase.OutputFolder, exportFileNmae);


                }
                return ToFFMpegConvert(mediaFileModel);
            }
            catch (Exception)
            {
                ConvertFail(mediaFileModel);
                return Task.CompletedTask;
            }

        }

        /// <summary>
        /// Marks the row as converting, works out the length to process, builds ffmpeg arguments
        /// for the screen and target type, and returns the running command's task.
        /// </summary>
        public Task ToFFMpegConvert(MediaFileModel model)
        {

            model.ConvertState = ConvertState.Converting;

            string dest = model.TransFileExportPath;
            // The full probed duration is the default, and the audio screen uses the clipped span
            // instead; this figure is both passed to the argument builder and used as 100% for
            // progress.
            double totalSeconds = model.Duration.TotalSeconds;
            //转换
            if (ConvertType == ConvertType.AudioToConvert)
            {
                totalSeconds = model.ClipInfo.StartToEnd.TotalSeconds;
            }
            // Non-VIP media longer than 10 seconds is cut to two thirds, e.g. 90 s becomes 60 s; a
            // 9 s file stays whole.
            if (!AppManager.Current.Account.User.IsVip && totalSeconds > 10)
            {
                totalSeconds = totalSeconds * 2.0 / 3;
            }
            string parameter = "";

            //转换
            if (ConvertType == ConvertType.AudioToConvert)
            {


                // The chosen output's media type picks the builder: a video target uses the video
                // argument builder and anything else the audio one.
                if (model.MediaFormatItem.MediaType == MediaType.Video)
                {
                    parameter = ConvertHelp.GetAudioConvertVideoArgram(model, totalSeconds, ConvertType.AudioToConvert);
                }
                else
                {
                    parameter = ConvertHelp.GetAudioConvertArgram(model, totalSeconds, ConvertType);
                }


            }
            //提取
            else if (ConvertType == ConvertType.AudioToExtract)
            {
                if (model.MediaFormatItem.MediaType == MediaType.Video)
                {
                    parameter = ConvertHelp.GetAudioConvertVideoArgram(model, totalSeconds, ConvertType.AudioToExtract);

                }
                else
                {
                    parameter = ConvertHelp.GetAudioConvertArgram(model, totalSeconds, ConvertType);

                }


            }

            // "-progress pipe:1" makes ffmpeg write periodic progress to standard output; the
            // callbacks get elapsed output time with the running process, and the exit code when
            // it ends.
            return FFmpeg.Util.FFmpegUtil.ExecuteFFmpegCommand("-hide_banner -loglevel warning -progress pipe:1 " + parameter, dest,
                (TimeSpan timeSpan, Process process) => UpdateProgress(timeSpan, totalSeconds, model, process),
                 (int code) => ExitProcess(code, model));

        }

        /// <summary>
        /// Called on each progress report; this is also where a stop request takes effect, since
        /// StopVideoConvert only sets the state.
        /// </summary>
        public void UpdateProgress(TimeSpan timeSpan, double totalSeconds, MediaFileModel mediaFile, Process process)
        {
            if (mediaFile.ConvertState == ConvertState.Stop)
            {
                try
                {
                    // Kills ffmpeg and returns the row to waiting with zero progress; a kill that
                    // throws, for example because the process already exited, is ignored.
                    process.Kill();
                    mediaFile.Progress = 0;
                    mediaFile.ConvertState = ConvertState.WaitingConvert;
                }
                catch (Exception)
                {




                }
                return;
            }
            // Elapsed output time over the target length, e.g. 30 s of 60 s gives 50; for a
            // trimmed trial file the target is the shortened length, so it can still reach 100.
            double percentage = timeSpan.TotalSeconds / totalSeconds * 100;
            Console.WriteLine($"处理进度：{percentage:F2}%");
            mediaFile.Progress = percentage;
            // Completion is declared from 99% on, before ffmpeg exits; ExitProcess may then mark
            // it again, and since ConvertSuccess writes the same values both times, that is
            // harmless.
            if (percentage >= 99)
            {
                ConvertSuccess(mediaFile);
            }
        }
        /// <summary>
        /// Exit code 0 means success and any other code means failure; a failure arriving after
        /// success has been marked turns the row into a failed one.
        /// </summary>
        public void ExitProcess(int exitCode, MediaFileModel mediaFile)
        {
            if (exitCode == 0)
            {
                ConvertSuccess(mediaFile);
            }
            else
            {
                ConvertFail(mediaFile);
            }
        }
        /// <summary>
        /// Failure and success both reset progress to 0 and differ only in the final state.
        /// </summary>
        public void ConvertFail(MediaFileModel mediaFile)
        {
            mediaFile.Progress = 0;
            mediaFile.ConvertState = ConvertState.ConvertFail;
        }
        public void ConvertSuccess(MediaFileModel mediaFile)
        {
            mediaFile.Progress = 0;
            mediaFile.ConvertState = ConvertState.ConvertCompleted;
        }
        /// <summary>
        /// Only flags the row; the next progress callback kills the process, so a stop takes effect
        /// on the next report rather than at once.
        /// </summary>
        public void StopVideoConvert(MediaFileModel model)
        {
            if (model != null)
            {
                model.ConvertState = ConvertState.Stop;
                return;
            }
        }

        /// <summary>
        /// Dialog filter per screen; screens with no file list here return an empty string.
        /// </summary>
        public string GetFileTypeForConverType()
        {
            switch (ConvertType)
            {
                case ConvertType.VideoToConvert:
                    return ("All Files|*.mp4;*.wmv;*.avi;*.flv;*.mkv;*.mov;*.mpg;*.mpeg;*.3gp;*.vob");
                case ConvertType.AudioToConvert:
                    return "All Files|*.mp3;*.flac;*.ogg;*.m4a;*.wav;*.kwm;*.xm;*.aac;*.wma;*.amr;*.ape;*.awb;*.cda;*.qy2;*.mid;*.dsf;*.pcm;*.vms;*.ac3;*.oga;*.smp;*.ape";
                case ConvertType.VideoToCompression:
                    return "";
                case ConvertType.VideoToMerge:
                    return "";
                case ConvertType.VideoToGif:
                    return "All Files|*.avi;*.wmv;*.mpg;*.mpeg;*.vob;*.dat;*.3gp;*.mp4;*.mkv;*.rm;*.rmvb;*.mov;*.flv";
                case ConvertType.AudioToExtract:
                    return "All Files|*.mp4;*.wmv;*.avi;*.flv;*.mkv;*.mov;*.mpg;*.mpeg;*.3gp;*.vob";
                case ConvertType.VideoToAddWater:
                    return "";
                case ConvertType.PictureToConvert:
                    return "All Files|*.jpeg;*.jpe;*.jpg;*.png;*.psd;*.tiff;*.bmp;*.odd;*.eps;*.ico";
                default:
                    return "";
            }
        }

        /// <summary>
        /// A plain substring test against the pattern text, so "mp3", ".mp3" and "*.mp3" all match
        /// on the audio screen; types with no list return false.
        /// </summary>
        public bool AccordingTypeToFile(string format)
        {
            bool Judge = false;
            switch (ConvertType)
            {
                case ConvertType.VideoToConvert:

                    break;
                case ConvertType.AudioToConvert:
                    if ("*.mp3;*.flac;*.ogg;*.m4a;*.wav;*.kwm;*.xm;*.aac;*.wma;*.amr;*.ape;*.awb;*.cda;*.qy2;*.mid;*.dsf;*.pcm;*.vms;*.ac3;*.oga;*.smp;*.ape".Contains(format))
                    {
                        return true;
                    }
                    break;
                case ConvertType.VideoToCompression:
                    break;
                case ConvertType.VideoToMerge:
                    break;
                case ConvertType.VideoToGif:
                    if ("*.avi;*.wmv;*.mpg;*.mpeg;*.vob;*.dat;*.3gp;*.mp4;*.mkv;*.rm;*.rmvb;*.mov;*.flv".Contains(format))
                    {
                        return true;
                    }
                    break;
                case ConvertType.AudioToExtract:
                    if ("*.mp4;*.wmv;*.avi;*.flv;*.mkv;*.mov;*.mpg;*.mpeg;*.3gp;*.vob".Contains(format))
                    {
                        return true;
                    }
                    break;
                case ConvertType.VideoToAddWater:
                    break;
                case ConvertType.PictureToConvert:
                    if (".jpeg;*.jpe;*.jpg;*.png;*.psd;*.tiff;*.bmp;*.odd;*.eps;*.ico".Contains(format))
                    {
                        return true;
                    }
                    break;
                default:
                    return Judge;
            }
            return Judge;
        }

        /// <summary>
        /// Starting output format per screen, in upper case; merge, watermark and unknown types get
        /// an item whose format is not set.
        /// </summary>
        public MediaFormatItem GetDefaultFormat()
        {
            switch (ConvertType)
            {
                case ConvertType.VideoToConvert:

                    return new MediaFormatItem { Foramt = "MP4" };
                case ConvertType.AudioToConvert:
                    return new MediaFormatItem { Foramt = "MP3" };
                case ConvertType.VideoToCompression:
                    return new MediaFormatItem { Foramt = "MP4" };
                case ConvertType.VideoToMerge:
                    return new MediaFormatItem { };
                case ConvertType.VideoToGif:
                    return new MediaFormatItem { Foramt = "MP4" };
                case ConvertType.AudioToExtract:
                    return new MediaFormatItem { Foramt = "MP3" };
                case ConvertType.VideoToAddWater:
                    return new MediaFormatItem { };
                case ConvertType.PictureToConvert:
                    return new MediaFormatItem { Foramt = "JPG" };
                default:
                    return new MediaFormatItem { };
            }
        }
     
    }

}
