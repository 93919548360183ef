/*
 * Extends a media file with compression data: video and audio codec names plus two
 * CompressFileInfo records, one for the input file's values and one for the output settings.
 * CompressFileInfo holds the format, resolution, frame rate, sampling rate, an estimated size and
 * the compression target. IsByBitrate chooses between compressing by bit rate percentage and
 * compressing by target size.
 */
using VideoConverter.Mvvm;

namespace VideoConverter.Model
{
/// <summary>
/// Inherits Clone from MediaFileModel, so a clone shares both CompressFileInfo objects with the
/// original.
/// </summary>
public class VideoCompressFileModel : MediaFileModel
{
    /// <summary>
    /// 视频编码
    /// </summary>
    private string videoEncode;

    public string VideoEncode
    {
        get { return videoEncode; }
        set { Set(nameof(VideoEncode), ref videoEncode, value, true); }
    }

    /// <summary>
    /// 音频编码
    /// </summary>
    private string audioEncode;

    public string AudioEncode
    {
        get { return audioEncode; }
        set { Set(nameof(AudioEncode), ref audioEncode, value, true); }
    }

    /// <summary>
    /// Input and output info are separate objects, so editing the output settings leaves the
    /// recorded input values unchanged.
    /// </summary>
    private CompressFileInfo compressFileInputInfo;

    public CompressFileInfo CompressFileInputInfo
    {
        get { return compressFileInputInfo; }
        set { Set(nameof(CompressFileInputInfo), ref compressFileInputInfo, value, true); }
    }

    private CompressFileInfo compressFileOutInfo;

    public CompressFileInfo CompressFileOutInfo
    {
        get { return compressFileOutInfo; }
        set { Set(nameof(CompressFileOutInfo), ref compressFileOutInfo, value, true); }
    }
}

public class CompressFileInfo : ViewModelBase
{
    private string foramt;

    public string Foramt
    {
        get { return foramt; }
        set { Set(nameof(Foramt), ref foramt, value, true); }
    }

    /// <summary>
    /// true表示按比特率压缩，false表示按压缩大小
    /// </summary>
    public bool IsByBitrate { get; set; }

    /// <summary>
    /// 分辨率
    /// </summary>
    private string resolution;

    public string Resolution
    {
        get { return resolution; }
        set { Set(nameof(Resolution), ref resolution, value, true); }
    }

    /// <summary>
    /// 比特率压缩百分比
    /// </summary>
    private double bitratePercentage = 0.8;

    /// <summary>
    /// Starts at 0.8 and is stored as a fraction rather than a whole percent; no range check is
    /// made here.
    /// </summary>
    public double BitratePercentage
    {
        get { return bitratePercentage; }
        set { Set(nameof(BitratePercentage), ref bitratePercentage, value, true); }
    }

    /// <summary>
    /// 预估大小
    /// </summary>
    private string expectedSize;

    public string ExpectedSize
    {
        get { return expectedSize; }
        set { Set(nameof(ExpectedSize), ref expectedSize, value, true); }
    }

    /// <summary>
    /// 帧率
    /// </summary>
    private string frameRate;

    public string FrameRate
    {
        get { return frameRate; }
        set { Set(nameof(FrameRate), ref frameRate, value, true); }
    }

    /// <summary>
    /// 采样率
    /// </summary>
    private string samplingRate;

    public string SamplingRate
    {
        get { return samplingRate; }
        set { Set(nameof(SamplingRate), ref samplingRate, value, true); }
    }
}
}
