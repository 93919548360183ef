/*
 * Keeps the application's settings as one shared instance, read from an XML file under the user's
 * Documents folder on first use of the class and written back by Save. The static constructor sets
 * the data folder before loading, so the path is ready before any file access. Each load, whether
 * from the file or from defaults, also writes the first launch time to the registry under
 * first_launch_time. Any failure while reading produces fresh defaults instead of an exception.
 */
using System;
using System.IO;
using System.Security.Cryptography;
using System.Xml.Serialization;
using VideoConverterConfig;
using static System.Environment;

namespace VideoConverter.Models
{
    /// <summary>
    /// FirstLaunchTime is the only public instance property, so it is the only value XmlSerializer
    /// stores in the file.
    /// </summary>
    public class SettingConfig
    {
        #region constant variant

        public const string ConfigFileName = "Config.xml";
        #endregion

        #region static variant
        //我的文档（Documents）＞VideoConverterData
        public static string CurrentPah;
        #endregion

        #region Configure variant

        /// <summary>
        /// The first launch time.
        /// </summary>
        public string FirstLaunchTime
        {
            get;
            set;
        }
        #endregion
        #region constructor and destructor
        /// <summary>
        /// Initializes static members of the <see cref="SettingConfig"/> class.
        /// </summary>
        static SettingConfig()
        {
            // This must run before LoadConfigFromXML on the next line, because ConfigFilePath is
            // built from this folder.
            CurrentPah = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal, Environment.SpecialFolderOption.None), "VideoConverterData");
            Instance = LoadConfigFromXML();
        }
        #endregion
        #region properties
        /// <summary>
        /// Gets the instance.
        /// </summary>
        public static SettingConfig Instance
        {
            get;
            set;
        }
        /// <summary>
        /// 配置文件路径
        /// </summary>
        [XmlIgnore]
        public static string ConfigFilePath
        {
            get
            {
                // The result is <Documents>\VideoConverterData\Config.xml.
                return CurrentPah + "\\" + ConfigFileName;
            }
        }

        #endregion

        #region public mothod


        /// <summary>
        ///   从配置文件读入配置
        /// </summary>
        public static SettingConfig LoadConfigFromXML()
        {
            try
            {

                //判断文件是否存在
                if (File.Exists(ConfigFilePath))
                {
                    //读取存储的配置文件
                    XmlSerializer mySerializer = new XmlSerializer(typeof(SettingConfig));
                    using (FileStream myFileStream = File.OpenRead(ConfigFilePath))
                    {
                        SettingConfig tempSettingConfig = (SettingConfig) mySerializer.Deserialize(myFileStream);

                        // The time stored in the file overwrites the registry value on every load.
                        UserConfigureHelper.SetRegistryKey("first_launch_time", tempSettingConfig.FirstLaunchTime);

                        return tempSettingConfig;
                    }
                }
                else
                {

                    // Defaults are returned here but not saved, so the file only exists after Save
                    // is called.
                    return GetDefaultSettingConfig();

                }
            }
            catch (Exception ex)
            {

                // A missing folder, an unreadable file or malformed XML all end here, which resets
                // the first launch time to now.
                return GetDefaultSettingConfig();
            }
            //没有文件返回系统默认配置
        }


        /// <summary>
        /// 将配置保存成xml供下一次使用
        /// </summary>
        internal void Save()
        {
            try
            {
                if (!System.IO.Directory.Exists(CurrentPah))
                {
                    System.IO.Directory.CreateDirectory(CurrentPah);//如果没有指定路径的文件夹则创建一个
                }
                XmlSerializer mySerializer = new XmlSerializer(typeof(SettingConfig));
                // 使用FileStream来往文件中写入内容
                using (FileStream myFileStream = File.Create(ConfigFilePath))
                {
                    // File.Create truncates any existing file, so the whole file is replaced by
                    // this object's state. Any exception is caught, and Save returns normally.
                    mySerializer.Serialize(myFileStream, this);
                }
            }
            catch (Exception ex)
            {
            }
        }

        #endregion
        /// <summary>
        /// Builds first-run settings whose launch time is now, formatted as yyyy-MM-dd HH:mm:ss,
        /// and records that time in the registry as well.
        /// </summary>
        static SettingConfig GetDefaultSettingConfig()
        {

            var currentTime = System.DateTime.Now
                .ToString("yyyy-MM-dd HH:mm:ss");

            SettingConfig Default = new SettingConfig();
            Default.FirstLaunchTime = System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss");


            UserConfigureHelper.SetRegistryKey("first_launch_time", currentTime);


            return Default;
        }


    }
}
