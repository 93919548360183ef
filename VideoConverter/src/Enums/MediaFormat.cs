/*
 * Video formats with explicit values 0 to 29; names that would start with a digit, such as 3GP,
 * carry a leading underscore.
 */
namespace VideoConverter.Enums
{
    public enum MediaFormat
    {
        MP4 = 0,
        RMVB = 1,
        TS = 2,
        AVI = 3,
        _3GP = 4,
        MPG = 5,
        VOB = 6,
        MOV = 7,
        WEBM = 8,
        M4V = 9,
        MKV = 10,
        SWF = 11,
        FLV = 12,
        F4V = 13,
        OGV = 14,
        WMV = 15,
        AMV = 16,
        _3G2 = 17,
        ASF = 18,
        M3U8 = 19,
        M2TS =20,
        MPEG = 21,
        MXF = 22,
        MTS = 23,
        RM = 24,
        MJPEG = 25,
        HEVC = 26,
        WTV = 27,
        M2V = 28,
        DV = 29
    }
}
