/*
 * Fills the billing service's shop with goods and checks what the buy page and retention window
 * view models make of them. The checks cover which of the channel's goods are kept, their order
 * and selected entry, the texts and old prices derived from them, and the placeholders shown when
 * no lifetime plan is offered. The last test pins the configured channel and goods ids that the
 * others read.
 */
using System.Linq;
using System.Threading.Tasks;
using MelreTix.ViewModel;
using Torlavex.AppBase;
using Torlavex.AppBase.Pay;
using VideoConverterConfig;
using Xunit;

namespace CS.Tests
{
    /// <summary>
    /// The billing stand-in offers only what a test puts in its shop; it never takes a payment.
    /// Paying (OpenPayWindow, LoadQrcodeAsync) hands the WPF Window on, which Mono can't load, so
    /// these tests stop at the goods.
    /// </summary>
    public class BuyVipTests
    {
        /// <summary>
        /// The shop is the list on the one static AppManager.Current, so it is cleared first;
        /// otherwise goods from another test would still be offered.
        /// </summary>
        internal static void Offer(params GoodsInfo[] goods)
        {
            var shop = AppManager.Current.Payment.Goods;
            shop.Clear();
            shop.AddRange(goods);
        }

        internal static GoodsInfo Goods(string id, VipType type, decimal price)
        {
            // Name starts out as the id, so a test can tell which goods the view model renames.
            return new GoodsInfo { Id = id, VipType = type, Price = price, Name = id };
        }

        [Fact]
        public async Task BuyVip_LoadsTheChannelsGoods()
        {
            var ids = AccountConfig.GetGoodsID();
            // "other-channel" is not among the configured ids, so it is not expected on the page.
            Offer(Goods(ids[0], VipType.Month, 30m), Goods(ids[1], VipType.Year, 198m),
                Goods(ids[2], VipType.Ever, 298m), Goods("other-channel", VipType.Quarter, 90m));
            var vm = new BuyVipViewModel();

            await vm.LoadDataAsync();

            // The expected order is lifetime, year, month, the reverse of the configured ids, and
            // the first entry is expected to be selected.
            Assert.Equal(new[] { ids[2], ids[1], ids[0] }, vm.GoodsCollection.Select(g => g.Id));
            Assert.Same(vm.GoodsCollection[0], vm.SelectedGoods);
            Assert.False(vm.IsGoodsLoading);
            var ever = vm.GoodsCollection[0];
            Assert.Equal("终身会员", ever.Name);
            Assert.True(ever.Recommended);
            Assert.Equal(318m, ever.OrgPrice);
            // The per-day texts match 198 / 365 ≈ 0.54 for the year plan and 30 / 30 = 1.00 for
            // the month plan.
            Assert.Equal("折合0.54/天", vm.GoodsCollection[1].Desc3);
            Assert.Equal("折合1.00/天", vm.GoodsCollection[2].Desc3);
            Assert.Equal(318m, VIPRetentionWindowViewModel.PermanentOldPrice);
            Assert.Equal(298m, VIPRetentionWindowViewModel.PermanentPrice);
        }

        [Fact]
        public async Task BuyVip_WithoutALifetimePlan_ShowsPlaceholders()
        {
            var ids = AccountConfig.GetGoodsID();
            Offer(Goods(ids[0], VipType.Month, 30m), Goods(ids[1], VipType.Year, 198m));
            var vm = new BuyVipViewModel();

            await vm.LoadDataAsync();

            // Two goods are offered, yet three entries are expected, each carrying the placeholder
            // name.
            Assert.Equal(3, vm.GoodsCollection.Count);
            Assert.All(vm.GoodsCollection, g => Assert.Equal("------", g.Name));
            Assert.False(vm.IsGoodsLoading);
        }

        [Fact]
        public async Task Retention_PricesTheLifetimeOfferAgainstTheBuyPage()
        {
            var ids = AccountConfig.GetGoodsID();
            var retention = AccountConfig.GetRetentionGoodsID().Single();
            Offer(Goods(ids[2], VipType.Ever, 298m), Goods(retention, VipType.Ever, 198m));
            // The buy page is loaded first because that load puts the lifetime prices in
            // VIPRetentionWindowViewModel's statics (see the first test), and the retention offer
            // is priced against them.
            await new BuyVipViewModel().LoadDataAsync();
            var vm = new VIPRetentionWindowViewModel();

            await vm.LoadDataAsync();

            var offer = Assert.Single(vm.GoodsCollection);
            Assert.Equal(retention, offer.Id);
            // The expected figures fit 318 − 198 = 120 for Desc1 and the buy page's lifetime price
            // of 298 for Desc2.
            Assert.Equal(318m, offer.OrgPrice);
            Assert.Equal("120", offer.Desc1);
            Assert.Equal("298", offer.Desc2);
            Assert.Same(offer, vm.SelectedGoods);
        }

        [Fact]
        public void GoodsIds_AreTheConfiguredChannels()
        {
            Assert.Equal(Torlavex.Models.App.PublishPlatform.ThirdPartyLenovo, AccountConfig.PackageChannel);
            Assert.Equal(new[] { "01716", "01717", "01718" }, AccountConfig.GetGoodsID());
            Assert.Equal(new[] { "01719" }, AccountConfig.GetRetentionGoodsID());
            Assert.True(AccountConfig.IsLenovoRetentionDisabled);
        }
    }
}
