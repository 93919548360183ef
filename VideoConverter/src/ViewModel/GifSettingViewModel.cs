/*
 * Runs the GIF clip editor: on load it reads the source resolution, sizes the player to that
 * aspect ratio at its set height, opens the file and tracks playback as a percentage. A crop box
 * in display units (ClipVideoRect) is scaled by width and height ratios into source pixels
 * (RealRect). Width and height input checks trim the box at the frame edge. Each added clip packs
 * the times, quality, frame rate, speed, crop and output size into a MediaFileModel. On confirm
 * the list goes to the open GifSettingView and the player is closed. MediaElement and
 * CurrentMediaFile must be set before Loaded runs.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics;
using System.Windows;
using System.Windows.Forms.Integration;
using System.Windows.Media;
using Unosquare.FFME;
using Unosquare.FFME.Common;
using VideoConverter.Enums;
using VideoConverter.Help;
using VideoConverter.Model;
using VideoConverter.Mvvm;
using VideoConverter.View;

namespace VideoConverter.ViewModel
{
    /// <summary>
    /// Its state is shared between the player events, the crop box bindings and the public
    /// input-check methods that the view calls.
    /// </summary>
    public class GifSettingViewModel : ViewModelBase
    {
        /// <summary>
        /// 播放器
        /// </summary>
        public MediaElement MediaElement { get; set; }
        /// <summary>
        /// The source file: Resolution sizes the player, VideoWH gives the source pixel size for
        /// every ratio, and Duration sets the time scale and progress.
        /// </summary>
        public MediaFileModel CurrentMediaFile { get; set; }
        private double mediaWidth = 600;
        public double MediaWidth { get { return mediaWidth; } set { this.Set(ref mediaWidth, value); } }
        private double mediaHeight = 360;
        public double MediaHeight { get { return mediaHeight; } set { this.Set(ref mediaHeight, value); } }


        /// <summary>
        /// 播放暂停
        /// </summary>
        private bool isPlaying = true;
        /// <summary>
        /// Starts as true; Play toggles it, and it decides whether playback positions update
        /// Progress.
        /// </summary>
        public bool IsPlaying { get { return isPlaying; } set { this.Set(ref isPlaying, value); } }
        private bool isFlippedHorizontally;
        private bool isFlippedVertically;
        private bool isTextBoxChange = false;
        public bool IsTextBoxChange
        {
            get { return isTextBoxChange; }
            set { this.Set(ref isTextBoxChange, value); }
        }
        private double progress;
        /// <summary>
        /// Playback position as a percent of the duration, 0 to 100; 30 s into a 120 s file gives
        /// 25, and SetPlayPosition turns it back into a time.
        /// </summary>
        public double Progress
        {
            get { return progress; }
            set { this.Set(ref progress, value); }
        }

        private Size videoWH;
        /// <summary>
        /// Set by UpdateData to the crop size in source pixels.
        /// </summary>
        public Size VideoWH { get { return videoWH; } set { this.Set(ref videoWH, value); } }


        /// <summary>
        /// 裁剪
        /// </summary>
        public Process CurrentProcess { get; set; }
        /// <summary>
        /// 预览（弃用）
        /// </summary>
        public WindowsFormsHost windowsFormsHost { get; set; }
        //控件真实值
        private Rect videoRect;
        /// <summary>
        /// The full picture in display units, set once in StartFFplay to the first crop box;
        /// UpdateData divides by its size.
        /// </summary>
        public Rect VideoRect
        {
            get { return videoRect; }
            set { this.Set(ref videoRect, value); }
        }

        //用户输入是否要改变鼠标位置
        private bool isEditWH;
        /// <summary>
        /// While true, the ClipVideoRect setter does not recompute RealRect; the Verify methods set
        /// it around their own assignments.
        /// </summary>
        public bool IsEditWH
        {
            get { return isEditWH; }
            set { this.Set(ref isEditWH, value); }
        }

        //显示的 裁剪框位置
        private Rect clipVideoRect;
        /// <summary>
        /// The crop box in display units, bound to the on-screen selector.
        /// </summary>
        public Rect ClipVideoRect
        {
            get { return clipVideoRect; }
            set
            {
                // Outside input edits, every new display box is scaled into source pixels: with a
                // 1920x1080 source shown at 640x360 both ratios are 3, so (100,50,200,100) becomes
                // (300,150,600,300).
                this.Set(ref clipVideoRect, value);
                if (!IsEditWH)
                {
                    // Needs the player, the file and a nonzero source area; a zero width or height
                    // would make the ratios zero.
                    if (CurrentMediaFile != null && MediaElement != null && CurrentMediaFile.VideoWH.Item1 * CurrentMediaFile.VideoWH.Item2 != 0)
                    {
                        double virtualWRatio = CurrentMediaFile.VideoWH.Item1 / MediaElement.Width;
                        double virtualHRatio = CurrentMediaFile.VideoWH.Item2 / MediaElement.Height;
                        RealRect = new Rect()
                        {
                            X = ClipVideoRect.X * virtualWRatio,
                            Y = ClipVideoRect.Y * virtualHRatio,
                            Width = ClipVideoRect.Width * virtualWRatio,
                            Height = ClipVideoRect.Height * virtualHRatio,
                        };
                        Console.WriteLine("真实宽度变化:" + RealRect.ToString());
                    }
                }
            }
        }

        //计算后的 输入的 裁剪框位置
        private Rect realRect;
        /// <summary>
        /// The crop in source pixels, handed to ConvertHelp when a clip is added.
        /// </summary>
        public Rect RealRect
        {
            get { return realRect; }
            set { this.Set(ref realRect, value); }
        }

        //输出视频裁剪大小 裁剪后的真实位置
        private Rect outrealRect;
        /// <summary>
        /// The output size; only its width and height are used, as the GIF dimensions in
        /// AddPartAction.
        /// </summary>
        public Rect OutRealRect
        {
            get { return outrealRect; }
            set { this.Set(ref outrealRect, value); }
        }

        //输出视频裁剪原始大小 裁剪后的真实位置
        private Rect outOrgrealRect;
        /// <summary>
        /// The source size, captured once the file is open; LimitResolutionInput uses it as the
        /// upper bound.
        /// </summary>
        public Rect OutOrgRealRect
        {
            get { return outOrgrealRect; }
            set { this.Set(ref outOrgrealRect, value); }
        }

        //开始时间
        private TimeSpan startTime;
        /// <summary>
        /// Zero until SetPlayPosition(true) stores the current player position.
        /// </summary>
        public TimeSpan StartTime { get { return startTime; } set { this.Set(ref startTime, value); } }

        //结束时间
        private TimeSpan endTime;
        /// <summary>
        /// Set to the whole duration on load, then moved by SetPlayPosition(false).
        /// </summary>
        public TimeSpan EndTime { get { return endTime; } set { this.Set(ref endTime, value); } }

        //视频质量
        private GifConvertQualityType qualityType;
        /// <summary>
        /// Auto-property without change notification; the field above it is not used by it.
        /// </summary>
        public GifConvertQualityType QualityType { get; set; }

        //帧率
        private RateEnum rateGifEnum;
        public RateEnum RateGifEnum { get { return rateGifEnum; } set { this.Set(ref rateGifEnum, value); } }

        //倍速
        private SpeedGifEnum speedSeleGifEnum;
        public SpeedGifEnum SpeedSeleGifEnum { get { return speedSeleGifEnum; } set { this.Set(ref speedSeleGifEnum, value); } }


        //音量
        private double voiceVolume = 1;          //音量值
        /// <summary>
        /// Sets the player volume to value / 100, so 50 gives 0.5; MediaElement must already exist.
        /// </summary>
        public double VoiceVolume
        {
            get { return voiceVolume; }
            set
            {
                this.Set(ref voiceVolume, value);
                MediaElement.Volume = value / 100d;
            }
        }
        private bool isShowVoice;
        public bool IsShowVoice
        {
            get { return isShowVoice; }
            set { this.Set(ref isShowVoice, value); }
        }
        /// <summary>
        /// Starts at 100, which maps to full volume 1.0 once set; 75 gives 0.75.
        /// </summary>
        private double sliderValue = 100; //音量滑块值
        public double SliderValue
        {
            get { return sliderValue; }
            set
            {
                this.Set(ref sliderValue, value);
                MediaElement.Volume = value / 100;
            }
        }
        //关闭编辑
        public RelayCommand CloseCommand { get; set; }
        //暂停
        public RelayCommand StopCommand { get; set; }
        //播放
        public RelayCommand PlayCommand { get; set; }
        //水平翻转
        public RelayCommand HorizontalFlipCommand { get; set; }
        //垂直翻转
        public RelayCommand VerticalFlipCommand { get; set; }
        //确认
        public RelayCommand SureCommand { get; set; }
        //关闭打开声音
        public RelayCommand OpenVolumeCammand { get; set; }

        //片段列表
        public ObservableCollection<MediaFileModel> ClipFileItems { get; set; } = new ObservableCollection<MediaFileModel>();
        //添加片段
        public RelayCommand AddPartCommand { get; set; }
        //修改文件名
        public RelayCommand<MediaFileModel> EditFileNameCommand { get; set; }
        //完成修改文件名
        public RelayCommand<MediaFileModel> EditFinishCommand { get; set; }
        //删除单个item
        public RelayCommand<MediaFileModel> FiltDeletCommand { get; set; }
        //清空列表
        public RelayCommand ClearAllPartCommand { get; set; }

        /// <summary>
        /// 获取视频宽高
        /// </summary>
        /// <param name="resolution"></param>
        /// <param name="charStr"></param>
        /// <returns></returns>
        private Tuple<int, int> GetVideoWidhtAndHeight(string resolution, char charStr = 'x')
        {
            // Splits text like "1920x1080" into (1920, 1080); if the width part is not a number
            // the result is (0, 0), and if only the height fails it is (width, 0), which callers
            // reject because the product is 0.
            string[] vs = resolution.Split(charStr);
            int width = 0; int heigth = 0;
            if (vs != null && vs.Length > 1)
            {
                if (int.TryParse(vs[0], out width))
                {
                    int.TryParse(vs[1], out heigth);
                    return new Tuple<int, int>(width, heigth);
                }
            }
            return new Tuple<int, int>(width, heigth);
        }
        /// <summary>
        /// Binds each command to its handler; the player and file are assigned later from outside.
        /// </summary>
        public GifSettingViewModel()
        {
            StopCommand = new RelayCommand(Stop);
            PlayCommand = new RelayCommand(Play);
            HorizontalFlipCommand = new RelayCommand(HorizontalFlip);
            VerticalFlipCommand = new RelayCommand(VerticalFlip);
            CloseCommand = new RelayCommand(Close);

            SureCommand = new RelayCommand(Sure);

            OpenVolumeCammand = new RelayCommand(OpenVolume);

            AddPartCommand = new RelayCommand(AddPartAction);
            EditFileNameCommand = new RelayCommand<MediaFileModel>(EditFileName);
            EditFinishCommand = new RelayCommand<MediaFileModel>(EditFinish);
            FiltDeletCommand = new RelayCommand<MediaFileModel>(FiltDelet);
            ClearAllPartCommand = new RelayCommand(ClearAllPart);

        }
        public override void Loaded(object sender, RoutedEventArgs e)
        {
            base.Loaded(sender, e);
            // Runs async void, so Loaded returns before the file has opened.
            StartFFplay();
        }
        /// <summary>
        /// 打开Media
        /// </summary>
        private async void StartFFplay()
        {
            // With no file or an unreadable resolution nothing is set up, so times and rects keep
            // their defaults.
            if (CurrentMediaFile != null)
            {
                var vs = GetVideoWidhtAndHeight(CurrentMediaFile.Resolution);
                if (vs.Item1 * vs.Item2 > 0)
                {
                    EndTime = CurrentMediaFile.Duration;
                    // The view's time scale is given in milliseconds.
                    GetCurrentWindow().SetTimeScale(CurrentMediaFile.Duration.TotalMilliseconds);
                    // Subscribed before Open, so position changes from the first playback onward
                    // reach the handler.
                    MediaElement.PositionChanged += MediaElement_PositionChanged;
                    // Keeps the aspect ratio at the fixed player height: 1920x1080 at height 360
                    // gives width 1920 * (360 / 1080) = 640.
                    MediaElement.Width = vs.Item1 * (MediaElement.Height / vs.Item2);
                    // The crop starts as the whole picture, both in display units and in source
                    // pixels.
                    ClipVideoRect = new Rect(0, 0, MediaElement.Width, MediaElement.Height);
                    RealRect = new Rect(0, 0, vs.Item1, vs.Item2);
                    VideoRect = ClipVideoRect;
                    // The output rects below are set only once the open completes.
                    await MediaElement.Open(new Uri(CurrentMediaFile.FilePath));
                    OutOrgRealRect = RealRect;
                    OutRealRect = RealRect;
                }
            }
        }
        /// <summary>
        /// 播放状态发生改变
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void MediaElement_PositionChanged(object sender, PositionChangedEventArgs e)
        {
            // Progress follows playback only while IsPlaying is true.
            if (IsPlaying)
            {
                Progress = (e.Position.TotalSeconds) / CurrentMediaFile.Duration.TotalSeconds * 100;
                // At or past the end, Progress goes back to 0, the player seeks to the start and
                // pauses.
                if (Progress >= 100)
                {
                    Progress = 0;
                    MediaElement.Position = TimeSpan.FromSeconds(Progress * CurrentMediaFile.Duration.TotalSeconds / 100);
                    Stop();
                }
            }
        }

        /// <summary>
        /// 设置播放位置
        /// </summary>
        public void SetPlayPosition(bool isStartTime)
        {
            // Converts the current Progress back to a time, seeks there and stores it as the start
            // or the end; with Progress 25 on a 120 s file that is 30 s. IsPlaying is set to true
            // in both branches without calling Play.
            if (MediaElement != null)
            {
                MediaElement.Position = TimeSpan.FromSeconds(Progress * CurrentMediaFile.Duration.TotalSeconds / 100);
                if (isStartTime)
                {
                    IsPlaying = true;
                    StartTime = MediaElement.Position;
                }
                else
                {
                    IsPlaying = true;
                    EndTime = MediaElement.Position;
                }
            }
        }

        /// <summary>
        /// 停止播放
        /// </summary>
        private void Stop()
        {
            // Pauses and clears IsPlaying, so the next Play call starts playback.
            IsPlaying = false;
            this.MediaElement.Pause();
        }
        /// <summary>
        /// 播放
        /// </summary>
        public void Play()
        {
            // One command toggles between pause and play, based on IsPlaying.
            if (IsPlaying)
            {
                IsPlaying = false;
                this.MediaElement.Pause();
            }
            else
            {
                IsPlaying = true;
                MediaElement.Play();
            }
        }
        /// <summary>
        /// 水平翻转
        /// </summary>
        private void HorizontalFlip()
        {
            if (this.MediaElement != null)
            {
                Console.WriteLine("水平翻转:" + MediaElement.LayoutTransform.Value.ToString());
                // LayoutTransform is replaced on each flip, so the vertical flag is applied again
                // in a group; setting only the horizontal scale would undo an earlier vertical
                // flip.
                isFlippedHorizontally = !isFlippedHorizontally;
                ScaleTransform scaleTransform = new ScaleTransform(isFlippedHorizontally ? -1 : 1, 1);
                if (isFlippedVertically)
                {
                    TransformGroup transform = new TransformGroup();
                    transform.Children.Add(scaleTransform);
                    transform.Children.Add(new ScaleTransform(1, -1));
                    this.MediaElement.LayoutTransform = transform;
                }
                else
                {
                    this.MediaElement.LayoutTransform = scaleTransform;
                }
            }
        }

        /// <summary>
        /// 垂直翻转
        /// </summary>
        private void VerticalFlip()
        {
            if (this.MediaElement != null)
            {
                Console.WriteLine("垂直翻转:" + MediaElement.LayoutTransform.Value.ToString());
                // Mirrors HorizontalFlip: it rebuilds the horizontal mirror from its flag so both
                // flips survive.
                isFlippedVertically = !isFlippedVertically;
                ScaleTransform scaleTransform = new ScaleTransform(1, isFlippedVertically ? -1 : 1);
                if (isFlippedHorizontally)
                {
                    TransformGroup transform = new TransformGroup();
                    transform.Children.Add(new ScaleTransform(-1, 1));
                    transform.Children.Add(scaleTransform);
                    this.MediaElement.LayoutTransform = transform;
                }
                else
                {
                    this.MediaElement.LayoutTransform = scaleTransform;
                }

            }
        }
        /// <summary>
        /// 关闭
        /// </summary>
        private void Close()
        {
            // Closes the player before closing the view, without handing any clips back.
            MediaElement.Close();
            CloseView(true);
        }


        /// <summary>
        /// 确认修改视频片段
        /// </summary>
        private void Sure()
        {
            //传片段
            if (ClipFileItems.Count > 0)
            {
                // The clips are copied into a plain list and passed only when there is at least
                // one; with none, the dialog just closes.
                List<MediaFileModel> mediaFiles = new List<MediaFileModel>(); ;
                foreach (var item in ClipFileItems)
                {
                    mediaFiles.Add(item);
                }
                GetCurrentWindow().GetClipData(mediaFiles);
            }
            MediaElement.Close();
            CloseView(true);
        }

        /// <summary>
        /// 打开音量调节
        /// </summary>
        private void OpenVolume()
        {
            // Shows or hides the volume control.
            IsShowVoice = !IsShowVoice;
        }

        /// <summary>
        /// 加入片段
        /// </summary>
        private void AddPartAction()
        {
            // Builds one clip from the current times, quality, frame rate, speed, source crop and
            // output size; the existing list is passed in too.
            MediaFileModel mediaFileModel = ConvertHelp.ConfigVideoGifModel(CurrentMediaFile, ClipFileItems, StartTime, EndTime, QualityType, RateGifEnum, SpeedSeleGifEnum, RealRect, OutRealRect.Width, OutRealRect.Height);
            ClipFileItems.Add(mediaFileModel);
        }
        /// <summary>
        /// 进入修改名称
        /// </summary>
        /// <param name="mediaFileModel"></param>
        private void EditFileName(MediaFileModel mediaFileModel)
        {
            // Switches the clip's name field in or out of edit mode.
            mediaFileModel.GifFormatInfo.IsEditer = !mediaFileModel.GifFormatInfo.IsEditer;
        }
        /// <summary>
        /// 完成编辑命名
        /// </summary>
        /// <param name="mediaFileModel"></param>
        private void EditFinish(MediaFileModel mediaFileModel)
        {
            // Always leaves edit mode, whatever the state was before.
            mediaFileModel.GifFormatInfo.IsEditer = false;
        }

        /// <summary>
        /// 删除单个
        /// </summary>
        /// <param name="mediaFileModel"></param>
        private void FiltDelet(MediaFileModel mediaFileModel)
        {
            try
            {
                // Remove leaves the list unchanged if the item is not in it, and any exception is
                // ignored.
                if (ClipFileItems.Count > 0)
                {
                    ClipFileItems.Remove(mediaFileModel);
                }
            }
            catch (Exception) { }
          
        }
        private void ClearAllPart()
        {
            try
            {
                if (ClipFileItems.Count > 0)
                {
                    // Empties the clip list; any exception is ignored.
                    ClipFileItems.Clear();
                }
            }
            catch (Exception) { }
         
        }


        /// <summary>
        /// 验证cliprectW的输入值
        /// </summary>
        /// <param name="width"></param>
        /// <returns></returns>
        public bool VerifyInputWidth(int width, bool IsInput = false)
        {

            // Takes a width in source pixels and checks it against the source width from the box's
            // left edge. With ratio 3 and X 100 (300 px), 1700 gives 2000 > 1920, so the box is
            // cut to 1620 px (540 display) and false is returned. An input of 600 sets the width
            // to 200 and returns true. IsEditWH is set around both, so RealRect is not recomputed
            // here.
            if (CurrentMediaFile != null)
            {
                double virtualWRatio = CurrentMediaFile.VideoWH.Item1 / MediaElement.Width;
                if (ClipVideoRect.X * virtualWRatio + width > CurrentMediaFile.VideoWH.Item1)//如果输入的宽度超过了视频宽度
                {
                    double virtualWidth = (CurrentMediaFile.VideoWH.Item1 - ClipVideoRect.X * virtualWRatio);
                    IsEditWH = true;
                    this.ClipVideoRect = new Rect()
                    {
                        X = this.ClipVideoRect.X,
                        Y = this.ClipVideoRect.Y,
                        Width = (virtualWidth) / virtualWRatio,
                        Height = this.ClipVideoRect.Height
                    };
                    IsEditWH = false;
                    Console.WriteLine("输入后的值变化:" + ClipVideoRect.ToString());
                    Console.WriteLine("输入后的真实值变化:" + RealRect.ToString());
                    return false;
                }
                else
                {
                    IsEditWH = true;
                    this.ClipVideoRect = new Rect()
                    {
                        X = this.ClipVideoRect.X,
                        Y = this.ClipVideoRect.Y,
                        Width = width / virtualWRatio,
                        Height = this.ClipVideoRect.Height
                    };
                    IsEditWH = false;
                    Console.WriteLine("输入后的值变化:" + ClipVideoRect.ToString());
                    Console.WriteLine("输入后的真实值变化:" + RealRect.ToString());
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// 限制选框调节范围 包括输入
        /// </summary>
        /// <param name="width"></param>
        /// <returns></returns>
        public string LimitWidthReturnWidth(int width)
        {

            // Same edge check as VerifyInputWidth but without IsEditWH, so the setter also updates
            // RealRect; it returns the width that was kept, such as "1620" in that example.
            if (CurrentMediaFile != null)
            {
                double virtualWRatio = CurrentMediaFile.VideoWH.Item1 / MediaElement.Width;
                if (ClipVideoRect.X * virtualWRatio + width > CurrentMediaFile.VideoWH.Item1)//如果输入的宽度超过了视频宽度
                {
                    double virtualWidth = (CurrentMediaFile.VideoWH.Item1 - ClipVideoRect.X * virtualWRatio);
                    this.ClipVideoRect = new Rect()
                    {
                        X = this.ClipVideoRect.X,
                        Y = this.ClipVideoRect.Y,
                        Width = (virtualWidth) / virtualWRatio,
                        Height = this.ClipVideoRect.Height
                    };
                    width = (int)virtualWidth;
                }
            }
            return width.ToString();
        }
        /// <summary>
        /// 验证高度输入
        /// </summary>
        /// <param name="heigth"></param>
        /// <returns></returns>
        public bool VerifyInputHeigth(int heigth)
        {

            // Height version of VerifyInputWidth: with a 1080 source at 360 display (ratio 3) and
            // Y 50 (150 px), 1000 gives 1150 > 1080, so the box gets 930 px (310 display) and
            // false; 600 fits, giving height 200 and true. RealRect is not recomputed in either
            // case.
            if (CurrentMediaFile != null)
            {
                double virtualHRatio = CurrentMediaFile.VideoWH.Item2 / MediaElement.Height;

                if (ClipVideoRect.Y * virtualHRatio + heigth <= CurrentMediaFile.VideoWH.Item2)//如果输入的高度没有超过视频高度
                {
                    IsEditWH = true;
                    this.ClipVideoRect = new Rect()
                    {
                        X = this.ClipVideoRect.X,
                        Y = this.ClipVideoRect.Y,
                        Width = this.ClipVideoRect.Width,
                        Height = heigth / virtualHRatio
                    };
                    IsEditWH = false;
                    return true;
                }
                else
                {
                    double virtualHeight = (CurrentMediaFile.VideoWH.Item2 - ClipVideoRect.Y * virtualHRatio);
                    IsEditWH = true;
                    this.ClipVideoRect = new Rect()
                    {
                        X = this.ClipVideoRect.X,
                        Y = this.ClipVideoRect.Y,
                        Width = (ClipVideoRect.Width),
                        Height = virtualHeight / virtualHRatio
                    };

                    heigth = (int)virtualHeight;
                    IsEditWH = false;
                    Console.WriteLine("输入后的值变化:" + ClipVideoRect.ToString());
                    Console.WriteLine("输入后的真实值变化:" + RealRect.ToString());
                    return false;
                }
            }
            return false;
        }
        /// <summary>
        /// 限制输入高度
        /// </summary>
        /// <param name="height"></param>
        /// <returns></returns>
        public string LimitHeightReturnHeight(int height)
        {

            // Height version of LimitWidthReturnWidth: it trims the box to the bottom edge, lets
            // the setter update RealRect and returns the height that was kept.
            if (CurrentMediaFile != null)
            {
                double virtualHRatio = CurrentMediaFile.VideoWH.Item2 / MediaElement.Height;
                if (ClipVideoRect.Y * virtualHRatio + height > CurrentMediaFile.VideoWH.Item2)//如果输入的高度超过了视频高度
                {
                    double virtualHeight = (CurrentMediaFile.VideoWH.Item2 - ClipVideoRect.Y * virtualHRatio);
                    this.ClipVideoRect = new Rect()
                    {
                        X = this.ClipVideoRect.X,
                        Y = this.ClipVideoRect.Y,
                        Width = this.ClipVideoRect.Width,
                        Height = virtualHeight / virtualHRatio
                    };
                    height = (int)virtualHeight;
                }
            }
            return height.ToString();
        }

        /// <summary>
        /// 输入域遭遇是否大于源文件输入防止大了视频文件额
        /// </summary>
        /// <param name="value"></param>
        /// <param name="isW"></param>
        /// <returns></returns>
        public string LimitResolutionInput(string value, bool isW = false)
        {
            // An empty value counts as "0", and the value is capped at the source width or height;
            // text that is not a number makes Double.Parse throw.
            if (string.IsNullOrEmpty(value))
            {
                value = "0";
            }
            if (isW)
            {
                if (OutOrgRealRect.Width < Double.Parse(value))
                {
                    return OutOrgRealRect.Width.ToString();
                }
                else
                {
                    return value;
                }
            }
            else
            {
                if (OutOrgRealRect.Height < Double.Parse(value))
                {
                    return OutOrgRealRect.Height.ToString();
                }
                else
                {
                    return value;
                }
            }
        }

        /// <summary>
        /// 表单值更新
        /// </summary>
        public void UpdateData()
        {
            // Recomputes RealRect and VideoWH from the display box with ratios over VideoRect,
            // whatever IsEditWH is, so it brings RealRect up to date after the Verify methods.
            if (CurrentMediaFile.VideoWH.Item1 * CurrentMediaFile.VideoWH.Item2 != 0)
            {
                var virtualWRatio = CurrentMediaFile.VideoWH.Item1 / VideoRect.Width;
                var virtualHRatio = CurrentMediaFile.VideoWH.Item2 / VideoRect.Height;
                RealRect = new Rect()
                {
                    X = ClipVideoRect.X * virtualWRatio,
                    Y = ClipVideoRect.Y * virtualHRatio,
                    Width = ClipVideoRect.Width * virtualWRatio,
                    Height = ClipVideoRect.Height * virtualHRatio,
                };
                VideoWH = new Size(ClipVideoRect.Width * virtualWRatio, ClipVideoRect.Height * virtualHRatio);
            }
        }
        /// <summary>
        /// 分辨率改变
        /// </summary>
        /// <param name="W"></param>
        /// <param name="H"></param>
        public void ResolutionUpData(float W, float H)
        {
            // Sets the output size at the origin; AddPartAction reads only its width and height.
            OutRealRect = new Rect(0, 0, W, H);
        }

        /// <summary>
        /// 获取当前视频裁剪界面视图
        /// </summary>
        /// <returns></returns>
        public GifSettingView GetCurrentWindow()
        {
            // Returns the first open GifSettingView among the application windows, or null if
            // there is none or if enumerating them throws.
            try
            {
                foreach (Window windowContent in Application.Current.Windows)
                {
                    if (windowContent is GifSettingView)
                    {
                        return windowContent as GifSettingView;
                    }
                }
            }
            catch (Exception)
            {

            }
            return null;
        }
    }
}
