// Stand-in for the vendor's MelreTix pay SDK view-model bases (not available here): the goods
// list, the selection and the pay-mode and loading flags that the buy windows bind to, and the
// steps a buy window runs: LoadDataAsync (the goods) when it opens, PayCommand when the user pays
// for the selected goods (a QR code to scan in QR pay mode, else the pay window). UI-typed values are held as object so that the class also loads where WPF does
// not run (Mono).
using System.Collections.ObjectModel;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Input;
using System.Windows.Media;
using GalaSoft.MvvmLight;
using GalaSoft.MvvmLight.Command;
using Torlavex.AppBase;
using Torlavex.AppBase.Pay;
using Torlavex.UI.Mvvm;

namespace MelreTix
{
    public abstract class GoodsWindowVm : BindableBase
    {
        private GoodsInfo selectedGoods;
        private PayTypeInfo selectedPayTypeInfo;
        private bool isGoodsLoading, isQrcodeLoading, qrcodeError, isQrcodePayMode, isWindowPayMode;
        private object qrcodeImage, window;

        protected GoodsWindowVm()
        {
            PayCommand = new RelayCommand(async () => await (IsQrcodePayMode ? LoadQrcodeAsync() : OpenPayWindow()));
        }

        public abstract string WindowName { get; }
        public ObservableCollection<GoodsInfo> GoodsCollection { get; } = new ObservableCollection<GoodsInfo>();
        public ICommand PayCommand { get; }

        public GoodsInfo SelectedGoods { get => selectedGoods; set => SetValue(ref selectedGoods, value); }
        public PayTypeInfo SelectedPayTypeInfo { get => selectedPayTypeInfo; set => SetValue(ref selectedPayTypeInfo, value); }
        public bool IsGoodsLoading { get => isGoodsLoading; set => SetValue(ref isGoodsLoading, value); }
        public bool IsQrcodeLoading { get => isQrcodeLoading; set => SetValue(ref isQrcodeLoading, value); }
        public bool QrcodeError { get => qrcodeError; set => SetValue(ref qrcodeError, value); }
        public bool IsQrcodePayMode { get => isQrcodePayMode; set => SetValue(ref isQrcodePayMode, value); }
        public bool IsWindowPayMode { get => isWindowPayMode; set => SetValue(ref isWindowPayMode, value); }
        public ImageSource QrcodeImage { get => (ImageSource)qrcodeImage; set => SetValue(ref qrcodeImage, value); }

        /// <summary>The buy window that shows this view model.</summary>
        public Window Window { get => (Window)window; set => window = value; }

        /// <summary>Run by the buy window when it opens.</summary>
        public Task LoadDataAsync()
        {
            return LoadGoodsAsync();
        }

        /// <summary>Shown while no goods could be had: an empty list.</summary>
        protected virtual void ShowDemoGoods()
        {
            GoodsCollection.Clear();
        }

        protected abstract Task LoadGoodsAsync();

        protected virtual Task LoadQrcodeAsync()
        {
            return Task.CompletedTask;
        }

        protected virtual Task OpenPayWindow()
        {
            return Task.CompletedTask;
        }
    }

    /// <summary>Base of the simple buy view models: MVVM Light's view model base.</summary>
    public class BaseBuyVipModel : ViewModelBase
    {
    }

    public static class UIVm
    {
        public static bool IsInDesignMode => ViewModelBase.IsInDesignModeStatic;
    }
}
