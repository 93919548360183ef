/*
 * GIF output quality choices: default, clarity first or size first.
 */
namespace VideoConverter.Enums
{
    public enum GifConvertQualityType
    {
        Default,
        ClarityFirst,
        SizeFirst
    }
}
