/*
 * Drives the membership purchase window. When the view runs LoadedCommand, LoadAsync starts the
 * shared countdown timer, picks out the WeChat and Alipay pay types, sets platform flags and fills
 * the sample review list. Plan loading, QR code creation and the payment window are overrides of
 * GoodsWindowVm members. LoadGoodsAsync fetches the configured plans, rewrites their text and
 * prices in UpdateGoods, then lists them highest price first. UpdateGoods also writes the lifetime
 * plan's prices into static fields of VIPRetentionWindowViewModel, so this screen must load its
 * plans before the retention window can show real figures.
 */
using GalaSoft.MvvmLight.Command;
using MelreTix.EntityClass.Models;
using MelreTix.EntityClass.Tool;
using Torlavex.AppBase;
using Torlavex.AppBase.Pay;
using Torlavex.Models.App;
using Torlavex.UI.Mvvm;
using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Input;
using System.Windows.Threading;
using VideoConverterConfig;

namespace MelreTix.ViewModel
{
    /// <summary>
    /// Purchase-window view model. The goods list, selected goods, pay-mode flags, loading flags
    /// and the owning Window come from GoodsWindowVm.
    /// </summary>
    public class BuyVipViewModel : GoodsWindowVm
    {
        public ICommand LoadedCommand { get; set; }

        /// <summary>
        /// The four countdown fields start at "0" and are overwritten by CaculateTime on the first
        /// timer tick.
        /// </summary>
        private string _firstNum = "0";
        private string _secondNum = "0";
        private string _thirdNum = "0";
        private string _fourthNum = "0";

        /// <summary>
        /// Each countdown setter raises a change notification only when the text actually differs,
        /// so ticks that leave a field unchanged cause no rebinding.
        /// </summary>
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
            // Time left until 23:59:59 today, split into day, hour, minute, second and millisecond
            // parts below.
            var date = today - now;

            var d = date.Days;
            var h = date.Hours;
            var m = date.Minutes;
            var s = date.Seconds;
            var mi = date.Milliseconds;

