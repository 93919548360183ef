/*
 * Shows toast messages through a callback registered by Initialize and suppresses an identical
 * message repeated within three seconds. All state is static and shared across callers. Every
 * check and update runs under lockObject, so concurrent callers are serialized.
 */
using System;
using System.Collections.Generic;

namespace VideoConverter.Help
{
    public class ToastHelper
    {
        static private Action<string> beginStoryboard;
        static private string latestMsg;
        /// <summary>
        /// 记录发出的消息消息
        /// </summary>
        static Dictionary<string, DateTime> msgRecord = new Dictionary<string, DateTime>();
        /// <summary>
        /// 此锁用于消息的阀门
        /// </summary>
        public static object lockObject = new object();
        public static void ShowMessage(string msg)
        {
            lock (lockObject)
            {
                if (string.IsNullOrEmpty(msg))
                {
                    return;
                }
                // Only a repeat of the most recent message is throttled. "Saved" at 0 s shows,
                // again at 2 s is dropped, and again at 4 s shows. The sequence "Saved", "Error",
                // "Saved" shows all three.
                if (latestMsg == msg)
                {
                    if (msgRecord.ContainsKey(msg))
                    {
                        DateTime lastTime = msgRecord[msg];
                        if ((DateTime.Now - lastTime).TotalSeconds < 3)
                        {
                            return;
                        }
                    }
                    else
                    {
                        return;
                    }
                }
                latestMsg = msg;
                // The timestamp is refreshed only when a message passes, so dropped repeats do not
                // extend the three-second window.
                if (msgRecord.ContainsKey(msg))
                {
                    msgRecord[msg] = DateTime.Now;
                }
                else
                {
                    msgRecord.Add(msg, DateTime.Now);
                }
                // Before Initialize runs, the callback is null and nothing is shown, yet the
                // message is still recorded for suppression.
                beginStoryboard?.Invoke(msg);
            }
        }
        public static void Initialize(Action<string> doToastStoryboard)
        {
            beginStoryboard = doToastStoryboard;
        }
    }
}
