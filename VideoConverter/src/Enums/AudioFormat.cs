/*
 * Audio output formats with explicit values 0 to 19, so stored numbers keep their meaning even if
 * members are reordered.
 */
namespace VideoConverter.Enums
{
    public enum AudioFormat
    {
        MP3 = 0,
        FLAC = 1,
        WAV = 2,
        M4A = 3,

        WMA = 4,
        APE = 5,
        AAC = 6,
        AC3 = 7,
        OGG = 8,

        PCM = 9,
        AIFF = 10,
        MKA = 11,
        M4B = 12,
        AU = 13,

        MP2 = 14,
        AMR = 15,
        DTS = 16,
        MMF = 17,
        WV = 18,

        RA = 19,
    }
}
