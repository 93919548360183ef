/*
 * Holds the edit settings for one video clip: trim start and end, crop rectangle, resolution,
 * speed, volume and flip flags. Every setting except the two flip flags raises PropertyChanged
 * through Set, so bound editors refresh.
 */
using System;
using System.Windows;
using VideoConverter.Mvvm;

namespace VideoConverter.Model
{
[Serializable]
public class VideoClipInfo : ViewModelBase
{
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
    /// 开始时间
    /// </summary>
    private TimeSpan startTime;

    public TimeSpan StartTime
    {
        get { return startTime; }
        set { Set(nameof(StartTime), ref startTime, value, true); }
    }

    /// <summary>
    /// 结束时间
    /// </summary>
    private TimeSpan endTime;

    public TimeSpan EndTime
    {
        get { return endTime; }
        set { Set(nameof(EndTime), ref endTime, value, true); }
    }

    /// <summary>
    /// 时长
    /// </summary>
    public string DureTime
    {
        // DureTime is computed on each read and raises no notice of its own, so bindings see a new
        // value only when something else refreshes them. The hh format keeps only the hours
        // component and no sign, so 1 day 2 hours shows as 02:00:00, and an EndTime before
        // StartTime shows without a minus.
        get => (EndTime - StartTime).ToString("hh\\:mm\\:ss");
    }

    /// <summary>
    /// 裁剪范围
    /// </summary>
    private Rect clipRect;

    public Rect ClipRect
    {
        get { return clipRect; }
        set { Set(nameof(ClipRect), ref clipRect, value, true); }
    }

    /// <summary>
    /// 裁剪开始和结束的时间
    /// </summary>
    private TimeSpan startToEnd;

    public TimeSpan StartToEnd
    {
        get { return startToEnd; }
        set { Set(nameof(StartToEnd), ref startToEnd, value, true); }
    }

    /// <summary>
    /// 视频播放速度
    /// </summary>
    private double speed;

    public double Speed
    {
        get { return speed; }
        set { Set(nameof(Speed), ref speed, value, true); }
    }

    /// <summary>
    /// 视频音量
    /// </summary>
    private double volume;

    public double Volume
    {
        get { return volume; }
        set { Set(nameof(Volume), ref volume, value, true); }
    }

    /// <summary>
    /// 镜像相关
    /// </summary>
    public bool IsFlippedHorizontally { get; set; }

    public bool IsFlippedVertically { get; set; }
}
}
