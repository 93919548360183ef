/*
 * Supplies the path helpers SemHelp uses to place its downloaded configuration, and the built-in
 * default configuration that is merged under any online copy. Paths are rooted directly in the
 * roaming application-data folder plus an optional subfolder. SetDefaultConfig builds a fresh
 * two-level dictionary on every call, so callers can mutate the result without affecting later
 * defaults.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Newtonsoft.Json;

namespace VideoConverter.ABTest.SemHelp
{
    public class SemUtil
    {
        private static readonly string AppName = "PDFConvert";

        /// <summary>
        /// 公共目录
        /// </summary>
        public static string GetRootFolder()
        {
            return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
        }

        /// <summary>
        /// 公共方法，公共目录下自定义文件的路径,目录不存在则自动生成目录
        /// </summary>
        /// <param name="fileName"></param>
        /// <param name="directoryName"></param>
        /// <returns></returns>
        public static string CreatUserRoleFilePath(string fileName, string directoryName)
        {
            // The folder is created even when fileName is empty, and in that case an empty string
            // is returned.
            string folderPath = CreateFileDirectoryIfNeed(directoryName);// 获取公用文件目录

            if (String.IsNullOrEmpty(fileName))
            {
                return "";
            }

            return Path.Combine(folderPath, fileName);

        }

        /// <summary>
        /// 公共方法，获取自定义目录的，没有则自己创建目录
        /// </summary>
        /// <param name="directoryName"></param>
        /// <returns></returns>
        public static string CreateFileDirectoryIfNeed(string directoryName)
        {
            string folderPath = GetRootFolder();

            // 取得目录字符串

            if (!String.IsNullOrEmpty(directoryName))
            {
                folderPath = Path.Combine(folderPath, directoryName);// 连接起来就是自定义的文件目录
            }

            try
            {
                // CreateDirectory does nothing when the folder already exists, so no existence
                // check is needed; if creation fails the path is still returned, so callers cannot
                // assume the folder exists.
                Directory.CreateDirectory(folderPath); // 如果不存在就创建目录

                return folderPath;
            }
            catch (Exception)
            {
                return folderPath;
            }
        }


        /// <summary>
        /// Returns a new dictionary with two keys. BDConfig maps each host to a single string.
        /// QH360Config maps each host, or host and path, to a nested dictionary holding sign and
        /// secret entries.
        /// </summary>
        public static Dictionary<string, object> SetDefaultConfig()
        {
            Dictionary<string, object> config_dic = new Dictionary<string, object>();
             
            Dictionary<string, object> BDConfig = new Dictionary<string, object>(){
                { "bd-one.example", "BD_KEY_PLACEHOLDER_1" },
                { "bd-two.example",  "BD_KEY_PLACEHOLDER_2" },
                { "bd-three.example",  "BD_KEY_PLACEHOLDER_3" },
                { "bd-four.example",  "BD_KEY_PLACEHOLDER_4" },
                };
            Dictionary<string, object> QH360Config = new Dictionary<string, object>(){

                { "qh-one.example", new Dictionary<string, object>(){
                    { "sign", "SIGN_PLACEHOLDER_1" },
                    { "secret", "SECRET_PLACEHOLDER_1" }
                } },
                { "apps-host.example/a2", new Dictionary<string, object>(){
                    { "sign", "SIGN_PLACEHOLDER_2" },
                    { "secret", "SECRET_PLACEHOLDER_2" }
                } },
                { "apps-host.example/a3", new Dictionary<string, object>(){ { "sign", "SIGN_PLACEHOLDER_3" },{ "secret", "SECRET_PLACEHOLDER_3"} } },
                { "qh-two.example", new Dictionary<string, object>(){ { "sign", "SIGN_PLACEHOLDER_4" },{ "secret", "SECRET_PLACEHOLDER_4"} } },
                { "qh-three.example", new Dictionary<string, object>(){ { "sign", "SIGN_PLACEHOLDER_5" },{ "secret", "SECRET_PLACEHOLDER_5"} } },
                { "qh-four.example", new Dictionary<string, object>(){ { "sign", "SIGN_PLACEHOLDER_6" },{ "secret", "SECRET_PLACEHOLDER_6"} } },
                { "qh-five.example", new Dictionary<string, object>(){ { "sign", "SIGN_PLACEHOLDER_7" },{ "secret", "SECRET_PLACEHOLDER_7"} } },
           
             };
            // These are the only two top-level keys by default; SortDifferentDic adds them
            // whenever an online file leaves them out.
            config_dic.Add("BDConfig", BDConfig);
            config_dic.Add("QH360Config", QH360Config);
             return config_dic;

        }

    }
}
