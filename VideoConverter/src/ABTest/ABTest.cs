/*
 * Works out the user's A/B test group for each named test and keeps it in a per-user text file.
 * ABRouleConfig downloads the remote JSON configuration to locationPath. GetUserRole and HeaderDic
 * read the stored group, and when none is stored they parse the bundled
 * ABTest\VideoConverter-ABTest.json in the application base folder through analyticalData,
 * roleAssignments and configeRoluTraffic. Exceptions are caught inside each method, and where a
 * group is being worked out, a failure yields "a".
 */
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Text;
using System.IO;

namespace VideoConverter.ABTest {
    public  class ABTest {
        public static string url = "http://feedback.apps.example/VideoConverter/VideoConverter-ABTest.json";
        /// <summary>
        /// Built once, when the type is first used, from the file name and the "ABTest" folder.
        /// </summary>
        public static string locationPath = PathUntil.CreatUserRoleFilePath("VideoConverter-ABTest.json", "ABTest");
        /// <summary>
        /// Folder name passed to CreatUserRoleFilePath for the stored group files.
        /// </summary>
        public static string userRoleFoderName = "ABTestRoleFile";
        public  static string userVipWondowFileName = "vipWindowRole.txt";
        /// <summary>
        /// Names of the tests that HeaderDic reports. Each is also the key looked up in the JSON
        /// configuration and, with ".txt" added, the name of its group file.
        /// </summary>
        public string[] TestNameArray =>new List<string>() { "vipWindowRole"}.ToArray();
        private Random random = new Random();
        public void ABRouleConfig() {
            DownloadFile(url, locationPath);
        }
       /// <summary>
       /// Streams the response into locationPath in 2048-byte chunks, and FileMode.Create replaces
       /// any earlier copy. Any failure, including an error HTTP status that GetResponse raises as
       /// a WebException, is caught and only its message is printed.
       /// </summary>
       public  void DownloadFile(string url, string locationPath) {
            try {
                var httpWebRequest = (HttpWebRequest)WebRequest.Create(url);
                var httpRequest = (HttpWebResponse)httpWebRequest.GetResponse();
                // 打开网络输入流
                using (Stream networkStream = httpRequest.GetResponseStream()) // 获取远程文件流
                {
                    long totalSize = httpRequest.ContentLength;   // 获取远程文件的大小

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
                    // Reached only after the whole body has been written.
                    downLoadOver();
            }
            catch (Exception ex) {
                try {
                    string abConfig = System.IO.File.ReadAllText(locationPath, Encoding.UTF8);
                }
                catch (Exception ext) {
                }
                Console.WriteLine(ex.Message);
            }
        }

        /// <summary>
        /// Reads the downloaded file if it exists, otherwise the bundled copy; an error reading the
        /// bundled copy is ignored.
        /// </summary>
        public void downLoadOver() {
            if (System.IO.File.Exists(locationPath)) {
                string abConfig=   System.IO.File.ReadAllText(locationPath, Encoding.UTF8);
                return;
            }
            try {
               string abConfig= System.IO.File.ReadAllText(AppDomain.CurrentDomain.BaseDirectory + "ABTest\\VideoConverter-ABTest.json", Encoding.UTF8);
            }
            catch (Exception ext) {
            }
        }
        /// <summary>
        /// Parses textContent as a JSON object. When it has keyWord and fileName is keyWord plus
        /// ".txt", it turns that entry into an ABTestModel and lets roleAssignments choose the
        /// group. Example: keyWord "vipWindowRole" matches only fileName "vipWindowRole.txt". Any
        /// other pair, bad JSON or a JSON null returns defaultRule.
        /// </summary>
        public string analyticalData(string textContent ,string fileName,string keyWord,string defaultRule = "a") {
            string rule = defaultRule;
            string fileNameKeyWord = keyWord+".txt";
            try {
                Dictionary<Object, Object> dics = JsonConvert.DeserializeObject<Dictionary<Object, Object>>(textContent);
                if (dics.ContainsKey(keyWord)&&fileName.Equals(fileNameKeyWord)) {
                    Object obj;
                    dics.TryGetValue(keyWord, out obj);
                    // The entry arrives as a loosely typed JSON object, so it is serialised and
                    // read back to get an ABTestModel.
                    ABTestModel model = JsonConvert.DeserializeObject<ABTestModel>(JsonConvert.SerializeObject(obj));
                    rule = roleAssignments(model,fileName,keyWord,defaultRule);
                  
                }
            }
            catch (Exception ext) {

            }
            return rule;
        }

      public string roleAssignments(ABTestModel model, string fileName, string keyWord, string defaultRule = "a") {
            string rule = defaultRule ;
            // For an open test (isOpen "1"), an existing group file is reused; otherwise a group
            // is drawn by weight.
            if (model.isOpen == "1") {
                string roleFilePath = PathUntil.CreatUserRoleFilePath(fileName, userRoleFoderName);
                if (File.Exists(roleFilePath)) {
                    rule = File.ReadAllText(roleFilePath);
                }else {
                    rule = configeRoluTraffic(model);
                }
            }
            // A value longer than one character is replaced by a fresh weighted draw whenever that
            // draw is non-empty.
            if (!string.IsNullOrEmpty(rule) && rule.Length >1) {
                string ruleConfig = configeRoluTraffic(model);
                if (!string.IsNullOrEmpty(ruleConfig)) {
                    rule = ruleConfig;
                }
            }
            // Writes over the per-user file that NoRoleAssigned reads first, so later calls return
            // the stored value without parsing the configuration.
            string filePath = PathUntil.CreatUserRoleFilePath(fileName, userRoleFoderName);
            if (string.IsNullOrEmpty(rule)) rule = defaultRule;
            PathUntil.TxtFileOverwrite(filePath,rule);
            return rule;
        }
        /// <summary>
        /// Weighted draw over ab_config. Each entry is a one-pair dictionary of group name to
        /// weight string; the weight is scaled by 100 and rounded, and the first group whose
        /// running total exceeds a random number in [0, total) wins. Example: a "0.3" and b "0.7"
        /// give 30 and 70; a draw of 45 passes 30 and stops at 100, so "b". A null or empty list, a
        /// total of 0, a negative total or an empty dictionary all end in "a".
        /// </summary>
        public string configeRoluTraffic(ABTestModel model) {
            string rule = "a";
        
            try {
                if (model.ab_config!=null&& model.ab_config.Count > 0) {
                    int totalWeight = 0;
                    foreach (Dictionary<string,string> dic in model.ab_config) {
                        float tempFloat = PathUntil.StrToFloat(dic.First().Value) * 100;
                        totalWeight += (int)Math.Round(tempFloat,0);
                    }
                    int randomNumber = this.random.Next(0, totalWeight);
                    int initialTest = 0;
                    foreach (Dictionary<string, string> dic in model.ab_config) {
                        float tempFloat = PathUntil.StrToFloat(dic.First().Value) * 100;
                       initialTest += (int)Math.Round(tempFloat, 0);
                        if (initialTest > randomNumber) {
                            rule = dic.First().Key;
                            return rule;
                        }
                    }
                }
            }
            catch (Exception ext) {
            }
            return rule;
        }

        /// <summary>
        /// Returns the stored group from filePath when it has text; otherwise works out the group
        /// from the bundled configuration. The key is fixed to "vipWindowRole", so any other
        /// fileName gets "a". A missing or unreadable bundled file also gives "a".
        /// </summary>
        public string NoRoleAssigned(string filePath, string fileName) {
            string rule = "";
            try {
                if (File.Exists(filePath)) {
                    rule = File.ReadAllText(filePath);
                }
                if (string.IsNullOrEmpty(rule)) {
                    string abConfig = File.ReadAllText(AppDomain.CurrentDomain.BaseDirectory + "ABTest\\VideoConverter-ABTest.json", Encoding.UTF8);
                    rule = analyticalData(abConfig, fileName, "vipWindowRole", "a");
                }
            }
            catch (Exception ext) {
                rule = "a";
            }
            return rule;
        }

        /// <summary>
        /// fileName is the group file name including ".txt", for example "vipWindowRole.txt".
        /// </summary>
        public static string GetUserRole(string fileName) {
            try {
                ABTest aB_Test = new ABTest();
                string filePath = PathUntil.CreatUserRoleFilePath(fileName, userRoleFoderName);
                return aB_Test.NoRoleAssigned(filePath,fileName);
            }
            catch (Exception ext) {
                return "a";
            }
        }
        public static string  GetLocationABRole(string fileName) {
            return GetUserRole(fileName);
        }

        /// <summary>
        /// Maps each name in TestNameArray to its group. The first test with an empty group stops
        /// the loop, so the tests after it are left out.
        /// </summary>
        public static Dictionary<string, string> HeaderDic() {
            ABTest aB_Test = new ABTest();
            Dictionary<string, string> tempDic = new Dictionary<string, string>();
            foreach (var fileName in aB_Test.TestNameArray) {
                if (string.IsNullOrEmpty(GetLocationABRole(fileName+".txt"))) {
                    break;
                }
                tempDic.Add(fileName, GetLocationABRole(fileName + ".txt"));
            }

            return tempDic;
        }
    }
}
