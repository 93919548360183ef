/*
 * Supplies the About page with localized captions, fixed contact values, language-dependent policy
 * links, the assembly version and a product list. The constructor hooks collection and language
 * events, then starts two fire-and-forget background fills. One fill builds the per-language
 * caption dictionary; the other reads Products.json from the application folder, localizes each
 * product and adds it on the UI thread. Caption lookups and product texts both fall back to en-US
 * when the chosen language has no entry. A later language change swaps _language, re-raises the
 * caption notifications and re-localizes the loaded products in place.
 */
using Torlavex.AppBase;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Runtime.Serialization.Json;
using System.Threading.Tasks;
using System.Windows;

namespace VideoConverter.Help
{
    /// <summary>
    /// 关于时所需的开发公司信息
    /// </summary>
    public class ProductService: BaseService
    {
        /// <summary>
        /// Picks the caption set for the current language: "fr-FR" gives the French captions, while
        /// an unlisted code such as "it-IT" gets the en-US set. Every caption property below reads
        /// through this getter.
        /// </summary>
        private TitleModel GetInformationData
        {
            get
            {
                lock (_companyInformationDictionary)
                {
                    TitleModel information;
                    if (_companyInformationDictionary.TryGetValue(_language, out information))
                        return information;

                    _companyInformationDictionary.TryGetValue("en-US", out information);
                    return information;
                }
            }
        }

        public string Developer
        {
            get
            {
                return GetInformationData?.Developer;
            }
        }
        /// <summary>
        /// The _Value properties hold constant contact data. Only the policy and agreement links
        /// vary with the language, so only those two are re-notified on a language change.
        /// </summary>
        public string Developer_Value
        {
            get
            {
                return "Sample Software Technology Co., Ltd.";
            }
        }
        public string WebSite
        {
            get
            {
                return GetInformationData?.WebSite;
            }
        }
        public string WebSite_Value
        {
            get
            {
                return "https://www.apps.example/cn";
            }
        }
        public string Email
        {
            get
            {
                return GetInformationData?.Email;
            }
        }

        public string Email_Value
        {
            get
            {
                return "windows-support@apps.example";
            }
        }
        public string Phone
        {
            get
            {
                return GetInformationData?.Phone;
            }
        }

        public string Phone_Value
        {
            get
            {
                return "+86 000 0000 0000";
            }

        }

        public string AppVersion
        {
            get
            {
                return "V" + Assembly.GetExecutingAssembly().GetName().Version.ToString(3);
            }
        }

        public string PrivacyPolicy
        {
            get
            {
                return GetInformationData?.PrivacyPolicy;
            }
        }
        public string PrivacyPolicy_Value
        {
            get
            {
                // Only the exact code "zh-CN" selects the Chinese page; every other language,
                // including other Chinese variants, gets the English one.
                return _language == "zh-CN" ? "https://www.apps.example/moreapps/privacy_policy/ZIP/policy_cn.html" : "https://www.apps.example/moreapps/privacy_policy/ZIP/policy_en.html";
            }
        }
        public string UserAgreement
        {
            get
            {
                return GetInformationData?.UserAgreement;
            }
        }
        public string UserAgreement_Value
        {
            get
            {
                return _language == "zh-CN" ? "https://www.apps.example/protocol/audioEditor/protocol_cn.html" : "https://www.apps.example/protocol/audioEditor/protocol_en.html";
            }
        }
        public string OurProducts
        {
            get
            {
                return GetInformationData?.OurProducts;
            }
        }