            // Below two days, whole days fold into the hour count and milliseconds are padded to
            // three digits. For example, at 14:30:15.250 the span is 9:29:43.750, which gives 09,
            // 29, 43 and 750.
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
                // two digits and no millisecond part.
                FirstNum = string.Format("{0:D2}", d);
                SecondNum = string.Format("{0:D2}", h);
                ThirdNum = string.Format("{0:D2}", m);
                FourthNum = string.Format("{0:D2}", s);
            }
        }
        #region ObservableCollection
        /// <summary>
        /// 评论集合
        /// </summary>
        public ObservableCollection<CommentModel> CommentItems { get; set; } = new ObservableCollection<CommentModel>();
        #endregion



        /// <summary>
        /// Set true in LoadAsync on platforms Tool19_0 and Tool19_1, and false otherwise by
        /// default.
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
        /// Set true in LoadAsync only for platform Tool19_1.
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
        /// Filled in LoadAsync from the pay type whose PayType is Wechat, and stays null if none is
        /// returned.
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
        /// Filled in LoadAsync from the pay type whose PayType is Ali, and stays null if none is
        /// returned.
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
        /// 定时器
        /// </summary>
        private static readonly DispatcherTimer _dispatcherTimer = new DispatcherTimer(DispatcherPriority.Render)
        {
            //设置时间间隔
            Interval = TimeSpan.FromMilliseconds(41)
        };

        /// <summary>
        /// Window name reported to the GoodsWindowVm base.
        /// </summary>
        public override string WindowName => "BuyVipView";
        /// <summary>
        /// Setup is left to LoadedCommand rather than the constructor, so the timer, pay types and
        /// reviews are prepared only once the view executes that command.
        /// </summary>
        public BuyVipViewModel()
        {
            LoadedCommand = new RelayCommand(LoadAsync);
            CloseCommand = new RelayCommand(CloseWindow);
        }

        /// <summary>
        /// Runs synchronously, because RelayCommand takes a plain Action. It subscribes the tick
        /// handler to the static timer, starts it, then scans the pay types.
        /// </summary>
        private void LoadAsync()
        {
            _dispatcherTimer.Tick += _dispatcherTimer_Tick;
            //启动定时器
            _dispatcherTimer.Start();

            var types = AppManager.Current.Payment.GetAllPayTypes();
            // If several pay types share the same PayType, the later one in the list overwrites
            // the earlier.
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

            // Tool19_0 and Tool19_1 both turn on SelectedAccountCategory, while only Tool19_1 also
            // turns on the no-reason refund option.
            if (PayHelp.Instance.DataServicesPlatform == PublishPlatform.Tool19_0 || PayHelp.Instance.DataServicesPlatform == PublishPlatform.Tool19_1)
            {
                SelectedAccountCategory = true;
            }

            if (PayHelp.Instance.DataServicesPlatform == PublishPlatform.Tool19_1)
            {
                IsShowRefundWithoutReason = true;
            }

            // Appends the three fixed sample reviews to CommentItems.
            CreateComment();
        }

        /// <summary>
        /// Closes the Window supplied by the base class.
        /// </summary>
        private void CloseWindow()
        {
            Window.Close();
        }

        /// <summary>
        /// Fallback list of three placeholder plans with dashes and zero prices. The first is
        /// selected so bindings on SelectedGoods still have an item.
        /// </summary>
        protected override void ShowDemoGoods()
        {
            GoodsCollection.Clear();
            for (int i = 0; i < 3; i++)
            {
                GoodsCollection.Add(new GoodsInfo()
                {
                    Name = "------",
                    OrgName = "------",
                    Desc1 = "------",
                    Desc2 = "------",
                    Desc3 = "------",
                    Unit = "￥",
                    Price = 0,
                    OrgPrice = 0
                });
            }
            SelectedGoods = GoodsCollection.FirstOrDefault();
        }

        protected override async Task LoadGoodsAsync()
        {
            // Nothing is fetched in the designer, so no payment-service call runs in design mode.
            if (UIVm.IsInDesignMode)
            {
                return;
            }
            IsGoodsLoading = true;
            try
            {
                // Plan IDs come from AccountConfig. UpdateGoods edits the text and OrgPrice before
                // sorting, but it never changes Price, so the sort uses the fetched prices.
                var goodsId = AccountConfig.GetGoodsID();
                var array = await AppManager.Current.Payment.GetGoodsByIdsAsync(goodsId);
                this.UpdateGoods(array);
                // The highest price comes first, and that first item becomes the default
                // selection.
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
                // Any failure, including one thrown inside UpdateGoods, replaces the list with
                // placeholder plans.
                ShowDemoGoods();
            }
            // Reached on both paths, so the loading flag always clears.
            IsGoodsLoading = false;
        }

        /// <summary>
        /// For each known VipType, OrgPrice becomes Price plus 20. Desc3 gives a per-day cost over
        /// 30, 90 or 365 days; for example, a yearly plan at 198 gives 198/365 = 0.5424…, shown as
        /// 0.54 per day. Lifetime plans get a fixed promo label and are marked Recommended instead,
        /// and other types pass through unchanged.
        /// </summary>
        protected virtual void UpdateGoods(GoodsInfo[] array)
        {
            foreach (var goods in array)
            {
                switch (goods.VipType)
                {
                    case VipType.Month:
                        goods.OrgPrice = goods.Price + 20m;
                        goods.Name = "月度会员";
                        goods.Desc3 = "折合" + ((decimal)(goods.Price / 30m)).ToString("0.00") + "/天";


                        break;
                    case VipType.Quarter:
                        goods.OrgPrice = goods.Price + 20m;
                        goods.Name = "季度会员";
                        goods.Desc3 = "折合" + ((decimal)(goods.Price / 90m)).ToString("0.00") + "/天";
                        break;
                    case VipType.Year:
                        goods.OrgPrice = goods.Price + 20m;
                        goods.Name = "年度会员";
                        goods.Desc3 = "折合" + ((decimal)(goods.Price / 365m)).ToString("0.00") + "/天";
                        break;
                    case VipType.Ever:
                        goods.OrgPrice = goods.Price + 20m;
                        goods.Name = "终身会员";
                        goods.Recommended = true;
                        goods.Desc3 = "限时特惠";
                        break;
                }
            }

            // Hands the lifetime plan's OrgPrice and Price to the retention window through static
            // fields. First throws if no lifetime plan was returned, and LoadGoodsAsync's catch
            // then shows placeholders.
            VIPRetentionWindowViewModel.PermanentOldPrice = array.Where(x => x.VipType == VipType.Ever).First().OrgPrice;
            VIPRetentionWindowViewModel.PermanentPrice = array.Where(x => x.VipType == VipType.Ever).First().Price;
        }

        protected override async Task LoadQrcodeAsync()
        {
            // A QR code is created only for a logged-in user in QR pay mode with a selected plan
            // whose Id is not blank. Otherwise the current image is left untouched.
            if (AppManager.Current.Account.IsLogin && IsQrcodePayMode)
            {
                if (!string.IsNullOrWhiteSpace(SelectedGoods?.Id))
                {
                    // The error flag is reset before the request so an earlier failure does not
                    // show while the new code loads.
                    IsQrcodeLoading = true;
                    QrcodeError = false;
                    try
                    {
                        // The order carries the selected plan, pay type and price. Any exception
                        // clears the image and sets QrcodeError.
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
                    // Cleared after both success and failure.
                    IsQrcodeLoading = false;
                }
            }
        }


        protected override async Task OpenPayWindow()
        {
            // Prompts for login when needed, then checks again because the login can end without a
            // signed-in account.
            if (!AppManager.Current.Account.IsLogin)
            {
                await AppManager.Current.Account.LoginAsync();
            }
            if (!AppManager.Current.Account.IsLogin)
            {
                return;
            }
            // Acts only in window pay mode with a selected plan. Any exception from the payment
            // window is discarded and the screen stays as it was.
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

        /// <summary>
        /// 创建评论
        /// </summary>
        public void CreateComment()
        {
            // Each entry pairs a question and answer with two avatar images taken from pack URIs
            // in a referenced assembly's resources.
            CommentItems.Add(new CommentModel
            {
                Question = "支持的格式全吗？",
                Answer = "还挺全的，音频视频图片基本上该有的格式都有，不用买其他软件会员了。",
                QuestionImage = @"pack://application:,,,/GraphicsCardDriverAssistant.Pay;component/Resource/Images/HeadImg/头像1@2x.png".GetBitImageSource(),
                AnswerImage = @"pack://application:,,,/GraphicsCardDriverAssistant.Pay;component/Resource/Images/HeadImg/头像2@2x.png".GetBitImageSource()
            }); CommentItems.Add(new CommentModel
            {
                Question = "我上传的文件会存储在哪里？",
                Answer = "我问过客服，转换都是在本地进行的，不会上传到其他地方。",
                QuestionImage = @"pack://application:,,,/GraphicsCardDriverAssistant.Pay;component/Resource/Images/HeadImg/头像3@2x.png".GetBitImageSource(),
                AnswerImage = @"pack://application:,,,/GraphicsCardDriverAssistant.Pay;component/Resource/Images/HeadImg/头像4@3x.png".GetBitImageSource()
            }); CommentItems.Add(new CommentModel
            {
                Question = "转换大文件会影响软件的速度吗？",
                Answer = "基本不用担心，我转换快1个G的文件转换速度也很快。",
                QuestionImage = @"pack://application:,,,/GraphicsCardDriverAssistant.Pay;component/Resource/Images/HeadImg/头像5@3x.png".GetBitImageSource(),
                AnswerImage = @"pack://application:,,,/GraphicsCardDriverAssistant.Pay;component/Resource/Images/HeadImg/头像6@3x.png".GetBitImageSource()
            });
        }

        /// <summary>
        /// Tick handler subscribed in LoadAsync. It recomputes the countdown on every tick, about
        /// every 41 ms.
        /// </summary>
        private void _dispatcherTimer_Tick(object sender, EventArgs e)
        {
            CaculateTime();
        }
    }



}
