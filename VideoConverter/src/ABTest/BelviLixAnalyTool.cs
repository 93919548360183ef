/*
 * Reports conversion events to the QHApi endpoint as signed JSON POST requests, and turns a
 * download-info JSON string into an ABTestModel. Credentials come from the SemHelp.SemHelp config
 * fields; GetLocationAccountData is called whenever the needed field is empty. SendMsgToQH builds
 * the nested payload, ToJson serialises it, and HttpQHRequest signs it with an MD5 of the secret
 * plus the body and posts it. Every error in that path is swallowed.
 */
using Microsoft.Win32;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using VideoConverter.ABTest.SemHelp;

namespace VideoConverter.ABTest
{
    public class BelviLixAnalyTool
    {
        /// <summary>
        /// Endpoint that HttpQHRequest posts to.
        /// </summary>
        private static string QHApi = "https://convert.dop.360.cn/uploadWebConvert";
        /// <summary>
        /// Replaced by GetBDToken with the loaded config_token.
        /// </summary>
        private static string token = "TOKEN_PLACEHOLDER";
        private static string baiduAPI = "https://ocpc.baidu.com/ocpcapi/api/uploadConvertData";
        private static string baiduSendAPI = "https://www.apps.example/windows/pdfConverterTest/?bd_vid=BD_VID_PLACEHOLDER";

        /// <summary>
        /// Returns the model only when its orginUrl is non-empty; an empty input or an empty
        /// orginUrl gives null. A non-empty downExeName overrides the value from the JSON.
        /// Malformed JSON is not caught here.
        /// </summary>
        public static ABTestModel analyticalData(string bdDownDtr, string downExeName) {
           if (!string.IsNullOrEmpty(bdDownDtr)) {
               var modle =  JsonConvert.DeserializeObject<ABTestModel>(bdDownDtr);
                if (!string.IsNullOrEmpty(downExeName)) {
                    modle.downExeName = downExeName;
                }
                if (!string.IsNullOrEmpty(modle.orginUrl)) {
                    return modle;
                }
                if (!string.IsNullOrEmpty(modle.orginUrl)) {
                    return modle;
                }
            }
            return null;
        }

        /// <summary>
        /// Serialiser for the signed body. Strings are wrapped in quotes, Dictionary&lt;string,
        /// object&gt; and List&lt;object&gt; recurse, null becomes nothing, and anything else uses
        /// ToString. Example output: {"data": {"data_industry": "ocpc_ps_convert","data_detail":
        /// {...}}}, with a space after each colon and none after commas.
        /// </summary>
        private static string ToJson(object obj)
        {
            string str;
            if (obj is string)
            {
                str = string.Format("\"{0}\"", (string)obj);
            }
            else if (obj is Dictionary<string, object>)
            {
                str = DictionaryToJson((Dictionary<string, object>)obj);
            }
            else if (obj is List<object>)
            {
                str = ListToJson((List<object>)obj);
            }
            else if (obj == null)
            {
                str = "";
            }
            else
            {
                str = obj.ToString();
            }
            return str;
        }

        private static string ListToJson(List<object> list)
        {
            IEnumerable<string> datas = list.Select(d => ToJson(d));
            return "[" + string.Join(",", datas) + "]";
        }

        private static string DictionaryToJson(Dictionary<string, object> dict)
        {
            var entries = dict.Select(d =>
                string.Format("\"{0}\": {1}", d.Key, string.Join(",", ToJson(d.Value))));
            return "{" + string.Join(",", entries) + "}";
        }

        private static string HTTPPostNormal(string url, string jsonStr)
        {
            var httpWebRequest = (HttpWebRequest)WebRequest.Create(url);
            httpWebRequest.Method = "POST";
            byte[] data = Encoding.UTF8.GetBytes(jsonStr);
            httpWebRequest.ContentType = "application/json";
            int length = data.Length;
            httpWebRequest.ContentLength = length;
            System.IO.Stream newStream = httpWebRequest.GetRequestStream();
            newStream.Write(data, 0, data.Length);
            newStream.Close();
            // 读取响应字符串
            try
            {
                return new System.IO.StreamReader(((HttpWebResponse)httpWebRequest.GetResponse()).GetResponseStream(),
                Encoding.GetEncoding("utf-8")).ReadToEnd();
            }
            catch (WebException ex)
            {
                // On a WebException, the error response body is returned in place of the normal
                // one.
                return new System.IO.StreamReader(((HttpWebResponse)ex.Response).GetResponseStream(),
              Encoding.GetEncoding("utf-8")).ReadToEnd();
            }
        }


        /// <summary>
        /// Loads the account data when config_token is empty, stores the value in token and returns
        /// it; an exception gives "".
        /// </summary>
        public static string GetBDToken()
        {
            try
            {
                if (string.IsNullOrEmpty(SemHelp.SemHelp.config_token))
                {
                    SemHelp.SemHelp.GetLocationAccountData();
                }
                token = SemHelp.SemHelp.config_token;
                return token;
            }
            catch(Exception ex)
            {
                return "";
            }
        }

