/*
 * Serializable media kind: video 0, audio 1, picture 2.
 */
using System;

namespace VideoConverter.Enums
{
    [Serializable]
    public enum MediaType
    {
        Video = 0,
        Audio = 1,
        Picture = 2
    }
}
