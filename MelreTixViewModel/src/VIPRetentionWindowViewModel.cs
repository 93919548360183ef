/*
 * Drives the lifetime-membership retention window. Construction immediately starts a countdown
 * timer shared by all instances, picks the WeChat and Alipay pay types and sets platform flags.
 * CaculateTime turns the time left until 23:59:59 today into four display strings. LoadGoodsAsync
 * fetches the retention plan IDs, and UpdateGoods prices the lifetime offer against the static
 * PermanentOldPrice and PermanentPrice written by BuyVipViewModel.UpdateGoods. If the purchase
 * screen has not loaded plans first, both values are 0 and the displayed saving becomes the
 * negated retention price.
 */
using Torlavex.AppBase;
using Torlavex.AppBase.Pay;
using Torlavex.Models.App;
using Torlavex.UI.Mvvm;
using Torlavex.UI.Utility;
using System;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Input;
using System.Windows.Threading;
using VideoConverterConfig;

namespace MelreTix.ViewModel
{
    public class VIPRetentionWindowViewModel : GoodsWindowVm
    {

        /// <summary>
        /// 定时器
        /// </summary>
        private static readonly DispatcherTimer _dispatcherTimer = new DispatcherTimer(DispatcherPriority.Render)
        {
            Interval = TimeSpan.FromMilliseconds(41),
        };

        /// <summary>
        /// Written by BuyVipViewModel.UpdateGoods from its lifetime plan: the old price is that
        /// plan's Price plus 20, and the other is its Price. They are static, so every retention
        /// window reads the latest values and both default to 0.
        /// </summary>
        public static decimal PermanentOldPrice;
        public static decimal PermanentPrice;

        #region FirstNum
        /// <summary>
        /// Countdown text fields. Each setter notifies only when the value changes.
        /// </summary>
        private string _firstNum = "0";
        public string FirstNum
        {
            get => _firstNum;
            set
            {
                if (_firstNum != value)
                {
                    _firstNum = value;
                    OnPropertyChanged(nameof(FirstNum));
                }
            }
        }
        #endregion

        #region SecondNum
        private string _secondNum = "0";
        public string SecondNum
        {
            get => _secondNum;
            set
            {
                if (_secondNum != value)
                {
                    _secondNum = value;
                    OnPropertyChanged(nameof(SecondNum));
                }
            }
        }
        #endregion

        #region ThirdNum
        private string _thirdNum = "0";
        public string ThirdNum
        {
            get => _thirdNum;
            set
            {
                if (_thirdNum != value)
                {
                    _thirdNum = value;
                    OnPropertyChanged(nameof(ThirdNum));
                }
            }
        }
        #endregion

        #region FourthNum
        private string _fourthNum = "0";
        public string FourthNum
        {
            get => _fourthNum;
            set
            {
                if (_fourthNum != value)
                {
                    _fourthNum = value;
                    OnPropertyChanged(nameof(FourthNum));
                }
            }
        }
        #endregion 
        /// <summary>
        /// Subscribed in the constructor. It recomputes the countdown on each tick of the shared
        /// timer.
        /// </summary>
        private void DispatcherTimer_Tick(object sender, EventArgs e)
        {
            CaculateTime();
        }
        /// <summary>
        /// 计算剩余时间
        /// </summary>
        private void CaculateTime()
        {
            //获取今天结束时间
            DateTime today = DateTime.Today.Add(new TimeSpan(23, 59, 59));
            //获取现在
            DateTime now = DateTime.Now;
            // Time left until 23:59:59 today.
            var date = today - now;

            var d = date.Days;
            var h = date.Hours;
            var m = date.Minutes;
            var s = date.Seconds;
            var mi = date.Milliseconds;

            // Below two days, days fold into hours. For example, at 22:15:30.500 the span is
            // 1:44:28.500, which gives 01, 44, 28 and 500.
            if (d < 2)
            {
                h += d * 24;
                FirstNum = string.Format("{0:D2}", h);
                SecondNum = string.Format("{0:D2}", m);
                ThirdNum = string.Format("{0:D2}", s);
                FourthNum = string.Format("{0:D3}", mi);
            }
            else
            {
                // From two days up, the fields show days, hours, minutes and seconds, each with
                // two digits.
                FirstNum = string.Format("{0:D2}", d);
                SecondNum = string.Format("{0:D2}", h);
                ThirdNum = string.Format("{0:D2}", m);
                FourthNum = string.Format("{0:D2}", s);
            }
        }



        /// <summary>
        /// Set true in the constructor on platforms Tool19_0 and Tool19_1.
        /// </summary>
        bool selectedaccountcategory;

        public bool SelectedAccountCategory
        {
            get => selectedaccountcategory;
            set
            {
                selectedaccountcategory = value;
                OnPropertyChanged("SelectedAccountCategory");
            }
        }

