/*
 * Runs a localized purchase window whose Buy command pays through the Apple pay type.
 * LoadGoodsAsync shows placeholders first, fetches the configured plans, renames them through
 * LanguageHelper and lists them highest price first. BuyCommandHandler opens the payment window
 * for the selected plan and closes this window when that call returns true. The QR code and
 * window-payment overrides apply the same login and pay-mode checks as the main purchase screen.
 */
using Torlavex.AppBase;
using Torlavex.AppBase.Pay;
using Torlavex.Models.App;
using Torlavex.UI.Utility;
using System;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Input;
using VideoConverter.Language;
using VideoConverter.Models;
using VideoConverterConfig;

namespace MelreTix.ViewModel
{
    public class MicrosoftBuyVIPWindowViewModel : GoodsWindowVm
    {
        public override string WindowName => "VIP";
        /// <summary>
        /// 购买VIP命令
        /// </summary>
        public ICommand BuyCommand { get; set; }

        /// <summary>
        /// 关闭命令
        /// </summary>
        public ICommand CloseCommand { get; set; }
        public MicrosoftBuyVIPWindowViewModel()
        {
            this.BuyCommand = this.EnsureCommand(new Action(BuyCommandHandler), null, "BuyCommand");
            this.CloseCommand = this.EnsureCommand(new Action(CloseCommandHandler), null, "CloseCommand");
        }

        /// <summary>
        /// Returns early when no plan is selected. The payment window opens with no owner, and this
        /// window closes only on a true result with a non-null Window.
        /// </summary>
        public async void BuyCommandHandler()
        {
            if (this.SelectedGoods == null)
            {
                return;
            }

            var flag = await AppManager.Current.Payment.OpenPayWindowAsync(new OrderInfo { GoodsId = SelectedGoods.Id, PayType = PayType.Apple }, null);

            if (flag && Window != null)
                Window.Close();
        }

        public void CloseCommandHandler()
        {
            Window.Close();
        }


        protected override async Task LoadGoodsAsync()
        {
            if (UIVm.IsInDesignMode)
            {
                return;
            }
            IsGoodsLoading = true;
            try
            {
                // Placeholders appear first so the list is not empty while the request is pending.
                // On success they are cleared and replaced.
                ShowDemoGoods();
                var goodsId = AccountConfig.GetGoodsID();
                var array = await AppManager.Current.Payment.GetGoodsByIdsAsync(goodsId);
                // Names are localized before the list is sorted by the fetched Price, which is
                // left unchanged.
                this.UpdateGoods(array);
                array = array.OrderByDescending(p => p.Price).ToArray();
                GoodsCollection.Clear();
                foreach (var goods in array)
                {
                    GoodsCollection.Add(goods);
                }
                SelectedGoods = GoodsCollection.FirstOrDefault();
            }
            catch
            {
                // After a failed fetch the list shows placeholders.
                ShowDemoGoods();
            }
            // Reached on both paths, so the loading flag always clears.
            IsGoodsLoading = false;
        }

        /// <summary>
        /// Names come from LanguageHelper keys and the unit is fixed to ￥, with only lifetime
        /// marked Recommended. Quarter and other types keep their fetched name and unit, and no
        /// prices change here.
        /// </summary>
        protected virtual void UpdateGoods(GoodsInfo[] array)
        {
            foreach (var goods in array)
            {
                switch (goods.VipType)
                {
                    case VipType.Year:
                        goods.Name = LanguageHelper.GetValue("AnnualMembership");
                        goods.Unit = "￥";
                        break;
                    case VipType.Ever:
                        goods.Name = LanguageHelper.GetValue("PermanentUse");
                        goods.Recommended = true;
                        goods.Unit = "￥";
                        break;
                    case VipType.Month:
                        goods.Name = LanguageHelper.GetValue("MonthlyMembership");
                        goods.Unit = "￥";
                        break;
                }
            }
        }



        protected override async Task LoadQrcodeAsync()
        {
            // The gate is a logged-in user, QR pay mode, and a selected plan with a non-blank Id.
            if (AppManager.Current.Account.IsLogin && IsQrcodePayMode)
            {
                if (!string.IsNullOrWhiteSpace(SelectedGoods?.Id))
                {
                    IsQrcodeLoading = true;
                    QrcodeError = false;
                    try
                    {
                        // Any failure creating the order clears the image and sets QrcodeError,
                        // and the loading flag clears either way.
                        var model = await AppManager.Current.Payment.CreateQrcodeOrderAsync(new OrderInfo()
                        {
                            GoodsId = SelectedGoods.Id,
                            PayType = SelectedPayTypeInfo.PayType,
                            Price = SelectedGoods.Price,
                        }, Window);
                        QrcodeImage = model.QrcodeImage;
                    }
                    catch
                    {
                        QrcodeImage = null;
                        this.QrcodeError = true;
                    }
                    IsQrcodeLoading = false;
                }
            }
        }


        protected override async Task OpenPayWindow()
        {
            // Logs in on demand and rechecks, since login can end without a signed-in account.
            if (!AppManager.Current.Account.IsLogin)
            {
                await AppManager.Current.Account.LoginAsync();
            }
            if (!AppManager.Current.Account.IsLogin)
            {
                return;
            }
            // Only window pay mode with a selected plan opens the payment window. Its errors are
            // discarded.
            if (IsWindowPayMode)
            {
                if (!string.IsNullOrWhiteSpace(SelectedGoods?.Id))
                {
                    try
                    {
                        await AppManager.Current.Payment.OpenPayWindowAsync(new OrderInfo()
                        {
                            GoodsId = SelectedGoods.Id,
                            PayType = SelectedPayTypeInfo.PayType,
                        }, Window);
                    }
                    catch { }
                }
            }
        }
    }

}
