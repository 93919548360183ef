/*
 * Drives the clip dialog's preview through an FFME MediaElement and holds the user's edits: a crop
 * rectangle, trim start and end, flips, speed, volume and aspect ratio. The crop is kept twice:
 * ClipVideoRect is in preview (view) units and RealRect is in source pixels, linked by the scale
 * factor video size divided by preview size. CurrentMediaFile and MediaElement must be assigned
 * before Loaded, because Loaded sizes the element to the video's aspect ratio, seeds both
 * rectangles, subscribes to playback events and opens the file. The width and height editors go
 * through VerifyInputWidth and VerifyInputHeigth, and UpdateData recomputes the pixel values from
 * the load-time preview size. Close and Sure both close the media and end the dialog, passing
 * false or true to CloseView.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Windows;
using System.Windows.Media;
using Unosquare.FFME.Common;
using VideoConverter.Enums;
using VideoConverter.Help;
using VideoConverter.Language;
using VideoConverter.Model;
using VideoConverter.Mvvm;

namespace VideoConverter.ViewModel
{
    class VideoClipViewModel : ViewModelBase
    {
        #region 属性
        /// <summary>
        /// 是否水平翻转
        /// </summary>
        public bool IsFlippedHorizontally { get; set; }
        /// <summary>
        /// 是否垂直翻转
        /// </summary>
        public bool IsFlippedVertically { get; set; }

        /// <summary>
        /// 屏幕UnosquareFFME视图
        /// </summary>
        public Unosquare.FFME.MediaElement MediaElement { get; set; }
        /// <summary>
        /// 当前的文件
        /// </summary>
        public MediaFileModel CurrentMediaFile { get; set; }

        /// <summary>
        /// 视频可编辑区域的宽度
        /// </summary>
        public double MediaWidth { get { return mediaWidth; } set { Set("MediaWidth", ref mediaWidth, value); } }
        private double mediaWidth;

        /// <summary>
        /// 进度条
        /// </summary>
        public double Progress { get { return progress; } set { Set("Progress", ref progress, value); } }
        private double progress;
        /// <summary>
        /// 当前进程
        /// </summary>
        public Process CurrentProcess { get; set; }

        public System.Windows.Forms.Integration.WindowsFormsHost windowsFormsHost { get; set; }
        /// <summary>
        /// 是否正在编辑宽高
        /// </summary>
        public bool IsEditWH { get { return isEditWH; } set { Set("IsEditWH", ref isEditWH, value); } }
        /// <summary>
        /// While true, the ClipVideoRect setter skips its RealRect recomputation; VerifyInputWidth
        /// and VerifyInputHeigth set it around their own assignment.
        /// </summary>
        private bool isEditWH;
        /// <summary>
        /// 视频区域
        /// </summary>
        public Rect VideoRect { get { return videoRect; } set { Set("VideoRect", ref videoRect, value); } }
        /// <summary>
        /// Snapshot of the full preview area taken in StartFFplay; UpdateData divides by its size
        /// instead of the element's current size.
        /// </summary>
        private Rect videoRect;

        /// <summary>
        /// 裁剪视频的区域
        /// </summary>
        public Rect ClipVideoRect
        {
            get { return clipVideoRect; }
            set
            {
                Set("ClipVideoRect", ref clipVideoRect, value);
                // Recomputes the pixel rectangle only when no typed edit is in progress, both the
                // file and element exist and neither video dimension is zero (their product would
                // be 0).
                if (!IsEditWH && this.CurrentMediaFile != null && this.MediaElement != null && (CurrentMediaFile.VideoWH.Item1 * CurrentMediaFile.VideoWH.Item2 != 0))
                {
                    //UnosquareFFME视图显示缩放比例=视频的宽高/视图的宽高
                    var scaleWidth = CurrentMediaFile.VideoWH.Item1 / MediaElement.Width;
                    // Example: for a 1920x1080 video shown 640x360, both scales are 3, so a clip
                    // of (10,20,320,180) gives a RealRect of (30,60,960,540).
                    var scaleHeigth = CurrentMediaFile.VideoWH.Item2 / MediaElement.Height;

                    //设置真实尺寸大小
                    RealRect = new Rect { X = ClipVideoRect.X * scaleWidth, Y = ClipVideoRect.Y * scaleHeigth, Width = ClipVideoRect.Width * scaleWidth, Height = ClipVideoRect.Height * scaleHeigth };
                    Console.WriteLine("真实宽度变化:" + RealRect.ToString());
                }
            }
        }
        private Rect clipVideoRect;

        /// <summary>
        /// 输出的区域
        /// </summary>
        public Rect RealRect { get { return realRect; } set { Set("RealRect", ref realRect, value); } }
        private Rect realRect;

        /// <summary>
        /// 视频渲染尺寸
        /// </summary>
        public Size VideoWH
        {
            get { return videoWH; }
            set
            {
                Set("VideoWH", ref videoWH, value);
            }
        }
        private Size videoWH;

        /// <summary>
        /// 开始时间
        /// </summary>
        public string StartTime { get { return startTime; } set { Set("StartTime", ref startTime, value); } }
        /// <summary>
        /// Start and end are kept as "hh:mm:ss.fff" strings; StartFFplay resets them to the whole
        /// file and SetPlayPosition overwrites one of them.
        /// </summary>
        private string startTime;
        /// <summary>
        /// 结束时间
        /// </summary>
        public string EndTime { get { return endTime; } set { Set("EndTime", ref endTime, value); } }
        private string endTime;

        /// <summary>
        /// 选择的速度
        /// </summary>
        public double SelectSpeed { get { return selectSpeed; } set { Set("SelectSpeed", ref selectSpeed, value); } }
        /// <summary>
        /// The default of 1 matches the key that SpeedDict labels with the localized "Automatic"
        /// text.
        /// </summary>
        private double selectSpeed = 1;

        /// <summary>
        /// 倍速集合
        /// </summary>
        public Dictionary<double, string> SpeedDict { get; } = new Dictionary<double, string>()
        {
            {0.25,"0.25X" },
            {0.5,"0.5X" },
            {1,LanguageHelper.GetValue("Automatic") },
            {2, "2X"},
            {4,"4X" },
            {8,"8X" },
        };

        /// <summary>
        /// 是否显示音量弹窗
        /// </summary>
        public bool IsShowVolumePopup { get { return isShowVolumePopup; } set { Set("IsShowVolumePopup", ref isShowVolumePopup, value); } }
        private bool isShowVolumePopup;

        /// <summary>
        /// 音量大小
        /// </summary>
        public double Volume
        {
            get { return volume; }
            set
            {
                Set("Volume", ref volume, value);
                if (MediaElement != null)
                {
                    // Volume runs 0 to 100 while the element expects 0 to 1, so 50 becomes 0.5;
                    // nothing is pushed while MediaElement is null.
                    MediaElement.Volume = value / 100;
                }
            }
        }
        private double volume = 100;

        /// <summary>
        /// 比例
        /// </summary>
        public VideoSizeRatio SizeRatio
        {
            get { return sizeRatio; }
            set
            {
                Set("SizeRatio", ref sizeRatio, value);
                // Works on a copy, because the assignment at the end goes back through the
                // ClipVideoRect setter.
                var clipVideoRect = this.ClipVideoRect;
                //宽高为0
                if (clipVideoRect.IsEmpty)
                {
                    return;
                }
                // Both stay 0 when the Default case finds a zero video dimension or no case
                // matches, so the clip collapses to zero size at its current origin.
                double videoRenderWidth = 0, videoRenderHeigth = 0;
                switch (value)
                {
                    //默认
                    case VideoSizeRatio.Default:
                        if ((CurrentMediaFile.VideoWH.Item1 * CurrentMediaFile.VideoWH.Item2 != 0))
                        {
                            // Reducing by the GCD, 1920x1080 becomes 16:9; the fit below uses that
                            // ratio.
                            int gcd = GCD(CurrentMediaFile.VideoWH.Item1, CurrentMediaFile.VideoWH.Item2);
                            var w = CurrentMediaFile.VideoWH.Item1 / gcd;
                            var h = CurrentMediaFile.VideoWH.Item2 / gcd;
                            // Each side is the smaller of the current side and the side the other
                            // one implies, which gives the largest rectangle of that ratio inside
                            // the current one. Example: a 640x360 clip under 16:9 stays 640x360.
                            videoRenderWidth = Math.Min(clipVideoRect.Width, Math.Round(clipVideoRect.Height * (w * 1.0) / h));
                            videoRenderHeigth = Math.Min(clipVideoRect.Height, Math.Round(clipVideoRect.Width * (h * 1.0) / w));
                        }
                        break;
                    //16:9
                    case VideoSizeRatio.SixteenByNine:
                        videoRenderWidth = Math.Min(clipVideoRect.Width, Math.Round(clipVideoRect.Height * (16 * 1.0) / 9));
                        videoRenderHeigth = Math.Min(clipVideoRect.Height, Math.Round(clipVideoRect.Width * (9 * 1.0) / 16));
                        break;
                    //9:16
                    case VideoSizeRatio.NineBySixteen:
                        videoRenderWidth = Math.Min(clipVideoRect.Width, Math.Round(clipVideoRect.Height * (9 * 1.0) / 16));
                        videoRenderHeigth = Math.Min(clipVideoRect.Height, Math.Round(clipVideoRect.Width * (16 * 1.0) / 9));
                        break;
                    //4:3
                    case VideoSizeRatio.FourByThree:
                        // Example: for a 640x360 clip, the width is min(640, round(360*4/3)=480) =
                        // 480 and the height is min(360, round(640*3/4)=480) = 360, so the result
                        // is 480x360.
                        videoRenderWidth = Math.Min(clipVideoRect.Width, Math.Round(clipVideoRect.Height * (4 * 1.0) / 3));
                        videoRenderHeigth = Math.Min(clipVideoRect.Height, Math.Round(clipVideoRect.Width * (3 * 1.0) / 4));
                        break;
                    //3:4
                    case VideoSizeRatio.ThreeByFour:
                        videoRenderWidth = Math.Min(clipVideoRect.Width, Math.Round(clipVideoRect.Height * (3 * 1.0) / 4));
                        videoRenderHeigth = Math.Min(clipVideoRect.Height, Math.Round(clipVideoRect.Width * (4 * 1.0) / 3));
                        break;
                    //1:1
                    case VideoSizeRatio.OneByOne:
                        videoRenderWidth = Math.Min(clipVideoRect.Width, clipVideoRect.Height);
                        videoRenderHeigth = Math.Min(clipVideoRect.Width, clipVideoRect.Height);
                        break;
                }
                // The origin is kept, and assigning through the property recomputes RealRect
                // unless IsEditWH is set.
                this.ClipVideoRect = new Rect(clipVideoRect.X, clipVideoRect.Y, videoRenderWidth, videoRenderHeigth);
            }
        }
        private VideoSizeRatio sizeRatio;
        #endregion

        #region 命令
        /// <summary>
        /// 关闭
        /// </summary>
        public RelayCommand CloseCommand { get; set; }

        /// <summary>
        /// 停止
        /// </summary>
        public RelayCommand StopCommand { get; set; }

        /// <summary>
        /// 播放
        /// </summary>
        public RelayCommand PlayCommand { get; set; }

        /// <summary>
        /// 水平翻转
        /// </summary>
        public RelayCommand HorizontalFlipCommand { get; set; }

        /// <summary>
        /// 垂直翻转
        /// </summary>
        public RelayCommand VerticalFlipCommand { get; set; }

        /// <summary>
        /// 改变音量
        /// </summary>
        public RelayCommand ChangeVolumeCammand { get; set; }

        /// <summary>
        /// 确认
        /// </summary>
        public RelayCommand SureCommand { get; set; }
        #endregion

        public VideoClipViewModel()
        {
            // Binds each command to its private handler; a RelayCommand built here has no
            // can-execute condition.
            StopCommand = new RelayCommand(Stop);
            PlayCommand = new RelayCommand(Play);
            HorizontalFlipCommand = new RelayCommand(HorizontalFlip);
            VerticalFlipCommand = new RelayCommand(VerticalFlip);
            ChangeVolumeCammand = new RelayCommand(ChangeVolume);
            CloseCommand = new RelayCommand(Close);
            SureCommand = new RelayCommand(Sure);
        }

        public override void Loaded(object sender, RoutedEventArgs e)
        {
            base.Loaded(sender, e);
            // StartFFplay is async void, so Loaded returns before the media has finished opening.
            StartFFplay();
        }

        /// <summary>
        /// 求最大公约数 
        /// </summary>
        public static int GCD(int a, int b)
        {
            // Counts down from the smaller argument, so the first common divisor found is the
            // greatest. Example: 1920 and 1080 start at 1080 and stop at 120. If either argument
            // is 0 or negative, the loop does not run or finds nothing and 1 is returned.
            int max = a > b ? b : a, t = 1;
            for (int i = max; i >= 1; i--)
            {
                if (a % i == 0 && b % i == 0)
                {
                    t = i;
                    break;
                }
            }
            return t;
        }
        /// <summary>
        /// 获取视频预览
        /// </summary>
        private async void StartFFplay()
        {
            if (this.CurrentMediaFile != null)
            {
                // Without both video dimensions no scale factor can be formed, so nothing is set
                // up or opened.
                if (!(CurrentMediaFile.VideoWH.Item1 * CurrentMediaFile.VideoWH.Item2 != 0))
                {
                    return;
                }
                StartTime = "00:00:00.000";
                // The end defaults to the full duration; the hh format keeps only the hours part
                // (0 to 23) and drops whole days.
                EndTime = CurrentMediaFile.Duration.ToString(@"hh\:mm\:ss\.fff");
                MediaElement.PositionChanged += MediaElement_PositionChanged;
                MediaElement.MediaEnded += MediaElement_MediaEnded;
                MediaElement.MediaStateChanged += MediaElement_MediaStateChanged;

                // Keeps the element's fixed Height and sets its Width to the video's aspect ratio.
                // Example: Height 360 for 1920x1080 gives 1920*(360/1080) = 640. Height must have
                // been set explicitly, because an unset WPF Height is NaN.
                MediaElement.Width = CurrentMediaFile.VideoWH.Item1 * (MediaElement.Height / CurrentMediaFile.VideoWH.Item2);
                // Going through the setter also fills RealRect; the next line then sets the exact
                // full pixel size so no scaled rounding is left in it.
                ClipVideoRect = new Rect(0, 0, MediaElement.Width, MediaElement.Height);
                RealRect = new Rect(0, 0, CurrentMediaFile.VideoWH.Item1, CurrentMediaFile.VideoWH.Item2);

                VideoRect = ClipVideoRect;

                // The file is opened only after sizing and subscribing, so the first position
                // updates already reach the handlers.
                await MediaElement.Open(new Uri(CurrentMediaFile.FilePath));
            }
        }
        private void MediaElement_MediaStateChanged(object sender, MediaStateChangedEventArgs e)
        {
        }

        private void MediaElement_MediaEnded(object sender, EventArgs e)
        {
            // Rewinds to the start when playback reaches the end.
            MediaElement.Position = new TimeSpan();
        }

        private void MediaElement_PositionChanged(object sender, PositionChangedEventArgs e)
        {
            // Progress is a percentage of the duration. Example: 30 s into a 120 s file gives 25.
            Progress = e.Position.TotalSeconds / CurrentMediaFile.Duration.TotalSeconds * 100;
        }

        /// <summary>
        /// 设置播放的位置,起始位置和终点位置
        /// </summary>
        /// <param name="isStartTime">起点还是终点</param>
        public void SetPlayPosition(bool isStartTime, double progress)
        {
            if (MediaElement != null)
            {
                Progress = progress;
                // Converts the percentage back to time. Example: 25 on a 120 s file seeks to 30 s.
                // The trim string is then formatted from what Position reports after the seek.
                MediaElement.Position = TimeSpan.FromSeconds(progress * CurrentMediaFile.Duration.TotalSeconds / 100);
                if (isStartTime)
                {
                    StartTime = MediaElement.Position.ToString(@"hh\:mm\:ss\.fff");
                }
                else
                {
                    EndTime = MediaElement.Position.ToString(@"hh\:mm\:ss\.fff");
                }
            }
        }

        /// <summary>
        /// 设置播放位置
        /// </summary>
        public void SetPlayPosition(double progress)
        {
            if (MediaElement != null)
            {
                Progress = progress;
                MediaElement.Position = TimeSpan.FromSeconds(progress * CurrentMediaFile.Duration.TotalSeconds / 100);
            }
        }

        /// <summary>
        /// 暂停
        /// </summary>
        private void Stop()
        {
            // Pauses rather than stops, so the position is kept for the next Play.
            MediaElement.Pause();
            Console.WriteLine("停止：" + StartTime + "---" + EndTime);
        }
        /// <summary>
        /// 开始播放
        /// </summary>
        private void Play()
        {
            MediaElement.Play();
            Console.WriteLine("播放：" + StartTime + "---" + EndTime);
        }
        /// <summary>
        /// 水平翻转
        /// </summary>
        private void HorizontalFlip()
        {
            if (MediaElement != null)
            {
                Console.WriteLine("水平翻转:" + MediaElement.LayoutTransform.Value.ToString());
                // Toggles this flag and then rebuilds LayoutTransform from both flags, so an
                // existing vertical flip survives a horizontal one. Because it is a layout
                // transform, the mirrored element is re-measured in layout.
                IsFlippedHorizontally = !IsFlippedHorizontally;
                ScaleTransform scaleTransform = new ScaleTransform(IsFlippedHorizontally ? -1 : 1, 1);
                if (IsFlippedVertically)
                {
                    TransformGroup transforms = new TransformGroup();
                    transforms.Children.Add(scaleTransform);
                    transforms.Children.Add(new ScaleTransform(1, -1));
                    MediaElement.LayoutTransform = transforms;
                }
                else
                {
                    MediaElement.LayoutTransform = scaleTransform;
                }
            }
        }
        /// <summary>
        /// 垂直翻转
        /// </summary>
        private void VerticalFlip()
        {
            if (MediaElement != null)
            {
                Console.WriteLine("垂直翻转:" + MediaElement.LayoutTransform.Value.ToString());
                // Mirrors HorizontalFlip: the transform is rebuilt from both flags so a horizontal
                // flip is preserved.
                IsFlippedVertically = !IsFlippedVertically;
                ScaleTransform scaleTransform = new ScaleTransform(1, IsFlippedVertically ? -1 : 1);
                if (IsFlippedHorizontally)
                {
                    TransformGroup transforms = new TransformGroup();
                    transforms.Children.Add(new ScaleTransform(-1, 1));
                    transforms.Children.Add(scaleTransform);
                    MediaElement.LayoutTransform = transforms;
                }
                else
                {
                    MediaElement.LayoutTransform = scaleTransform;
                }
            }
        }
        /// <summary>
        /// 改变音量
        /// </summary>
        private void ChangeVolume()
        {
            // Only toggles the popup's visibility; the level itself is changed through Volume.
            IsShowVolumePopup = !IsShowVolumePopup;
        }
        /// <summary>
        /// 检验输入的宽度是否合法
        /// </summary>
        public bool VerifyInputWidth(int width)
        {
            if (this.CurrentMediaFile != null)
            {
                //UnosquareFFME视图显示缩放比例=视频的宽高/视图的宽高
                var scaleWidth = CurrentMediaFile.VideoWH.Item1 / MediaElement.Width;
                // The width is in source pixels, so it is checked against the clip's left edge
                // converted to pixels. Example: with X 100 and scale 3, 300 + 1700 = 2000 exceeds
                // 1920 and false is returned with nothing changed.
                if (ClipVideoRect.X * scaleWidth + width <= CurrentMediaFile.VideoWH.Item1)
                {
                    // The accepted width is stored in view units (width / scale). IsEditWH
                    // suppresses the setter's RealRect update, so RealRect keeps its old value
                    // until UpdateData runs.
                    IsEditWH = true;
                    ClipVideoRect = new Rect { X = ClipVideoRect.X, Y = ClipVideoRect.Y, Width = width / scaleWidth, Height = ClipVideoRect.Height };
                    IsEditWH = false;
                    Console.WriteLine("输入后的值变化:" + ClipVideoRect.ToString());
                    Console.WriteLine("输入后的真实值变化:" + RealRect.ToString());
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// 检验输入的高度是否合法
        /// </summary>
        public bool VerifyInputHeigth(int heigth)
        {
            if (this.CurrentMediaFile != null)
            {
                //UnosquareFFME视图显示缩放比例=视频的宽高/视图的宽高
                var scaleHeigth = CurrentMediaFile.VideoWH.Item2 / MediaElement.Height;
                // Same check as VerifyInputWidth, applied to the top edge, the height and the
                // video height.
                if (ClipVideoRect.Y * scaleHeigth + heigth <= CurrentMediaFile.VideoWH.Item2)
                {
                    IsEditWH = true;
                    ClipVideoRect = new Rect { X = ClipVideoRect.X, Y = ClipVideoRect.Y, Width = ClipVideoRect.Width, Height = heigth / scaleHeigth };
                    IsEditWH = false;
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// 更新数据
        /// </summary>
        public void UpdateData()
        {
            if ((CurrentMediaFile.VideoWH.Item1 * CurrentMediaFile.VideoWH.Item2 != 0))
            {
                //UnosquareFFME视图显示缩放比例
                var scaleWidth = CurrentMediaFile.VideoWH.Item1 / VideoRect.Width;
                var scaleHeigth = CurrentMediaFile.VideoWH.Item2 / VideoRect.Height;

                //设置真实尺寸大小
                RealRect = new Rect { X = ClipVideoRect.X * scaleWidth, Y = ClipVideoRect.Y * scaleHeigth, Width = ClipVideoRect.Width * scaleWidth, Height = ClipVideoRect.Height * scaleHeigth };
                VideoWH = new Size { Width = ClipVideoRect.Width * scaleWidth, Height = ClipVideoRect.Height * scaleHeigth };
            }
        }
        /// <summary>
        /// 输入时间改变
        /// </summary>
        private void TimeInputCompleted()
        {
            MediaElement.Position = TimeConvert.ConvertFormattedTimeToTimeSpan(StartTime);
        }

        private void Close()
        {
            // The media is closed before the view so playback stops; Sure does the same but passes
            // true to CloseView.
            MediaElement.Close();
            CloseView(false);
        }
        private void Sure()
        {
            MediaElement.Close();
            CloseView(true);
        }
    }
}
