/*
 * Timeline mouse modes: Ctrl-drag, dragging the current position, or none.
 */
namespace VideoConverter.Enums
{
    public enum MouseActionEx
    {
        /// <summary>
        /// 按下Ctrl键，时间轴拖动
        /// </summary>
        Drag,
        /// <summary>
        /// 拖动当前时间轴
        /// </summary>
        DragMove,
        None
    }
}
