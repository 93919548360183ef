/*
 * Parses a time written as hours:minutes:seconds.milliseconds into a TimeSpan.
 */
using System;

namespace VideoConverter.Help
{
    class TimeConvert
    {
        public static TimeSpan ConvertFormattedTimeToTimeSpan(string formattedTime)
        {
            // 定义时间格式字符串
            string format = @"hh\:mm\:ss\.fff";
            // 尝试解析字符串并转换为TimeSpan
            TimeSpan timeSpan;
            // The text must match the pattern exactly, e.g. "00:01:05.250" gives 65.25 seconds.
            // Null or non-matching text yields TimeSpan.Zero.
            if (TimeSpan.TryParseExact(formattedTime, format, null, out timeSpan))
            {
                return timeSpan;
            }
            else
            {
                Console.WriteLine("转换失败");
                return TimeSpan.Zero;
            }
        }
    }
}
