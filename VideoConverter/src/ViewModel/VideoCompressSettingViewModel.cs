/*
 * Backs the compression-settings dialog. For a single file, Loaded turns the file's size text into
 * a displayed range from one tenth of that size up to the full size; batch mode skips this.
 * Choosing the second tab without a VIP account closes this dialog and opens a modal trial-limit
 * dialog whose action opens the purchase page. Confirming outside bitrate mode zeroes
 * BitratePercentage before the dialog closes with true.
 */
using System.Windows;
using VideoConverter.Enums;
using VideoConverter.Help;
using VideoConverter.Model;
using VideoConverter.Mvvm;

namespace VideoConverter.ViewModel
{
    public class VideoCompressSettingViewModel : ViewModelBase
    {
        #region 属性
        /// <summary>
        /// 是否是批量设置
        /// </summary>
        public bool IsBatchSetting { get { return isBatchSetting; } set { Set("IsBatchSetting", ref isBatchSetting, value); } }
        private bool isBatchSetting;
        /// <summary>
        /// 期望大小
        /// </summary>
        public string ExpectedSize { get { return expectedSize; } set { Set("ExpectedSize", ref expectedSize, value); } }
        private string expectedSize;

        /// <summary>
        /// 压缩范围
        /// </summary>
        public string CompressRange { get => compressRange; set => Set("CompressRange", ref compressRange, value); }
        private string compressRange;

        /// <summary>
        /// 视频压缩文件
        /// </summary>
        public VideoCompressFileModel VideoCompressFile { get => videoCompressFile; set => Set("VideoCompressFile", ref videoCompressFile, value); }
        private VideoCompressFileModel videoCompressFile;

        /// <summary>
        /// 是否是码率压缩
        /// </summary>
        public bool IsBitrate { get => isBitrate; set => Set("IsBitrate", ref isBitrate, value); }
        /// <summary>
        /// Bitrate mode is the default; Sure reads this flag to decide whether the percentage is
        /// kept.
        /// </summary>
        private bool isBitrate = true;

        /// <summary>
        /// 码率比例
        /// </summary>
        public double BitratePercentage { get => bitratePercentage; set => Set("BitratePercentage", ref bitratePercentage, value); }
        /// <summary>
        /// Defaults to half; Sure sets it to 0 when bitrate mode is off, so the caller then sees 0.
        /// </summary>
        private double bitratePercentage = 0.5;
        /// <summary>
        /// 选择的压缩码率
        /// </summary>
        public RateEnum SelectRate { get => selectRate; set => Set("SelectRate", ref selectRate, value); }
        private RateEnum selectRate;

        /// <summary>
        /// 选择的分辨率
        /// </summary>
        public VideoResolution SelectResolution { get => selectResolution; set => Set("SelectResolution", ref selectResolution, value); }
        private VideoResolution selectResolution;

        /// <summary>
        /// 选择的采样率
        /// </summary>
        public VideoSamplingRate SelectSamplingRate { get => selectSamplingRate; set => Set("SelectSamplingRate", ref selectSamplingRate, value); }
        private VideoSamplingRate selectSamplingRate;
        #endregion


        #region 命令
        /// <summary>
        /// Tab选项改变
        /// </summary>
        public RelayCommand<int> TabSelectionChangeCommand { get; set; }

        /// <summary>
        /// 关闭
        /// </summary>
        public RelayCommand OnCloseCommand { get; set; }

        /// <summary>
        /// 确认
        /// </summary>
        public RelayCommand SureCommand { get; set; }
        #endregion

        public VideoCompressSettingViewModel()
        {
            TabSelectionChangeCommand = new RelayCommand<int>(TabSelectionChange);
            OnCloseCommand = new RelayCommand(OnClose);
            SureCommand = new RelayCommand(Sure);
        }

        public override void Loaded(object sender, RoutedEventArgs e)
        {
            base.Loaded(sender, e);
            // In batch mode there is no single file size, so CompressRange is left unset.
            if (!IsBatchSetting)
            {
                // Requires digits, a dot, digits, then letters. Example: "35.20MB" gives 35.2 and
                // "MB", so the range reads "3.5MB-35.2MB". A size written without a decimal point,
                // such as "35MB", does not match and leaves the range unset.
                string pattern = @"(\d+\.\d+)([A-Za-z]+)";
                var match = System.Text.RegularExpressions.Regex.Match(VideoCompressFile.Size, pattern);
                if (match.Success && double.TryParse(match.Groups[1].Value, out var number))
                {
                    string unit = match.Groups[2].Value;
                    CompressRange = (number / 10).ToString("F1") + unit + "-" + (number).ToString("F1") + unit;
                }
            }
        }

        /// <summary>
        /// 改变选项
        /// </summary>
        private void TabSelectionChange(int index)
        {
            // Index 1 is the advanced tab; for a non-VIP user this dialog is closed with false
            // first, then the trial-limit view is shown modally. Its callback opens the purchase
            // page with a fixed source label.
            if (index == 1 && !Torlavex.AppBase.AppManager.Current.Account.User.IsVip)
            {
                CloseView(false);
                View.TrialLimitView trialLimitView = new View.TrialLimitView(Language.LanguageHelper.GetValue("vipFunctionDescription"), () => {
                    MelreTix.PayHelp.Instance.OpenBuyVipPage("视频压缩高级设置-开通vip");
                });
                trialLimitView.ShowDialog();
            }
        }
        /// <summary>
        /// 关闭
        /// </summary>
        private void OnClose()
        {
            CloseView(false);
        }
        /// <summary>
        /// 确认
        /// </summary>
        private void Sure()
        {
            if (!IsBitrate)
            {
                // Outside bitrate mode the percentage is cleared, so 0 is what the caller reads
                // after the dialog closes with true.
                BitratePercentage = 0;
            }
            CloseView(true);
        }
    }
}
