/*
 * Supplies the VIP popup's benefit entries as a collection view and reacts when an entry is
 * selected. The view is built lazily from DataToolHelp.GetPopuDesData and rebuilt from fresh data
 * on every language change, so the entry texts follow the current language.
 */
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Windows.Data;
using VideoConverter.Help;
using VideoConverter.Language;
using VideoConverter.Model;
using VideoConverter.Mvvm;

namespace VideoConverter.ViewModel
{
    public class PopupViewModel : ViewModelBase
    {
          public ICollectionView DesViewData
        {
            get
            {
                // The first read wraps desData in its default view and notifies; later reads
                // return that same view until the setter replaces it.
                if (desViewData == null)
                {
                    desViewData = CollectionViewSource.GetDefaultView(desData);
                    this.RaisePropertyChanged("DesViewData");
                }
                return desViewData;
            }
            set
            {
                desViewData = value;
                this.RaisePropertyChanged("DesViewData");
            }
        }

        private ObservableCollection<VipDesModel> desData = DataToolHelp.GetPopuDesData();


        public RelayCommand<object> SeleItemCommand { get; set; }

        private VipDesModel selectItem;
        private ICollectionView desViewData;

        public VipDesModel SelectItem { get => selectItem; set {
                Set(ref selectItem, value);
                // Only the entry with ID 2 acts, by raising the contact-us event; every other ID,
                // and a null selection, only stores the value.
                switch (value?.ID)
                {
                    case 0:
                    case 1:
                    case 3:
                        break;
                    case 2:
                        EventHelp.ContactUsTriggering();
                        break;
                    default:
                        break;
                }

            } }
 
        public PopupViewModel()
        {
            LanguageHelper.LanguageEvent += LanguageHelper_LanguageEvent;
        }

        private void LanguageHelper_LanguageEvent()
        {
            // Loads a new data set so the texts come in the current language; desData keeps the
            // entries loaded at construction.
            DesViewData = CollectionViewSource.GetDefaultView(DataToolHelp.GetPopuDesData());
            
        }
    }
}
