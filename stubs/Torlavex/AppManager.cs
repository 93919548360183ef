// Stand-in for the vendor's Torlavex SDK entry point (not available here): AppManager.Current
// holds the account (never signed in, not VIP), the payment service (answers unpaid), the
// analysis service (records events in memory, sends nothing) and the app's info.
using System.Threading.Tasks;
using Torlavex.AppBase.Account;
using Torlavex.AppBase.Analysis;
using Torlavex.AppBase.Pay;
using Torlavex.Models.App;

namespace Torlavex.AppBase
{
    public class AppManager
    {
        public static AppManager Current { get; } = new AppManager();

        public AccountService Account { get; } = new AccountService();
        public PaymentService Payment { get; } = new PaymentService();
        public AnalysisService Analysis { get; } = new AnalysisService();
        public AppInfo AppInfo { get; } = new AppInfo();

        /// <summary>No analysis server to connect to: nothing to set up.</summary>
        public Task InitAnalysisAsync(object options)
        {
            return Task.CompletedTask;
        }
    }

    public class AppInfo
    {
        public PublishPlatform Platform { get; set; }
    }
}
