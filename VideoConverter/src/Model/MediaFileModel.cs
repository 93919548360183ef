/*
 * Holds one loaded media file: its source path and name, detected format, resolution, duration and
 * bit rates, the chosen output format and convert mode, conversion progress and state, plus
 * optional clip and GIF settings. Most properties go through ViewModelBase.Set so bound views
 * refresh; the plain auto-properties, TransFileExportPath and TransChannel raise no change notice.
 * Clone makes a shallow copy, so the copy shares MediaFormatItem, ClipInfo, GifFormatInfo and the
 * bitmap with the original, and keeps the same FileGuid rather than getting a new one.
 */
using System;
using System.Windows.Media.Imaging;
using VideoConverter.Enums;
using VideoConverter.Mvvm;

namespace VideoConverter.Model
{
[Serializable]
public class MediaFileModel : ViewModelBase, ICloneable
{

    public MediaType MediaType { get; set; }

    public string FilePath { get; set; }

    public string FileName { get; set; }

    public string OrginFileName { get; set; }
    public string OrginFilePath { get; set; }
    public string FileFormat { get; set; }
    /// <summary>
    /// A new GUID string is generated for each instance at construction, so each entry has an
    /// identity independent of its path or name, and two loads of the same file differ.
    /// </summary>
    public string FileGuid { get; set; } = Guid.NewGuid().ToString();

    private BitmapImage firtFrameBitmap;

    public BitmapImage FirtFrameBitmap
    {
        get { return firtFrameBitmap; }
        set { Set(nameof(FirtFrameBitmap), ref firtFrameBitmap, value, true); }
    }

    private string resolution;

    public string Resolution
    {
        get { return resolution; }
        set { Set(nameof(Resolution), ref resolution, value, true); }
    }

    /// <summary>
    /// Splits Resolution on '*' if it contains one, otherwise on 'x'; e.g. "1920x1080" gives (1920,
    /// 1080) and "1280*720" gives (1280, 720). A value with no separator or a non-numeric width
    /// gives (0, 0), an unparsable height such as in "1920x" gives (1920, 0), and a null Resolution
    /// throws NullReferenceException.
    /// </summary>
    public Tuple<int, int> VideoWH
    {
        get
        {
            var a = Resolution.Contains("*") ? '*' : 'x';
            var widthHeight = Resolution.Split(a);
            int width = 0;
            int height = 0;
            if (widthHeight != null && widthHeight.Length > 1)
                if (int.TryParse(widthHeight[0], out width))
                {
                    int.TryParse(widthHeight[1], out height);
                    return new Tuple<int, int>(width, height);
                }

            return new Tuple<int, int>(width, height);
        }
    }

    public string Size { get; set; }

    private TimeSpan duration;

    public TimeSpan Duration

    {
        get { return duration; }
        set { Set(nameof(Duration), ref duration, value, true); }
    }

    private bool isEditing;

    public bool IsEditing
    {
        get { return isEditing; }
        set { Set(nameof(IsEditing), ref isEditing, value, true); }
    }

    private bool isEditingConvertMode;

    public bool IsEditingConvertMode

    {
        get { return isEditingConvertMode; }
        set { Set(nameof(IsEditingConvertMode), ref isEditingConvertMode, value, true); }
    }

    private string outFileName;

    public string OutFileName
    {
        get { return outFileName; }
        set { Set(nameof(OutFileName), ref outFileName, value, true); }
    }

    private MediaFormatItem mediaFormatItem;

    public MediaFormatItem MediaFormatItem
    {
        get { return mediaFormatItem; }
        set { Set(nameof(MediaFormatItem), ref mediaFormatItem, value, true); }
    }

    private string videoBitRate;

    public string VideoBitRate
    {
        get { return videoBitRate; }
        set { Set(nameof(VideoBitRate), ref videoBitRate, value, true); }
    }

    private string bitRate;

    public string BitRate
    {
        get { return bitRate; }
        set { Set(nameof(BitRate), ref bitRate, value, true); }
    }

    private ConvertState convertState;

    public ConvertState ConvertState
    {
        get { return convertState; }
        set { Set(nameof(ConvertState), ref convertState, value, true); }
    }

    private LoadFileState loadFileState;

    public LoadFileState LoadFileState
    {
        get { return loadFileState; }
        set { Set(nameof(LoadFileState), ref loadFileState, value, true); }
    }

    private double progress;

    public double Progress
    {
        get { return progress; }
        set { Set(nameof(Progress), ref progress, value, true); }
    }

    /// <summary>
    /// 是否选择了此文件
    /// </summary>
    private bool isChecked;

    public bool IsChecked
    {
        get { return isChecked; }
        set { Set(nameof(IsChecked), ref isChecked, value, true); }
    }


    /// <summary>
    /// New files start in ExtremeSpeed mode until another mode is set.
    /// </summary>
    private ConvertMode convertMode = ConvertMode.ExtremeSpeed;

    public ConvertMode ConvertMode
    {
        get { return convertMode; }
        set { Set(nameof(ConvertMode), ref convertMode, value, true); }
    }

    private string transFileExportPath;

    public string TransFileExportPath
    {
        get => transFileExportPath;
        set { transFileExportPath = value; }
    }

    private string transChannel;

    public string TransChannel
    {
        get => transChannel;
        set { transChannel = value; }
    }

    private bool isFirst;

    public bool IsFirst
    {
        get => isFirst;
        set { Set(nameof(IsFirst), ref isFirst, value, true); }
    }

    private bool isEnd;

    public bool IsEnd
    {
        get => isEnd;
        set { Set(nameof(IsEnd), ref isEnd, value, true); }
    }

    private VideoClipInfo clipInfo;

    public VideoClipInfo ClipInfo
    {
        get { return clipInfo; }
        set { Set(nameof(ClipInfo), ref clipInfo, value, true); }
    }

    private GifClipFormatInfo gifFormatInfo;

    public GifClipFormatInfo GifFormatInfo
    {
        get { return gifFormatInfo; }
        set { Set(nameof(GifFormatInfo), ref gifFormatInfo, value, true); }
    }

    private bool isGifFormatInfo;
    public bool IsGifFormatInfo
    {
        get => isGifFormatInfo;
        set { Set(nameof(IsGifFormatInfo), ref isGifFormatInfo, value, true); }
    }

    /// <summary>
    /// MemberwiseClone also copies the PropertyChanged delegate, so handlers subscribed to the
    /// original also receive events raised by the copy.
    /// </summary>
    public object Clone()
    {
        return this.MemberwiseClone();
    }
}
}
