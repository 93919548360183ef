// Stand-in for the vendor's MelreTix pay SDK front (not available here): its buy and
// "already purchased" windows belong to the vendor and are not rebuilt, so they show nothing;
// signing in goes to the account stand-in, which stays signed out. Nothing here makes a user VIP.
using System.Threading.Tasks;
using Torlavex.AppBase;
using Torlavex.Models.App;

namespace MelreTix
{
    public class PayHelp
    {
        public static PayHelp Instance { get; } = new PayHelp();

        /// <summary>The channel whose pay services are used.</summary>
        public PublishPlatform DataServicesPlatform { get; set; }

        public Task Login()
        {
            return AppManager.Current.Account.LoginAsync();
        }

        /// <summary>Signs in with saved credentials: there are none, so this is a plain sign-in try.</summary>
        public void LoginByAuto()
        {
            Login();
        }

        /// <summary>The vendor's "already purchased" window: not rebuilt.</summary>
        public void PurchasedMsgView()
        {
        }

        /// <summary>The vendor's buy page, opened from the named place: not rebuilt.</summary>
        public void OpenBuyVipPage(string source = "")
        {
        }
    }
}