        /// <summary>
        /// 我们的产品列表
        /// </summary>
        public ObservableCollection<ProductModel> ProductsObservableCollection { get; set; } = new ObservableCollection<ProductModel>();
        /// <summary>
        /// Read at construction and replaced by the language handler. The caption getters and link
        /// choices key off this value, while product localization at load time reads the setting
        /// directly.
        /// </summary>
        private string _language = SettingService.Instance.Language;
        /// <summary>
        /// Filled on a worker thread by CompanyInformationInitAsync. Keys are region codes and must
        /// include "en-US", which GetInformationData uses as the fallback.
        /// </summary>
        private Dictionary<string, TitleModel> _companyInformationDictionary = new Dictionary<string, TitleModel>();
        public ProductService()
        {
            // Both handlers are attached before the background fills start, so every product added
            // by ProductsInitAsync raises a notification.
            ProductsObservableCollection.CollectionChanged += ProductsObservableCollection_CollectionChanged;
            SettingService.Instance.LanguageChangedHandler += LanguageChangedEventHandler;
            _language = SettingService.Instance.Language;
            // Neither call is awaited: the constructor returns while the dictionary and the
            // product list are still being filled.
            CompanyInformationInitAsync();
            ProductsInitAsync();
        }

        /// <summary>
        /// Uses Dictionary.Add with fixed keys, so it must run only once per instance; a second run
        /// would throw on the duplicate "zh-CN" key. Each TitleModel takes its seven captions
        /// positionally, in the constructor's parameter order.
        /// </summary>
        private async void CompanyInformationInitAsync()
        {
            await Task.Run(new Action(() => 
            { 
              lock (_companyInformationDictionary)
              {
                _companyInformationDictionary.Add("zh-CN", new TitleModel("开发者", "产品官网", "邮箱", "电话", "隐私政策", "用户协议", "我们的产品"));
                _companyInformationDictionary.Add("en-US", new TitleModel("Developer", "Product official website", "Mailbox", "Phone", "Privacy Policy", "User Agreement", "Our products"));
                _companyInformationDictionary.Add("fr-FR", new TitleModel("Les développeurs", "Site officiel du produit", "Boites aux lettres", "Téléphone", "Politique de confidentialité", "Accord de l'utilisateur", "Nos produits"));
                _companyInformationDictionary.Add("de-DE", new TitleModel("Entwickler", "Produkt offizielle Website", "Briefkasten", "Telefon", "Datenschutz-Bestimmungen", "Nutzungsbedingungen", "Unsere Produkte"));
                _companyInformationDictionary.Add("vi-VN", new TitleModel("Nhà phát triển", "Trang web chính thức của sản phẩm", "Hộp thư", "Điện thoại", "Chính sách bảo mật", "sự thỏa thuận của người dùng", "Sản phẩm của chúng tôi"));
                _companyInformationDictionary.Add("pt-PT", new TitleModel("Desenvolvedores", "Site oficial do produto", "Caixa de correio", "telefone", "Política de Privacidade", "Termo de Acordo do Usuário", "Nossos produtos"));
                _companyInformationDictionary.Add("ru-RU", new TitleModel("Разработчики", "Официальный сайт продукта", "Почтовый ящик", "Телефон", "политика конфиденциальности", "Пользовательское Соглашение", "Наши продукты"));
                _companyInformationDictionary.Add("ja-JP", new TitleModel("開発者", "製品公式サイト", "メールボックス", "電話", "個人情報保護方針", "ユーザー規約", "当社の製品"));
                _companyInformationDictionary.Add("es-ES", new TitleModel("Desarrolladores", "Sitio web oficial del producto", "Buzón", "Teléfono", "Política de privacidad", "Acuerdo del Usuario", "Nuestros productos"));
                _companyInformationDictionary.Add("ko-KR", new TitleModel("개발자", "제품 공식 웹 사이트", "사서함", "전화", "개인 정보 정책", "사용자 동의", "우리의 제품"));
                _companyInformationDictionary.Add("th-TH", new TitleModel("นักพัฒนา", "เว็บไซต์อย่างเป็นทางการของผลิตภัณฑ์", "ตู้จดหมาย", "โทรศัพท์", "นโยบายความเป็นส่วนตัว", "ข้อตกลงการใช้", "ผลิตภัณฑ์ของเรา"));
              }
            }));
            RaiseCaptionsChanged();
        }

        /// <summary>The About page's captions and links, read from the language's entry.</summary>
        private void RaiseCaptionsChanged()
        {
            OnPropertyChanged("Developer");
            OnPropertyChanged("WebSite");
            OnPropertyChanged("Email");
            OnPropertyChanged("Phone");
            OnPropertyChanged("PrivacyPolicy");
            OnPropertyChanged("PrivacyPolicy_Value");
            OnPropertyChanged("UserAgreement");
            OnPropertyChanged("UserAgreement_Value");
            OnPropertyChanged("OurProducts");
        }

