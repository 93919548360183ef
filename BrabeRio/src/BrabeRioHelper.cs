/*
 * Provides a single shared entry point that forwards custom events and caught exceptions to the
 * current app's analysis service. Init must run before the static accessor is read, because the
 * accessor throws until then; custom events are repacked from a key/value list into a
 * CustomEventData before sending.
 */
using Torlavex.AppBase;
using Torlavex.Analysis.Models;
using System;
using System.Collections.Generic;

namespace BrabeRio
{
    public class BrabeRioHelper
    {
        /// <summary>
        /// Stays null until Init runs; each later Init call replaces it with a new instance.
        /// </summary>
        private static BrabeRioHelper braberiohelper = null;
        public static BrabeRioHelper brabeRioHelper
        {
            get
            {
                // Reading the accessor before Init throws ArgumentNullException rather than
                // returning null.
                if (braberiohelper == null)
                {
                    throw new ArgumentNullException("请进行初始化Init");
                }
                return braberiohelper;
            }
        }

        public static void Init()
        {
            braberiohelper = new BrabeRioHelper();
        }


        /// <summary>
        /// 上报自定义事件
        /// </summary>
        /// <param name="eventname">自定义事件名称</param>
        /// <param name="eventParams">自定义事件参数</param>
        public void ReportCustomEvent(string eventname, List<KeyValuePair<string, object>> eventParams)
        {
            SendCustomEvent(eventname, eventParams);
        }
        /// <summary>
        /// 上报捕获到的异常
        /// </summary>
        /// <param name="e">异常类型</param>
        public void ReportException(Exception e)
        {
            AppManager.Current.Analysis.SendExceptionEvent(e);
        }

        /// <summary>
        /// 发送自定义事件
        /// </summary>
        private static void SendCustomEvent(string eventName, List<KeyValuePair<string, object>> @params)
        {
            var data = new CustomEventData();
            data.EventName = eventName;
            data.Params = new CustomEventParams();

            // A null list still sends the event, just with empty params.
            if (@params != null)
            {
                // Pairs are added in list order.
                foreach (var item in @params)
                    data.Params.Add(item.Key, item.Value);
            }
            AppManager.Current.Analysis.SendEvent(data);
        }


    }
}
