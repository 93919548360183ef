/*
 * Holds this build's channel-dependent account settings: a fixed PackageChannel, payment and
 * merchant identifiers, and install and update times read from AppUtils once, when the type
 * initializes. GetGoodsID and GetRetentionGoodsID switch on PackageChannel to choose that
 * channel's product ID list. IsLenovoRetentionDisabled reports whether the channel is one of two
 * named channels. PackageChannel is readonly, so each of these returns the same result for the
 * life of the process.
 */
using System;
using System.Collections.Generic;
using Torlavex.Models.App;

namespace VideoConverterConfig
{
    public class AccountConfig
    {
        /// <summary>
        /// Every switch below and the retention check branch on this value, so changing it changes
        /// which ID lists the methods return.
        /// </summary>
        public static readonly PublishPlatform PackageChannel = PublishPlatform.ThirdPartyLenovo;
        public static string Logo = "pack://application:,,,/FormatFactory;component/Img/Home_Tite.png";
        public static string abPriceTest = string.Empty;
        public static string PermanentVIPDatime = "2099-01-01";

        public const string AliPay = "YOUR_ALIPAY_APP_ID";
        public const string AuthKey = "YOUR_AUTH_KEY";
        /// <summary>
        /// Set from the creation time of the application base directory the first time the class is
        /// touched, and fixed for the rest of the process.
        /// </summary>
        static public readonly DateTime FirstInstallDateTime = AppUtils.GetInstallDateTime();
        /// <summary>
        /// AppUtils returns the executable's creation time, raised to the install time when it is
        /// earlier, so this is not earlier than the install time read at that moment.
        /// </summary>
        static public readonly DateTime UpdateDateTime = AppUtils.GetUpdateDateTime();
        
        public const string PackageName = "windows.torlavex.formatfactory";
        public const string lenovoMchId = "YOUR_MERCHANT_ID";
        public const string lenovoAppId = "YOUR_APP_ID";
        public const string lenovoPrivateKey = "YOUR_PRIVATE_KEY";

        public static bool IsLenovoRetentionDisabled
        {
            get
            {
                // True only when PackageChannel equals one of the two channels tested; with the
                // value assigned above, this evaluates to true.
                return PackageChannel == PublishPlatform.ChinaThirdPartyJD || PackageChannel == PublishPlatform.ThirdPartyLenovo;
            }
        }

        /// <summary>
        /// Builds a new array on each call. A channel that has a case gets its three IDs in the
        /// listed order; any other channel falls through to default and gets an empty array, not
        /// null.
        /// </summary>
        public static string[] GetGoodsID()
        {
            var list = new List<string>();
            
            switch (PackageChannel)
            {
                //C端
                case PublishPlatform.ChinaSelf:
                    list = new List<string>()
                    {
                        "01721",
                        "01722",
                        "01723"
                    };
                    break;
                //B端
                case PublishPlatform.ChinaEducation:
                    list = new List<string>()
                    {
                        "01626",
                        "01625",
                        "01624"
                    };
                    break;
                //京东
                case PublishPlatform.ChinaThirdPartyJD:
                    list = new List<string>()
                    {
                        "01268",
                        "01269",
                        "01270"
                    };
                    break;
                //百度
                case PublishPlatform.ChinaThirdPartyBaidu:
                    list = new List<string>()
                    {
                        "01728",
                        "01727",
                        "01726"
                    };
                    break;
                //微软
                case PublishPlatform.Microsoft:
                    list = new List<string>()
                    {
                        "9MT1RW2BCM4H",
                        "9PN0N0M499K0",
                        "9PN0G4K49FQM"
                    };
                    break;
                //联想
                case PublishPlatform.ThirdPartyLenovo:
                    list = new List<string>()
                    {
                        "01716",
                        "01717",
                        "01718"
                    };
                    break;
                default:
                    break;
            }

            return list.ToArray();
        }

        /// <summary>
        /// Uses the same switch as GetGoodsID, but each case yields at most one ID. The result is
        /// empty for the Microsoft case and for channels without a case, so callers must handle a
        /// zero-length array.
        /// </summary>
        public static string[] GetRetentionGoodsID()
        {
            var list = new List<string>();

            switch (PackageChannel)
            {
                //C端
                case PublishPlatform.ChinaSelf:
                    list = new List<string>()
                    {
                        "01724"
                    };
                    break;
                //B端
                case PublishPlatform.ChinaEducation:
                    list = new List<string>()
                    {
                        "01623"
                    };
                    break;
                //京东
                case PublishPlatform.ChinaThirdPartyJD:
                    list = new List<string>()
                    {
                        "01271"
                    };
                    break;
                //百度
                case PublishPlatform.ChinaThirdPartyBaidu:
                    list = new List<string>()
                    {
                        "01725"
                    };
                    break;
                //微软
                case PublishPlatform.Microsoft:
                    // No list is assigned here, so this channel returns the empty array, like the
                    // default branch.
                    break;
                //联想
                case PublishPlatform.ThirdPartyLenovo:
                    list = new List<string>()
                    {
                        "01719"
                    };
                    break;
                default:
                    break;
            }

            return list.ToArray();
        }
    }
}
