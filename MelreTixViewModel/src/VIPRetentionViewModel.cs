/*
 * Keeps a daily countdown for a retention screen. CaculateTime measures the time left until
 * 23:59:59 today and writes it into four string properties that notify through MVVM Light. A
 * static DispatcherTimer with a 41 ms interval is declared and shared by all instances, and
 * DispatcherTimer_Tick recomputes the countdown whenever it fires.
 */
using GalaSoft.MvvmLight;
using System;
using System.Windows.Threading;

namespace MelreTix.ViewModel
{
    public class VIPRetentionViewModel : BaseBuyVipModel
    {
        /// <summary>
        /// 定时器
        /// </summary>
        private static readonly DispatcherTimer _dispatcherTimer = new DispatcherTimer(DispatcherPriority.Render)
        {
            Interval = TimeSpan.FromMilliseconds(41),
        };

        public VIPRetentionViewModel()
        {
        }

        #region FirstNum
        /// <summary>
        /// Countdown fields start at "0". Their setters call RaisePropertyChanged only when the
        /// text changes.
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
                    RaisePropertyChanged(nameof(FirstNum));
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
                    RaisePropertyChanged(nameof(SecondNum));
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
                    RaisePropertyChanged(nameof(ThirdNum));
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
                    RaisePropertyChanged(nameof(FourthNum));
                }
            }
        }
        #endregion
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
            // Span from now to 23:59:59 today, split into its components below.
            var date = today - now;

            var d = date.Days;
            var h = date.Hours;
            var m = date.Minutes;
            var s = date.Seconds;
            var mi = date.Milliseconds;

            // Below two days, days fold into hours and milliseconds take three digits. For
            // example, at 08:00:00.000 the span is 15:59:59.000, which gives 15, 59, 59 and 000.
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
                // From two days up, days, hours, minutes and seconds each take two digits.
                FirstNum = string.Format("{0:D2}", d);
                SecondNum = string.Format("{0:D2}", h);
                ThirdNum = string.Format("{0:D2}", m);
                FourthNum = string.Format("{0:D2}", s);
            }
        }
    }
}
