/*
 * Holds the settings for turning a clip into a GIF: output and original names, start and end
 * times, quality, frame rate and speed choices, pixel size and crop rectangle, each raising
 * PropertyChanged through Set. RectangleAreaModel is a plain X, Y, Width and Height holder with no
 * change notice.
 */
using System;
using System.Windows;
using VideoConverter.Enums;
using VideoConverter.Mvvm;

namespace VideoConverter.Model
{
public class GifClipFormatInfo : ViewModelBase
{
    /// <summary>
    /// This is the name that TransPathUntil.ConfigDifferentFileName compares across the loaded
    /// files.
    /// </summary>
    private string fileName;

    public string FileName
    {
        get { return fileName; }
        set { Set(nameof(FileName), ref fileName, value, true); }
    }

    private string orginFileName;

    public string OrginFileName
    {
        get { return orginFileName; }
        set { Set(nameof(OrginFileName), ref orginFileName, value, true); }
    }

    private TimeSpan startTime;

    public TimeSpan StartTime
    {
        get { return startTime; }
        set { Set(nameof(StartTime), ref startTime, value, true); }
    }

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
        // The hh format keeps only the hours component and no sign; e.g. a 90-minute span shows as
        // 01:30:00, and days are dropped.
        get => (EndTime - StartTime).ToString("hh\\:mm\\:ss");
    }

    private bool isEditer;

    public bool IsEditer
    {
        get { return isEditer; }
        set { Set(nameof(IsEditer), ref isEditer, value, true); }
    }

    private GifConvertQualityType qualityType;

    public GifConvertQualityType QualityType
    {
        get { return qualityType; }
        set { Set(nameof(QualityType), ref qualityType, value, true); }
    }

    private RateEnum rateGifEnum;

    public RateEnum RateGifEnum
    {
        get { return rateGifEnum; }
        set { Set(nameof(RateGifEnum), ref rateGifEnum, value, true); }
    }

    private SpeedGifEnum speedSeleGifEnum;

    public SpeedGifEnum SpeedSeleGifEnum
    {
        get { return speedSeleGifEnum; }
        set { Set(nameof(SpeedSeleGifEnum), ref speedSeleGifEnum, value, true); }
    }

    private double resolution_W;

    public double Resolution_W
    {
        get { return resolution_W; }
        set { Set(nameof(Resolution_W), ref resolution_W, value, true); }
    }

    private double resolution_H;

    public double Resolution_H
    {
        get { return resolution_H; }
        set { Set(nameof(Resolution_H), ref resolution_H, value, true); }
    }

    /// <summary>
    /// Built on each read from the two doubles using current-culture number formatting, and it
    /// raises no notice of its own; e.g. 480 and 270 give "480x270", while a fractional width may
    /// show a decimal comma in some locales.
    /// </summary>
    public string Resolution { get => Resolution_W + "x" + Resolution_H; }

    private Rect clipRect;

    public Rect ClipRect
    {
        get { return clipRect; }
        set { Set(nameof(ClipRect), ref clipRect, value, true); }
    }
}

internal class RectangleAreaModel
{
    public double X { get; set; }
    public double Y { get; set; }
    public double Width { get; set; }
    public double Height { get; set; }
}
}
