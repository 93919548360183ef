/*
 * Builds paths under the current user's roaming application-data folder and creates directories as
 * needed. It also offers two small helpers: overwriting a text file and leniently parsing a float.
 * GetRootFolder picks the base folder, CreateFileDirectoryIfNeed appends an optional subfolder and
 * makes sure it exists, and CreatUserRoleFilePath adds the file name on top. All members are
 * static and share only the AppName constant.
 */
using System;
using System.Text;
using System.IO;

namespace VideoConverter.ABTest
{
    public class PathUntil
    {
        /// <summary>
        /// Subfolder that GetRootFolder appends unless the caller asks for the bare
        /// application-data folder.
        /// </summary>
        private static readonly string AppName = "VideoConverterSEM";
        /// 公共目录
        public static string GetRootFolder(bool isAPPName = false)
        {
            // When isAPPName is true the AppName subfolder is skipped, so both path helpers below
            // then work directly in application data.
            if (isAPPName)
            {
                return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
            }
            // Joined with a literal backslash, so the result is a Windows path: the roaming folder
            // plus \VideoConverterSEM.
            return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + @"\" + AppName;
        }

        /// <summary>
        /// 公共方法，公共目录下自定义文件的路径,目录不存在则自动生成目录
        /// </summary>
        /// <param name="fileName"></param>
        /// <param name="directoryName"></param>
        public static string CreatUserRoleFilePath(string fileName, string directoryName, bool isAPPName = false)
        {
            // The directory is created before the file name is checked, so even an empty fileName
            // leaves the folder on disk.
            string folderPath = CreateFileDirectoryIfNeed(directoryName, isAPPName);// 获取公用文件目录
            if (string.IsNullOrEmpty(fileName))
            {
                // A null or empty fileName yields an empty string, not the folder path.
                return "";
            }
            return Path.Combine(folderPath, fileName);
        }

        /// <summary>
        /// 公共方法，获取自定义目录的，没有则自己创建目录
        /// </summary>
        /// <param name="directoryName"></param>
        public static string CreateFileDirectoryIfNeed(string directoryName, bool isAPPName = false)
        {
            string folderPath = GetRootFolder(isAPPName);
            // 取得目录字符串

            if (!string.IsNullOrEmpty(directoryName))
            {
                folderPath = Path.Combine(folderPath, directoryName);// 连接起来就是自定义的文件目录
            }
            if (!Directory.Exists(folderPath))
            {
                Directory.CreateDirectory(folderPath); // 如果不存在就创建目录
            }
            return folderPath;
        }

        //txt覆盖写入
        public static void TxtFileOverwrite(string filePath, string txtConteng)
        {
            FileStream stream = new FileStream(filePath, FileMode.Create);
            // On .NET Framework, Encoding.Default is the system ANSI code page, so characters
            // outside that page cannot be kept as written; FileMode.Create above truncates any
            // existing file first.
            byte[] buffer = System.Text.Encoding.Default.GetBytes(txtConteng);
            stream.Write(buffer, 0, buffer.Length);
            stream.Flush();
            stream.Close();
        }

        public static float StrToFloat(object FloatString)
        {
            if (FloatString != null)
            {
                float result;
                // The value is parsed through ToString in the current culture; null or unparsable
                // input gives 0, so a real 0 and a failure look the same to the caller.
                if (float.TryParse(FloatString.ToString(), out result))
                {
                    return result;
                }
                else
                {
                    return 0;
                }
            }
            else
            {
                return 0;
            }

        }
    }
}
