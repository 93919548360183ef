/*
 * Eight border positions around a box, listed row by row from the top-left corner.
 */
namespace VideoConverter.Adorners
{
    public enum MouseLocationEnum
    {
        LeftTop = 0,
        Top,
        RightTop,

        Left,
        Right,

        LeftBottom,
        Bottom,
        RightBottom,
    }
}