        /// <summary>
        /// type 0 returns config_sign, which is sent as App-Key; any other type returns
        /// config_secret, which is used only inside the signature.
        /// </summary>
        public static string GetQH360Config(int type)
        {
            try
            {
                if (type == 0)
                {
                    if (string.IsNullOrEmpty(SemHelp.SemHelp.config_sign))
                    {
                        SemHelp.SemHelp.GetLocationAccountData();
                    }
                    return SemHelp.SemHelp.config_sign;
                }
                else
                {
                    if (string.IsNullOrEmpty(SemHelp.SemHelp.config_secret))
                    {
                        SemHelp.SemHelp.GetLocationAccountData();
                    }
                    return SemHelp.SemHelp.config_secret;
                }
            }
            catch (Exception ex)
            {
                return "";
            }
        }

        /// <summary>
        /// Does nothing without a click id. trans_id, the MD5 of orderNo, is added only for the
        /// "ORDER" event with a non-empty order number.
        /// </summary>
        public static void SendMsgToQH(string qhclickid,string eventName,string orderNo = "") {
            if (string.IsNullOrEmpty(qhclickid))
            {
                return;
            }
            Dictionary<string, object> sendDict = new Dictionary<string, object>();
            sendDict.Add("data_industry", "ocpc_ps_convert");
            Dictionary<string, object> sendDict2 = new Dictionary<string, object>();
            sendDict2.Add("qhclickid", qhclickid);
            sendDict2.Add("event", eventName);
            if (!string.IsNullOrEmpty(eventName) && eventName.Equals("ORDER") && !string.IsNullOrEmpty(orderNo)) {
                string strOrderNo =  GetMD5WithString(orderNo);
                sendDict2.Add("trans_id", strOrderNo);
            }
            sendDict.Add("data_detail", sendDict2);

            // Wraps the payload as {"data": ...} before it is serialised and signed.
            Dictionary<string, object> paramDict = new Dictionary<string, object>() { { "data", sendDict } };
            HttpQHRequest(paramDict);
        }

        public static  void HttpQHRequest(Dictionary<string, object> dict)
        {

            try
            {
                #region 移动转化上报
                

                // 创建请求
                var httpWebRequest = (HttpWebRequest)WebRequest.Create(QHApi);
                httpWebRequest.Method = "POST";
                httpWebRequest.ContentType = "application/json;charset=utf-8";
                // 添加header
                var appKey = GetQH360Config(0);
                var jsonParam = ToJson(dict);
                // App-Sign is the lowercase hex MD5 of the secret directly followed by the JSON
                // text. The bytes written below come from this same jsonParam, so the signature
                // matches the body.
                var appSign = GetMD5WithString(GetQH360Config(1) + jsonParam);
                httpWebRequest.Headers["App-Key"] = appKey;
                httpWebRequest.Headers["App-Sign"] = appSign;
                byte[] data = Encoding.UTF8.GetBytes(jsonParam);
                httpWebRequest.ContentType = "application/json";
                int length = data.Length;
                httpWebRequest.ContentLength = length;
                System.IO.Stream newStream = httpWebRequest.GetRequestStream();
                newStream.Write(data, 0, data.Length);
                newStream.Close();
                // 获取响应返回数据
                using (var response = (HttpWebResponse)httpWebRequest.GetResponse())
                using (var reader = new System.IO.StreamReader(response.GetResponseStream(),
                    Encoding.GetEncoding("utf-8")))
                {
                    Console.WriteLine(reader.ReadToEnd());
                }
                #endregion
            }
            catch (Exception ex)
            {

            }
        }


        /// <summary>
        /// 返回小写md5值
        /// </summary>
        /// <param name="source"></param>
        /// <returns></returns>
        public static  string GetMD5WithString(string source)
        {
            MD5CryptoServiceProvider md5 = new MD5CryptoServiceProvider();
            byte[] bytes = Encoding.UTF8.GetBytes(source);
            byte[] md5Bytes = md5.ComputeHash(bytes, 0, bytes.Length);
            md5.Clear();
            string md5Str = string.Empty;
            for (int i = 0; i < md5Bytes.Length; i++)
            {
                // Convert.ToString(b, 16) gives lowercase hex without a leading zero, so PadLeft
                // makes each byte two digits: 0x0A gives "a" and then "0a". Sixteen bytes make 32
                // characters, so the final PadLeft changes nothing.
                md5Str += Convert.ToString(md5Bytes[i], 16).PadLeft(2, '0');
            }
            md5Str = md5Str.PadLeft(32, '0');

            return md5Str;
        }

        public static void GetCurrentConfigHead()
        {
        }
    }
}