        /// <summary>
        /// Set true in the constructor only on platform Tool19_1.
        /// </summary>
        bool isshowrefundwithoutreason;

        /// <summary>
        /// 查看是否指定了显示无理由退款
        /// </summary>
        public bool IsShowRefundWithoutReason
        {
            get => isshowrefundwithoutreason;
            set
            {
                isshowrefundwithoutreason = value;
                OnPropertyChanged(nameof(IsShowRefundWithoutReason));
            }
        }

        /// <summary>
        /// The last WeChat entry from GetAllPayTypes, or null if there is none.
        /// </summary>
        Torlavex.AppBase.PayTypeInfo paytypewx;

        /// <summary>
        /// 微信支付方式
        /// </summary>
        public Torlavex.AppBase.PayTypeInfo PayTypeWx
        {
            get => paytypewx;
            set
            {
                paytypewx = value;
                SetValue(ref paytypewx, value);
            }
        }

        /// <summary>
        /// The last Alipay entry from GetAllPayTypes, or null if there is none.
        /// </summary>
        Torlavex.AppBase.PayTypeInfo paytypeali;

        /// <summary>
        /// 支付宝支付方式
        /// </summary>
        public Torlavex.AppBase.PayTypeInfo PayTypeAli
        {
            get => paytypeali;
            set
            {
                paytypeali = value;
                SetValue(ref paytypeali, value);
            }
        }





        /// <summary>
        /// 关闭窗口命令
        /// </summary>
        public ICommand CloseCommand { get; set; }



        /// <summary>
        /// Window name passed to the GoodsWindowVm base.
        /// </summary>
        public override string WindowName => "挽留窗口";
        /// <summary>
        /// Unlike BuyVipViewModel, the timer and pay-type setup run here in the constructor, so
        /// they start as soon as the view model is created rather than when a view loads.
        /// </summary>
        public VIPRetentionWindowViewModel()
        {
            _dispatcherTimer.Tick += DispatcherTimer_Tick;
            //启动定时器
            _dispatcherTimer.Start();

            var types = AppManager.Current.Payment.GetAllPayTypes();
            foreach (var item in types)
            {

                if (item.PayType == PayType.Wechat)
                {
                    PayTypeWx = item;
                }
                if (item.PayType == PayType.Ali)
                {
                    PayTypeAli = item;
                }
            }

            // Same platform rule as the purchase screen: both Tool19 platforms set
            // SelectedAccountCategory, and only Tool19_1 shows the no-reason refund option.
            if (PayHelp.Instance.DataServicesPlatform == PublishPlatform.Tool19_0 || PayHelp.Instance.DataServicesPlatform == PublishPlatform.Tool19_1)
            {
                SelectedAccountCategory = true;
            }

            if (PayHelp.Instance.DataServicesPlatform == PublishPlatform.Tool19_1)
            {
                IsShowRefundWithoutReason = true;
            }
            this.CloseCommand = this.EnsureCommand(new Action(CloseCommandHandler), null, "CloseCommand");
        }
        private void CloseCommandHandler()
        {
            // The null-conditional call means closing does nothing while no Window is attached.
            Window?.Close();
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
                // Placeholders show while the request runs and after a failure. On success they
                // are cleared and replaced.
                ShowDemoGoods();
                // Uses the retention plan IDs rather than the regular ones from GetGoodsID.
                var goodsId = AccountConfig.GetRetentionGoodsID();
                var array = await AppManager.Current.Payment.GetGoodsByIdsAsync(goodsId);
                this.UpdateGoods(array);
                // The highest price comes first and is selected by default.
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
                ShowDemoGoods();
            }
            // Reached on both paths, so the loading flag always clears.
            IsGoodsLoading = false;
        }

        /// <summary>
        /// Only lifetime plans change. OrgPrice becomes PermanentOldPrice, Desc1 the saving against
        /// it, and Desc2 the regular lifetime price, both as whole numbers. For example, a regular
        /// lifetime price of 298 (old price 318) and a retention price of 198 give Desc1 "120" and
        /// Desc2 "298". Other plans keep their fetched text.
        /// </summary>
        protected virtual void UpdateGoods(GoodsInfo[] array)
        {
            foreach (var goods in array)
            {
                if (goods.VipType == VipType.Ever)
                {
                    goods.OrgPrice = PermanentOldPrice;
                    goods.Desc1 = (PermanentOldPrice - goods.Price).ToString("0");
                    goods.Desc2 = PermanentPrice.ToString("0");
                    goods.Name = "终身会员";
                    goods.Recommended = true;
                    goods.Desc3 = "限时特惠";
                }

            }
        }
    }
}
