/*
 * Holds the process-wide online configuration. It loads installer source data from a JSON file,
 * downloads a JSON configuration file to a local path, and merges whatever it reads with the
 * built-in defaults from SemUtil. The static fields are set when the type is first touched, which
 * at once creates the local configuration folder and reads the source data. CompletDownConfigFile
 * fetches the remote file and fills config_dic. GetLocationAccountData fills config_dic from the
 * last downloaded copy or from the defaults alone, so it serves as the fallback when the download
 * fails. Every method swallows exceptions and signals failure through its return value or by
 * falling back to defaults.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.Reflection;
using System.Web;
using System.Web.Script.Serialization;
using VideoConverter.ABTest;
using VideoConverter.ABTest.SemHelp;
using static System.Collections.Specialized.BitVector32;
using System.IO;
using VideoConverter;

namespace VideoConverter.ABTest.SemHelp
{
    public class SemHelp
    {
        // 最后下载得到的地址
        public static string url = @"http://config.example/FormatInstaller-Config.json";
        /// <summary>
        /// Evaluated during static initialization, so it creates the VideoConverterInstaller folder
        /// under application data as a side effect; both the download and the local read use this
        /// path.
        /// </summary>
        public static string locationPath = SemUtil.CreatUserRoleFilePath("FormatInstaller-Config.json", "VideoConverterInstaller");
        public static string BD_Url = "";
        /// <summary>
        /// Filled by GetSemDicData during type initialization; it stays null when the source file
        /// is absent or cannot be parsed.
        /// </summary>
        public static Dictionary<string, object> SemDic = GetSemDicData();

        public static string config_sign = string.Empty;
        public static string config_secret = string.Empty;
        public static string config_token = string.Empty;
        /// <summary>
        /// Merged configuration in which online keys win over defaults; it is null until
        /// CompletDownConfigFile or GetLocationAccountData has run.
        /// </summary>
        public static Dictionary<string, object> config_dic;

        /// <summary>
        /// Reads source.vid as a JSON object from the installer's application-data folder;
        /// Newtonsoft yields nested objects as JObject and arrays as JArray, so callers must cast
        /// the values to those types.
        /// </summary>
        public static Dictionary<string, object> GetSemDicData()
        {
            try
            {
                string path = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "VideoConverterFormatInstaller");

                try
                {
                    System.Version version = Assembly.GetExecutingAssembly().GetName().Version;
                    string version_string = version.ToString(3);
                    string fileName = "source.vid";
                    string filePath = System.IO.Path.Combine(path, fileName);
                    if (File.Exists(filePath))
                    {
                        SemDic = Newtonsoft.Json.JsonConvert.DeserializeObject<Dictionary<string, object>>(File.ReadAllText(filePath));
                        return SemDic;
                    }
                    else
                    {
                        string Iontype = Path.Combine(path, @"source.vid");
                        if (File.Exists(Iontype))
                        {
                            SemDic = Newtonsoft.Json.JsonConvert.DeserializeObject<Dictionary<string, object>>(File.ReadAllText(Iontype));
                            return SemDic;
                        }
                        return null;
                    }
                }
                catch (Exception)
                {
                }
                return null;
            }
            catch (Exception)
            {
                return null;
            }
        }

        public delegate void SemHelpDelegate();
        /// <summary>
        /// Parameterless callback held per instance, while every other member is static.
        /// </summary>
        public SemHelpDelegate SureDelegate { get; set; }

        /// <summary>
        /// Returns the whole text of DownExeName.txt in the installer folder, including any
        /// trailing newline, or an empty string when the file does not exist.
        /// </summary>
        public static string GetExeName()
        {
            string path = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "VideoConverterFormatInstaller");
            string locationPath = Path.Combine(path, "DownExeName.txt");
            if (File.Exists(locationPath))
            {
                return File.ReadAllText(locationPath);
            }
            return "";
        }

        /// <summary>
        /// Downloads the remote JSON to locationPath, overwriting any earlier copy, then parses it
        /// and merges in the defaults. It returns true only when the whole chain succeeds. Any
        /// network, file or parse error returns false and leaves config_dic unchanged, because
        /// config_dic is assigned last.
        /// </summary>
        public static bool CompletDownConfigFile()
        {
            try
            {
                WebRequest myWebRequest = WebRequest.Create(url);
                string tempPath = locationPath + ".tmp";
                using (HttpWebResponse response = (HttpWebResponse)myWebRequest.GetResponse())
                using (Stream netStream = response.GetResponseStream())
                using (Stream fileStream = new FileStream(tempPath, FileMode.Create))
                {
                    long len = response.ContentLength;
                    long totalDownloadedByte = 0;
                    byte[] nbytes = new byte[2048];
                    // Copies the response in 2048-byte chunks until Read returns 0, which marks the
                    // end of the stream.
                    int nReadSize = netStream.Read(nbytes, 0, nbytes.Length);
                    while (nReadSize > 0)
                    {
                        totalDownloadedByte = nReadSize + totalDownloadedByte;
                        fileStream.Write(nbytes, 0, nReadSize);
                        nReadSize = netStream.Read(nbytes, 0, nbytes.Length);
                    }
                    // The file stream is closed before the file is read back, so every written byte is
                    // on disk before ReadAllText runs.
                    fileStream.Close();
                    netStream.Close();
                }
                File.Copy(tempPath, locationPath, true);
                File.Delete(tempPath);
                if (File.Exists(locationPath))
                {
                    string jsonStr = File.ReadAllText(locationPath);
                    JavaScriptSerializer serializerLocation = new JavaScriptSerializer();
                    Dictionary<string, object> defaultDic = SemUtil.SetDefaultConfig();
                    // JavaScriptSerializer turns nested objects into Dictionary<string, object>,
                    // the same shape SetDefaultConfig builds, so online and default values can be
                    // read the same way.
                    config_dic = SortDifferentDic(serializerLocation.Deserialize<Dictionary<string, object>>(jsonStr), defaultDic);
                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch (Exception)
            {
                return false;
            }

        }
        /// <summary>
        /// Adds each default key that the online dictionary lacks, mutating and returning
        /// onlineDic; keys already present keep their online value. Example: online {BDConfig: X}
        /// with defaults {BDConfig: D, QH360Config: Q} gives {BDConfig: X, QH360Config: Q}. The
        /// merge is shallow, so a nested dictionary is never combined key by key.
        /// </summary>
        public static Dictionary<string, object> SortDifferentDic(Dictionary<string, object> onlineDic, Dictionary<string, object> locationDic)
        {
            try
            {
                // A null online dictionary becomes an empty one, so the result is then just the
                // defaults.
                if (onlineDic == null)
                {
                    onlineDic = new Dictionary<string, object>();
                }
                foreach (KeyValuePair<string, object> pair in locationDic)
                {
                    if (!onlineDic.ContainsKey(pair.Key))
                    {
                        onlineDic.Add(pair.Key, pair.Value);
                    }
                }
                return onlineDic;
            }
            catch (Exception)
            {
                return onlineDic;
            }
        }

        /// <summary>
        /// Offline path: rebuilds config_dic from the previously downloaded file merged with
        /// defaults, or from defaults alone when the file is missing or invalid. After this call
        /// config_dic is therefore never null.
        /// </summary>
        public static void GetLocationAccountData()
        {
            try
            {
                if (File.Exists(locationPath))
                {
                    string jsonStr = File.ReadAllText(locationPath);

                    JavaScriptSerializer serializerLocation = new JavaScriptSerializer();
                    Dictionary<string, object> defaultDic = SemUtil.SetDefaultConfig();
                    config_dic = SortDifferentDic(serializerLocation.Deserialize<Dictionary<string, object>>(jsonStr), defaultDic);
                    Console.WriteLine("获取本地");
                }
                else
                {
                    config_dic = SemUtil.SetDefaultConfig();
                }

            }
            catch (Exception)
            {
                config_dic = SemUtil.SetDefaultConfig();
            }
        }

    }
}
