/*
 * Pointer position over an element's border: None is 0, and the eight sides and corners follow
 * clockwise from the left side. It shares its name with the enum in VideoConverter.Adorners, but
 * the members and order differ, so values cannot be cast between the two.
 */
namespace VideoConverter.Enums
{
    /// <summary>
    /// 鼠标位置的枚举类
    /// </summary>
    public enum MouseLocationEnum
    {
        None,
        /// <summary>
        /// 左侧
        /// </summary>
        Left,
        /// <summary>
        /// 左上角
        /// </summary>
        LeftUp,
        /// <summary>
        /// 上侧
        /// </summary>
        Up,
        /// <summary>
        /// 右上角
        /// </summary>
        RightUp,
        /// <summary>
        /// 右侧
        /// </summary>
        Right,
        /// <summary>
        /// 右下角
        /// </summary>
        RightDown,
        /// <summary>
        /// 底侧
        /// </summary>
        Down,
        /// <summary>
        /// 左下角
        /// </summary>
        LeftDown,
    }
}
