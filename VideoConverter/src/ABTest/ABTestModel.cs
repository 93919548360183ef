/*
 * Shapes that Newtonsoft.Json fills from the A/B and renewal configuration JSON. No attributes
 * rename the properties, so their names are the JSON keys.
 */
using System.Collections.Generic;

namespace VideoConverter.ABTest
{
    public class ABTestModel
    {
        /// <summary>
        /// Compared with "1" in roleAssignments to decide whether an existing group file is reused.
        /// </summary>
        public string isOpen { get; set; }
        public List<string> roleArray { get; set; }
        /// <summary>
        /// One-pair dictionaries of group name to weight string; configeRoluTraffic reads only the
        /// first pair of each.
        /// </summary>
        public List<Dictionary<string,string>> ab_config { get; set; }
        public Dictionary<string, string> ab_price { get; set; }

        public string orginUrl { get; set; }
        public string keywordId { get; set; }
        public string downExeName { get; set; }
        public string keywordid { get; set; }
        public string groupid { get; set; }
        public string planid { get; set; }
        public string creativeid { get; set; }
        public string qhclickid { get; set; }
        public string pageVersion { get; set; }
    }


    public class RenewConfigModel
    {
        public string isOpen { get; set; }
       public List<Dictionary<string,object>> renew_config { get; set; }
    }
}
