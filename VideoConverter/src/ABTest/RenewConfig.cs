/*
 * Downloads a renewal configuration JSON from url into a per-user file at locationPath, using the
 * same chunked copy as ABTest.DownloadFile. Every exception is caught and dropped without output.
 */
using Newtonsoft.Json;
using System;
using System.Net;
using System.IO;

namespace VideoConverter.ABTest
{
    public class RenewConfig
    {
        public static string url = "http://feedback.apps.example/TorlaVexZip-Renew.json";
        /// <summary>
        /// Built once, when the type is first used, from the file name and the "Renew" folder.
        /// </summary>
        public static string locationPath = PathUntil.CreatUserRoleFilePath("TorlaVexZip-Renew.json", "Renew");
        public void ABRouleConfig()
        {
            DownloadFile(url, locationPath);
        }
        /// <summary>
        /// The url and locationPath parameters hide the static fields of the same name;
        /// ABRouleConfig passes those fields in.
        /// </summary>
        public void DownloadFile(string url, string locationPath)
        {
            try
            {
                var httpWebRequest = (HttpWebRequest)WebRequest.Create(url);
                var httpRequest = (HttpWebResponse)httpWebRequest.GetResponse();
                // 打开网络输入流
                using (Stream networkStream = httpRequest.GetResponseStream()) // 获取远程文件流
                {
                    long totalSize = httpRequest.ContentLength;   // 获取远程文件的大小

                    // FileMode.Create empties any previous download before the first chunk is
                    // written.
                    using (Stream localStream = new FileStream(locationPath, FileMode.Create)) // 创建本地文件写入流
                    {
                        long totalRecieved = 0;    // 定义变量保存文件全部的字节数
                        byte[] buffer = new byte[2048];    // 分批读取远程字节流
                        int recieved = networkStream.Read(buffer, 0, buffer.Length);    // 将第一次读取的值赋值给变量
                        while (recieved > 0)    // 如果已读的字节数大于0
                        {
                            totalRecieved += recieved;
                            localStream.Write(buffer, 0, recieved);
                            recieved = networkStream.Read(buffer, 0, buffer.Length);
                        }
                        localStream.Close();
                    }
                    networkStream.Close();    // 关闭远程网络输入流。
                }
                downLoadOver();
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Reads the file only when it exists; unlike ABTest, there is no bundled fallback.
        /// </summary>
        public void downLoadOver()
        {
            if (System.IO.File.Exists(locationPath))
            {
                string abConfig = System.IO.File.ReadAllText(locationPath);
                return;
            }
        }
    }
}
