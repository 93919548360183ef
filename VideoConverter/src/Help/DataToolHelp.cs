/*
 * The entries of the VIP pop-up in the current language. The entry with ID 2 is "contact us",
 * which PopupViewModel answers.
 */
using System.Collections.ObjectModel;
using VideoConverter.Language;
using VideoConverter.Model;

namespace VideoConverter.Help
{
    public class DataToolHelp
    {
        public static ObservableCollection<VipDesModel> GetPopuDesData()
        {
            var data = new ObservableCollection<VipDesModel>();
            for (int id = 0; id < 4; id++)
                data.Add(new VipDesModel { ID = id, Name = LanguageHelper.GetValue("PopuDes" + id) });
            return data;
        }
    }
}
