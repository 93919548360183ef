/*
 * One quality choice of a format: its description, sound quality and original-quality flag.
 */
namespace VideoConverter.Model
{
public class FormatDetailInfosItem
{
        public string ForamtDesc { get; set; }
        public string SoundQuality { get; set; }
        public bool IsOriginalQuality { get; set; }
    }
}
