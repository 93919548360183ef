/*
 * Describes one output format choice, with its icon, quality options, chosen sound quality and bit
 * rate.
 */
using System;
using System.Collections.Generic;
using VideoConverter.Enums;
using VideoConverter.Mvvm;

namespace VideoConverter.Model
{
[Serializable]
public class MediaFormatItem : ViewModelBase
{
    private string foramt;

    public string Foramt
    {
        get { return foramt; }
        set { Set(nameof(Foramt), ref foramt, value, true); }
    }

    public string ForamtIcon { get; set; }

    public List<FormatDetailInfosItem> FormatDetailInfos { get; set; }

    private string soundQuality;

    public string SoundQuality
    {
        get { return soundQuality; }
        set { Set(nameof(SoundQuality), ref soundQuality, value, true); }
    }

    private string bitRate;

    public string BitRate
    {
        get { return bitRate; }
        set { Set(nameof(BitRate), ref bitRate, value, true); }
    }

    /// <summary>
    /// The media type is derived: a Foramt whose upper-case text names a defined AudioFormat member
    /// counts as Audio, and anything else, including null, counts as Video; e.g. "mp3" gives Audio
    /// only if AudioFormat defines MP3.
    /// </summary>
    public MediaType MediaType
    {
        get
        {
            if (Foramt != null)
                if (Enum.IsDefined(typeof(AudioFormat), Foramt.ToUpper()))
                    return MediaType.Audio;

            return MediaType.Video;
        }
    }

    public bool IsOriginalQuality { get; set; }
}
}
