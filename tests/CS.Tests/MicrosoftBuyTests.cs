/*
 * Checks that the Microsoft buy window's view model loads the channel's goods lifetime first and
 * selects the first one. The lifetime and month entries are expected to get new names and a ￥
 * unit, while the quarter entry keeps its id as its name and gets no unit.
 */
using System.Linq;
using System.Threading.Tasks;
using MelreTix.ViewModel;
using Torlavex.AppBase.Pay;
using VideoConverterConfig;
using Xunit;
using static CS.Tests.BuyVipTests;

namespace CS.Tests
{
    public class MicrosoftBuyTests
    {
        [Fact]
        public async Task MicrosoftBuy_LoadsAndNamesTheChannelsGoods()
        {
            var ids = AccountConfig.GetGoodsID();
            // A quarter plan takes the middle slot here, where the buy page tests use a year plan,
            // so the naming of each VipType can be told apart.
            Offer(Goods(ids[0], VipType.Month, 30m), Goods(ids[1], VipType.Quarter, 60m),
                Goods(ids[2], VipType.Ever, 298m));
            var vm = new MicrosoftBuyVIPWindowViewModel();

            await vm.LoadDataAsync();

            Assert.Equal(new[] { ids[2], ids[1], ids[0] }, vm.GoodsCollection.Select(g => g.Id));
            Assert.Same(vm.GoodsCollection[0], vm.SelectedGoods);
            var ever = vm.GoodsCollection[0];
            var quarter = vm.GoodsCollection[1];
            var month = vm.GoodsCollection[2];
            Assert.True(ever.Recommended);
            Assert.Equal("￥", ever.Unit);
            Assert.Equal("￥", month.Unit);
            Assert.NotEqual(ids[0], month.Name);
            Assert.NotEqual(ever.Name, month.Name);
            Assert.Equal(ids[1], quarter.Name);
            Assert.Null(quarter.Unit);
            Assert.Equal(298m, ever.Price);
        }
    }
}