        private async void ProductsInitAsync()
        {
          try
          {
            await Task.Run(new Action(() => 
            { 
                // The file must sit beside the executable and hold a JSON array of products. Each
                // product's MultiLanguageDictionary needs an "en-US" entry, since that key is read
                // without a check when the region is missing.
                var strJson = File.ReadAllText($"{AppDomain.CurrentDomain.BaseDirectory}\\Products.json");
                var productModels = JsonConvert.DeserializeObject<IEnumerable<ProductModel>>(strJson);
                // An empty language setting falls back to the Windows UI culture name, e.g.
                // "de-DE". A code that is not in a product's dictionary, such as "de-AT", gets the
                // en-US texts.
                string regin = SettingService.Instance.Language;
                if (string.IsNullOrEmpty(regin))
                {
                    regin = CultureInfo.CurrentUICulture.Name;
                }
                foreach (var product in productModels)
                {
                    if (product.MultiLanguageDictionary.ContainsKey(regin))
                    {
                        product.DisplayName = product.MultiLanguageDictionary[regin].DisplayName;
                        product.Description = product.MultiLanguageDictionary[regin].Description;
                    }
                    else
                    {
                        product.DisplayName = product.MultiLanguageDictionary["en-US"].DisplayName;
                        product.Description = product.MultiLanguageDictionary["en-US"].Description;
                    }
                    // A collection bound to WPF must be changed on the UI thread, so each product
                    // is marshalled through the dispatcher. Invoke blocks the worker until the add
                    // completes, which keeps the file order.
                    Application.Current.Dispatcher.Invoke(new Action(() => 
                    { 
                        ProductsObservableCollection.Add(product);
                    }));
                }
            }));
          }
          catch (Exception)
          {
              // The About page stays usable without the product list.
          }
        }

        /// <summary>
        /// Raising a change for the collection property on every add lets bindings that watch the
        /// property itself refresh.
        /// </summary>
        private void ProductsObservableCollection_CollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            OnPropertyChanged("ProductsObservableCollection");
        }

        /// <summary>
        /// 语言变化时调用
        /// </summary>
        /// <param name="region"></param>
        private void LanguageChangedEventHandler(string region)
        {
            // Captions and links always follow the change; products are re-localized only once at
            // least one is loaded. Products loaded later take their language from the setting at load time.
            _language = region;
            RaiseCaptionsChanged();
            if (ProductsObservableCollection.Count > 0)
            {
                // Products are updated in place, not replaced. Their DisplayName and Description
                // setters raise PropertyChanged, so each bound item refreshes itself.
                foreach (var product in ProductsObservableCollection)
                {
                    if (product.MultiLanguageDictionary.ContainsKey(region))
                    {
                        product.DisplayName = product.MultiLanguageDictionary[region].DisplayName;
                        product.Description = product.MultiLanguageDictionary[region].Description;
                    }
                    else
                    {
                        product.DisplayName = product.MultiLanguageDictionary["en-US"].DisplayName;
                        product.Description = product.MultiLanguageDictionary["en-US"].Description;
                    }
                }
            }
        }
    }
    public class LinkService
    {
        public LinkService()
        { 

        }
    }
    /// <summary>
    /// Holds one language's set of About captions; ProductService maps each region code to one
    /// instance.
    /// </summary>
    internal class TitleModel
    {
        public string Developer { get; set; }
        public string WebSite { get; set; }
        public string Email { get; set; }
        public string Phone { get; set; }
        public string PrivacyPolicy { get; set; }
        public string UserAgreement { get; set; }
        public string OurProducts { get; set; }
        public TitleModel(string developer, string website, string email, string phone, string privacyPolicy, string userAgreement, string ourProducts)
        {
            Developer = developer;
            WebSite = website;
            Email = email;
            Phone = phone;
            PrivacyPolicy = privacyPolicy;
            UserAgreement = userAgreement;
            OurProducts = ourProducts;
        }
    }
}
