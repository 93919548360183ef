/*
 * Drives the output-format picker. When the view loads, it builds the category list from the
 * FormatCategory enum and narrows it by language and media type. It then reads format definitions
 * from a user JSON file under the roaming application data folder, or from the embedded resource
 * when that file is missing or invalid. AllFormats keeps every category's definitions, while
 * Formats holds only the selected category's list, which is refreshed when the category command
 * runs. Choosing a quality detail builds FormatItem from the format at SelectFileTypeIndex plus
 * that detail's quality fields and closes the view with true; the close command closes it with
 * false.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Windows;
using static VideoConverter.Mvvm.RelayCommand;

namespace VideoConverter.ViewModel
{
    /// <summary>
    /// 格式窗体
    /// </summary>
    public class FormatSettingViewModel : Mvvm.ViewModelBase
    {
        /// <summary>
        /// 所有的格式
        /// </summary>
        public List<Enums.FormatCategory> FormatsCategorys
        {
            get => formatsCategorys;
            set => Set(ref formatsCategorys, value);
        }


        public List<Enums.FormatCategory> formatsCategorys = new List<Enums.FormatCategory>();

        public List<Model.MediaFormatsItem> AllFormats
        {
            get => allFormats;
            set => Set(ref allFormats, value);
        }
        public List<Model.MediaFormatsItem> allFormats = new List<Model.MediaFormatsItem>();

        /// <summary>
        /// 文件类型属性名称
        /// </summary>
        public Enums.FormatCategory selectCategoryItem;
        /// <summary>
        /// Setting this only raises change notification; Formats is refreshed by
        /// CateGorySelectionChangedCommand, not by this setter.
        /// </summary>
        public Enums.FormatCategory SelectCategoryItem
        {
            get => selectCategoryItem;
            set => Set(ref selectCategoryItem, value);
        }

        /// <summary>
        /// 视频类型选中的索引
        /// </summary>
        public int selectFileTypeIndex;
        /// <summary>
        /// Index into Formats that FormatDetailSelectionChanged uses to pick the format name, icon
        /// and detail list; reset to 0 on each category change.
        /// </summary>
        public int SelectFileTypeIndex
        {
            get => selectFileTypeIndex;
            set => Set(ref selectFileTypeIndex, value);
        }

        public int selectFileTypeDetailIndex;
        /// <summary>
        /// Only checked to be non-negative; the chosen detail itself arrives as the command
        /// parameter.
        /// </summary>
        public int SelectFileTypeDetailIndex
        {
            get => selectFileTypeDetailIndex;
            set => Set(ref selectFileTypeDetailIndex, value);
        }

        public ObservableCollection<Model.FormatsItem> formats = new ObservableCollection<Model.FormatsItem>();
        /// <summary>
        /// Replaced with a new collection rather than refilled, so the setter's notification is
        /// what makes the view rebind.
        /// </summary>
        public ObservableCollection<Model.FormatsItem> Formats
        {
            get { return formats; }
            set => Set(ref formats, value);
        }
        /// <summary>
        /// 格式
        /// </summary>
        public Model.MediaFormatItem FormatItem { get; set; }
        /// <summary>
        /// 当前处理的媒体类型
        /// </summary>
        public Enums.MediaType MediaType { get; set; }

        

        public Mvvm.RelayCommand CloseCommand { get; set; }
        public Mvvm.RelayCommand CateGorySelectionChangedCommand { get; set; }
        public Mvvm.RelayCommand<Model.FormatDetailInfosItem> FormatDetailSelectionChangedCommand { get; set; }

        public FormatSettingViewModel()
        {
            this.CloseCommand = new Mvvm.RelayCommand(this.Close);
            this.CateGorySelectionChangedCommand = new Mvvm.RelayCommand(this.CateGorySelectionChanged);
            this.FormatDetailSelectionChangedCommand = new Mvvm.RelayCommand<Model.FormatDetailInfosItem>(this.FormatDetailSelectionChanged);
        }


        /// <summary>
        /// MediaType must already be set when this runs, because InitData reads it to choose the
        /// category list.
        /// </summary>
        public override void Loaded(object sender, RoutedEventArgs e)
        {
            base.Loaded(sender, e);
            this.InitData();
        }

        private void InitData()
        {
            // Order follows the enum declaration, which matters because the non-video branch picks
            // entries by position.
            List<Enums.FormatCategory> ls = Enum.GetValues(typeof(Enums.FormatCategory)).Cast<Enums.FormatCategory>().ToList();
            if (Language.LanguageHelper.Getlanguage != "zh-CN")
            {
                // Removing SelfMedia outside zh-CN shifts every later category down one position
                // in ls.
                ls.Remove(Enums.FormatCategory.SelfMedia);
            }

            if (this.MediaType == Enums.MediaType.Video)
            {
                this.FormatsCategorys = ls;

                this.SelectCategoryItem = Enums.FormatCategory.Video;

            }
            else if (ls.Count >= 2)
            {
                // Non-video media gets the entries at positions 0 and 2 of ls, with Audio
                // preselected; which categories those are depends on the enum order and on the
                // removal above.
                this.FormatsCategorys = new List<Enums.FormatCategory>() { ls[0], ls[2] };
                this.SelectCategoryItem = Enums.FormatCategory.Audio;
            }

            // A per-user copy in the roaming application data folder takes precedence over the
            // built-in definitions.
            var path = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "VideoConvertData\\format.json");

            Model.Root formatJson = null;
            // A file that exists but fails JSON validation is ignored in favour of the embedded
            // resource, rather than failing the load.
            if (System.IO.File.Exists(path) && Help.JsonVerifyHelp.IsJsonFileValid(path))
            {
                formatJson = Help.OutFormatHelp.LoadRootsFromJsonFile(path);
            }
            else
            {
                formatJson = Help.OutFormatHelp.LoadRootsFromJsonFile(Properties.Resources.format);
            }

            // If loading yields null, AllFormats and Formats keep their earlier lists, which start
            // out empty.
            if (formatJson != null)
            {
                this.AllFormats = formatJson.MediaFormats.ToList();

                // The Exists check guarantees FirstOrDefault finds a match, so the
                // ObservableCollection constructor is given that category's Formats.
                if (this.AllFormats.Exists(x => x.Category == this.SelectCategoryItem))
                {
                    this.Formats = new ObservableCollection<Model.FormatsItem>(this.AllFormats.FirstOrDefault(x => x.Category == this.SelectCategoryItem)?.Formats);
                }
            }
        }

        private void Close()
        {
            // Passes false, whereas a completed selection makes the same call with true.
            this.CloseView(false);
        }



        private void CateGorySelectionChanged()
        {
            // Cleared first so that a category with no definitions leaves an empty list; in that
            // case SelectFileTypeIndex is not reset.
            this.Formats.Clear();

            if (this.AllFormats.Exists(x => x.Category == this.SelectCategoryItem))
            {
                this.Formats = new ObservableCollection<Model.FormatsItem>(this.AllFormats.FirstOrDefault(x => x.Category == this.SelectCategoryItem)?.Formats);

                // Resetting to the first format keeps the index inside the new, possibly shorter
                // list.
                this.SelectFileTypeIndex = 0;
            }
        }


        private void FormatDetailSelectionChanged(Model.FormatDetailInfosItem item)
        {
            // The category must have definitions and both indices must be non-negative before
            // anything is read by index.
            if (item != null && this.AllFormats.FirstOrDefault(x => x.Category == this.SelectCategoryItem) != null
                && this.SelectFileTypeIndex >= 0 && this.SelectFileTypeDetailIndex >= 0)
            {
                // Formats is rebuilt from AllFormats for the current category before indexing, so
                // the selection reads the stored definitions for that category.
                this.Formats = new ObservableCollection<Model.FormatsItem>(this.AllFormats.FirstOrDefault(x => x.Category == this.SelectCategoryItem)?.Formats);

                // For example, with SelectFileTypeIndex 1, the second format supplies the name,
                // icon and detail list, while SoundQuality and IsOriginalQuality come from the
                // clicked detail.
                this.FormatItem = new VideoConverter.Model.MediaFormatItem()
                {
                    Foramt = this.Formats[this.SelectFileTypeIndex]?.Foramt,
                    ForamtIcon = this.Formats[this.SelectFileTypeIndex]?.ForamtIcon,
                    FormatDetailInfos = this.Formats[this.SelectFileTypeIndex]?.FormatDetailInfos,
                    SoundQuality = item.SoundQuality,
                    IsOriginalQuality = item.IsOriginalQuality
                };
                // FormatItem is assigned before closing so the caller can read it once the view
                // reports true.
                this.CloseView(true);
            }
        }
    }
}
