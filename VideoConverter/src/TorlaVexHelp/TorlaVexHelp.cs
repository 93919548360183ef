/*
 * Builds report field lists and request header values from the publish channel, campaign data and
 * local config files. SendInstallReport works out an active time in Unix milliseconds, either from
 * a parsed first launch time or from the app folder's creation time. AddTorlaVexHeaderKey adds
 * non-empty campaign values to the dictionary from ABTest.HeaderDic, then fills config_version and
 * config_rule through GetConfigVersion. GetConfigVersion reads text files under the roaming
 * application data folder, named from GetConfigLocationFile. SendCustomReporty and
 * SendRegisterReporty turn their non-empty arguments into name/value field lists. Every method
 * except SendInstallReport catches all exceptions, so callers never see a failure.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace VideoConverter.TorlaVexHelp
{
public class TorlaVexHelp
{
    /// <summary>
    /// Only the Aud and Eng package channels do any work; every other channel returns at once.
    /// </summary>
    public static void SendInstallReport(string firstLaunchTime)
        {
            var channel = VideoConverterConfig.AccountConfig.PackageChannel;
            if (channel == Torlavex.Models.App.PublishPlatform.Aud || channel == Torlavex.Models.App.PublishPlatform.Eng)
            {
                long longTime;
                DirectoryInfo directoryInfo = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
                
                DateTime? configTime = null;
                DateTime parsedTime;
                // A null, empty or unparsable firstLaunchTime leaves configTime null, which
                // switches the source to the folder creation time; parsing uses the current
                // culture.
                if (DateTime.TryParse(firstLaunchTime, out parsedTime))
                {
                    configTime = parsedTime;
                }
                
                if (configTime.HasValue)
                {
                    // The DateTimeOffset constructor takes an Unspecified or Local value as local
                    // time and applies the machine's offset; e.g. a local 08:00 on a +08:00
                    // machine yields the milliseconds for 00:00 UTC.
                    longTime = new DateTimeOffset(configTime.Value).ToUnixTimeMilliseconds();
                }
                else
                {
                    longTime = new DateTimeOffset(directoryInfo.CreationTime).ToUnixTimeMilliseconds();
                }
                
                // Three single-entry field lists carry the state labels for the install,
                // launch-click and started stages, and resolutions carries active_time.
                List<KeyValuePair<string, object>>  fields = new List<KeyValuePair<string, object>>();
                fields.Add(new KeyValuePair<string, object>("state", "安装成功"));
            
                List<KeyValuePair<string, object>>  fields1 = new List<KeyValuePair<string, object>>();
                fields1.Add(new KeyValuePair<string, object>("state", "点击启动按钮"));
            
                List<KeyValuePair<string, object>>  fields2 = new List<KeyValuePair<string, object>>();
                fields2.Add(new KeyValuePair<string, object>("state", "成功启动软件"));
            
            
                List<KeyValuePair<string, object>>  resolutions = new List<KeyValuePair<string, object>>();
                resolutions.Add(new KeyValuePair<string, object>("active_time", longTime));
            }
        }


    /// <summary>
    /// A null model adds nothing. Dictionary.Add throws if the dictionary already holds a key such
    /// as kid, and the catch below then ends the method quietly, leaving any later keys unadded.
    /// </summary>
    public static void  AddTorlaVexHeaderKey(VideoConverter.ABTest.ABTestModel model)
        {
            try
            {
                {
                    if (model != null)
                    {
                        // Keys are added to the dictionary that HeaderDic returns; if it returns
                        // null, a new dictionary is created here and lives only inside this call.
                        var head = VideoConverter.ABTest.ABTest.HeaderDic();
                    
                        if (head == null)
                        {
                            head = new Dictionary<string, string>();
                        }
                    
                        if (!string.IsNullOrEmpty(model.keywordId))
                            head.Add("kid", model.keywordId);
                        if (!string.IsNullOrEmpty(model.downExeName))
                        {
                            head.Add("downExexName", model.downExeName);
                        }
            
                        if (!string.IsNullOrEmpty(model.planid))
                        {
                            head.Add("planid", model.planid);
                        }
            
                        if (!string.IsNullOrEmpty(model.creativeid))
                        {
                            head.Add("creativeid", model.creativeid);
                        }
            
                        if (!string.IsNullOrEmpty(model.groupid))
                        {
                            head.Add("groupid", model.groupid);
                        }
            
                        if (!string.IsNullOrEmpty(model.qhclickid))
                        {
                            head.Add("qhclickid", model.qhclickid);
                        }
            
                        if (!string.IsNullOrEmpty(model.pageVersion))
                        {
                            head.Add("pageVersion", model.pageVersion);
                        }

                        // config_version and config_rule are filled only when absent, from
                        // GetConfigVersion(0) and GetConfigVersion(1), and are skipped when the
                        // file text is empty or the file is missing.
                        if (!head.ContainsKey("config_version"))
                        {
                            var f = GetConfigVersion(0);
                            if (!string.IsNullOrEmpty(f))
                            {
                                head.Add("config_version", f);
                            }
                        }

                        if (!head.ContainsKey("config_rule"))
                        {
                            var f = GetConfigVersion(1);
                            if (!string.IsNullOrEmpty(f))
                            {
                                head.Add("config_rule", f);
                            }
                        }
          
                        foreach (var item in head.Keys)
                        {
                            var v = head[item];
                        }
                    }
                }
            }
            catch (Exception ex)
            {
            }
        }

    /// <summary>
    /// Returns early on an empty eventName; otherwise each non-empty argument becomes one field in
    /// the fixed order Location, ActionType, EventStatus, FailReason, so giving only Location and
    /// FailReason yields two fields.
    /// </summary>
    public static void SendCustomReporty(string eventName, string Location,string ActionType,string EventStatus ="", string FailReason = "")
        {
            try
            {
                if (string.IsNullOrEmpty(eventName))
                {
                    return;
                }

                List<KeyValuePair<string, object>>  fields = new List<KeyValuePair<string, object>>();
                if (!string.IsNullOrEmpty(Location))
                {
                    KeyValuePair<string, object> field = new KeyValuePair<string, object>("Location", Location);
                    fields.Add(field);
                }

                if (!string.IsNullOrEmpty(ActionType))
                {
                    KeyValuePair<string, object> field = new KeyValuePair<string, object>("ActionType", ActionType);
                    fields.Add(field);
                }

                if (!string.IsNullOrEmpty(EventStatus))
                {
                    KeyValuePair<string, object> field = new KeyValuePair<string, object>("EventStatus", EventStatus);
                    fields.Add(field);
                }

                if (!string.IsNullOrEmpty(FailReason))
                {
                    KeyValuePair<string, object> field = new KeyValuePair<string, object>("FailReason", FailReason);
                    fields.Add(field);
                }

                var f = fields.Count();
                
            }
            catch (Exception ex)
            {
                
            }
        }
    
    public static string GetConfigLocationFile()
    {
        try
        {
            return "";
        }
        catch (Exception e)
        {
            return "";
        }
    }

    /// <summary>
    /// Type 0 reads the -version.txt file and any other type reads the plain .txt file, both under
    /// VideoConverterFormatInstallerConfig in roaming application data; a missing file or a read
    /// error yields an empty string.
    /// </summary>
    public static string GetConfigVersion(int type)
    {
        try
        {
            var b = "";
            var fileName = GetConfigLocationFile();
            var outputDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "VideoConverterFormatInstallerConfig");
            if (type == 0)
            {
                string versionFilePath =
                    Path.Combine(outputDir, $"{fileName}-version.txt");
                if (File.Exists(versionFilePath))
                {
                    b = File.ReadAllText(versionFilePath);
                }
            }
            else
            {
                string infoFilePath =
                    Path.Combine(outputDir, $"{fileName}.txt");
                
                if (File.Exists(infoFilePath))
                {
                    b = File.ReadAllText(infoFilePath);
                }
            }
            return b;
        }
        catch (Exception e)
        {
            return "";
        }
    }

     /// <summary>
     /// Follows the same pattern as SendCustomReporty but with only Location and Login fields; an
     /// empty eventName returns before anything is built.
     /// </summary>
     public static void SendRegisterReporty(string eventName, string Location,string Login)
        {
            try
            {
                if (string.IsNullOrEmpty(eventName))
                {
                    return;
                }

                List<KeyValuePair<string, object>>  fields = new List<KeyValuePair<string, object>>();
                if (!string.IsNullOrEmpty(Location))
                {
                    KeyValuePair<string, object> field = new KeyValuePair<string, object>("Location", Location);
                    fields.Add(field);
                }

                if (!string.IsNullOrEmpty(Login))
                {
                    KeyValuePair<string, object> field = new KeyValuePair<string, object>("Login", Login);
                    fields.Add(field);
                }
                var f = fields.Count();
                
            }
            catch (Exception ex)
            {
                
            }
        }
    
    }
}
