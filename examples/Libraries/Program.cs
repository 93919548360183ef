// Example: does the caller's part for two libraries that the programs don't call. It reports to
// BrabeRio's analytics helper, then runs MelreTixViewModel's buy view models as the vendor's pay SDK would when it
// opens its buy windows, on goods that it puts into the billing stand-in here. Paying is left out:
// every purchase path hands a WPF Window on, which Mono can't load (see README).
using System;
using System.Collections.Generic;
using System.Linq;
using BrabeRio;
using MelreTix;
using MelreTix.ViewModel;
using Torlavex.AppBase;
using Torlavex.AppBase.Pay;
using VideoConverterConfig;

namespace Libraries
{
    internal static class Program
    {
        private static void Main()
        {
            BrabeRioHelper.Init();
            BrabeRioHelper.brabeRioHelper.ReportCustomEvent("example_event", new List<KeyValuePair<string, object>>
            {
                new KeyValuePair<string, object>("Location", "home"),
                new KeyValuePair<string, object>("count", 2),
            });
            BrabeRioHelper.brabeRioHelper.ReportException(new InvalidOperationException("example error"));
            var analysis = AppManager.Current.Analysis;
            foreach (var e in analysis.Events)
                Console.WriteLine("event " + e.EventName + ": " + string.Join(", ", e.Params.Select(p => p.Key + "=" + p.Value)));
            foreach (var e in analysis.Exceptions)
                Console.WriteLine("exception " + e.GetType().Name + ": " + e.Message);

            // The buy window runs LoadedCommand, then loads the goods.
            Stock();
            var buy = new BuyVipViewModel();
            try
            {
                buy.LoadedCommand.Execute(null);
            }
            catch (Exception e)
            {
                Console.WriteLine("buy page loaded command stops: " + e.GetBaseException().Message);
            }
            buy.LoadDataAsync().Wait();
            Print("buy page", buy);

            // The retention offer is priced against the buy page's lifetime plan.
            Stock();
            var retention = new VIPRetentionWindowViewModel();
            retention.LoadDataAsync().Wait();
            Print("retention offer", retention);

            Stock();
            var microsoft = new MicrosoftBuyVIPWindowViewModel();
            microsoft.LoadDataAsync().Wait();
            Print("Microsoft store page", microsoft);
        }

        /// <summary>Puts fresh goods into the billing stand-in, as its shop would give them.</summary>
        private static void Stock()
        {
            var ids = AccountConfig.GetGoodsID();
            var shop = AppManager.Current.Payment.Goods;
            shop.Clear();
            shop.Add(new GoodsInfo { Id = ids[0], Name = ids[0], VipType = VipType.Month, Price = 30m });
            shop.Add(new GoodsInfo { Id = ids[1], Name = ids[1], VipType = VipType.Year, Price = 198m });
            shop.Add(new GoodsInfo { Id = ids[2], Name = ids[2], VipType = VipType.Ever, Price = 298m });
            shop.Add(new GoodsInfo { Id = AccountConfig.GetRetentionGoodsID()[0], Name = "retention", VipType = VipType.Ever, Price = 198m });
        }

        private static void Print(string page, GoodsWindowVm vm)
        {
            Console.WriteLine(page + ":");
            foreach (var g in vm.GoodsCollection)
                Console.WriteLine("  " + g.Id + " " + g.Name + " " + g.Unit + g.Price + (g.OrgPrice != 0 ? " (was " + g.OrgPrice + ")" : ""));
        }
    }
}
