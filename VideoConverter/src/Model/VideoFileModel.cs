/*
 * Adds nothing to MediaFileModel; it is an internal subtype with the same members.
 */
namespace VideoConverter.Model
{
internal class VideoFileModel : MediaFileModel
{
}
}
