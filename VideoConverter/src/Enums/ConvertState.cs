/*
 * Lifecycle of a conversion task; the explicit values are waiting 0, converting 1, completed 2,
 * failed 3 and paused 4, whatever the declaration order.
 */
using System;

namespace VideoConverter.Enums
{
    [Serializable]
    public enum ConvertState
    {
        /// <summary>
        /// 转换完成
        /// </summary>
        ConvertCompleted = 2,
        /// <summary>
        /// 转换失败
        /// </summary>
        ConvertFail = 3,
        /// <summary>
        /// 等待转换
        /// </summary>
        WaitingConvert = 0,
        /// <summary>
        /// 转换中
        /// </summary>
        Converting = 1,

        Stop = 4,// 暂停
    }
}
