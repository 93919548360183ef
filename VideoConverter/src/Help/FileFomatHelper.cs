/*
 * The file formats the tools take and give: MediaFormats (video, from Enums.MediaFormat) and
 * AudioFormats (from Enums.AudioFormat), lower-case and without the dot; the ffmpeg audio encoder
 * options for each audio format; the formats written at a fixed 25 fps; the extensions each screen
 * loads from a folder; and output names that don't overwrite a file already there.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using VideoConverter.Enums;

namespace VideoConverter.Help
{
    public class FileFomatHelper
    {
        public static readonly List<string> MediaFormats = Names(typeof(MediaFormat));

        public static readonly List<string> AudioFormats = Names(typeof(AudioFormat));

        /// <summary>Picture formats the picture tool loads.</summary>
        public static readonly List<string> PictureFormats = Names(typeof(SuffixPicEnum));

        /// <summary>ffmpeg options that encode each audio format; "" leaves the muxer's default.</summary>
        public static readonly Dictionary<string, string> AudioEncodes = new Dictionary<string, string>
        {
            ["mp3"] = "-c:a libmp3lame",
            ["flac"] = "-c:a flac",
            ["wav"] = "-c:a pcm_s16le",
            ["m4a"] = "-c:a aac",
            ["wma"] = "-c:a wmav2",
            ["ape"] = "",
            ["aac"] = "-c:a aac",
            ["ac3"] = "-c:a ac3",
            ["ogg"] = "-c:a libvorbis",
            ["pcm"] = "-f s16le -c:a pcm_s16le",
            ["aiff"] = "-c:a pcm_s16be",
            ["mka"] = "",
            ["m4b"] = "-f mp4 -c:a aac",
            ["au"] = "-c:a pcm_s16be",
            ["mp2"] = "-c:a mp2",
            ["amr"] = "-ar 8000 -ac 1 -c:a libopencore_amrnb",
            ["dts"] = "-strict -2 -c:a dca",
            ["mmf"] = "-ar 8000 -ac 1 -c:a adpcm_yamaha",
            ["wv"] = "-c:a wavpack",
            ["ra"] = "-ar 8000 -ac 1 -c:a real_144",
        };

        /// <summary>Video formats written at a fixed 25 fps.</summary>
        public static readonly List<string> GetVideo2 = new List<string> { "3GP", "3G2" };

        /// <summary>The extensions a screen loads from a folder; null where it loads none.</summary>
        public static List<string> AudioConvert(ConvertType convertType)
        {
            switch (convertType)
            {
                case ConvertType.AudioToConvert:
                    return AudioFormats;
                case ConvertType.AudioToExtract:
                case ConvertType.VideoToGif:
                    return MediaFormats;
                case ConvertType.PictureToConvert:
                    return PictureFormats;
                default:
                    return null;
            }
        }

        /// <summary>
        /// path + extension, or, when a file is already there, path_1 + extension, path_2 + ...
        /// </summary>
        public static string DuplicateNameVerify(string path, string extension)
        {
            string result = path + extension;
            for (int i = 1; File.Exists(result); i++)
                result = $"{path}_{i}{extension}";
            return result;
        }

        private static List<string> Names(Type formats)
        {
            return Enum.GetNames(formats).Select(x => x.TrimStart('_').ToLower()).ToList();
        }
    }
}
