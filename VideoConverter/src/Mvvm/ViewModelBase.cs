/*
 * Base for view models and models: it raises INotifyPropertyChanged through RaisePropertyChanged,
 * remembers the view passed to Loaded, and can later close that view. IsInDesignMode is computed
 * once in the static constructor. Set writes the field and always raises PropertyChanged, whether
 * or not the value changed and whatever broadCast holds.
 */
using System.ComponentModel;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Windows;

namespace VideoConverter.Mvvm
{
public class ViewModelBase : INotifyPropertyChanged
    {
        /// <summary>
        ///     构造函数
        /// </summary>
        static ViewModelBase()
        {
            // A fresh DependencyObject reports the designer's setting for the IsInDesignMode
            // attached property, which is true only inside a XAML designer.
            IsInDesignMode = DesignerProperties.GetIsInDesignMode(new DependencyObject());
        }

        /// <summary>
        ///     是否设计模式：不包运行时
        /// </summary>
        public static bool IsInDesignMode { get; }

        /// <summary>
        ///     属性变化时触发
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;


        /// <summary>
        ///     状态更改通信
        /// </summary>
        /// <param name="propertyName"></param>
        public void RaisePropertyChanged(string propertyName)
        {
            this.PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        /// <summary>
        ///     字段统一修改
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="propertyName">修改的字段属性名</param>
        /// <param name="field">需要修改的字段</param>
        /// <param name="value">修改值</param>
        /// <param name="broadCast">是否通知前端</param>
        protected void Set<T>(string propertyName, ref T field, T value, bool broadCast = false)
        {
            field = value;
            RaisePropertyChanged(propertyName);
        }

        /// <summary>
        ///     字段统一修改，属性名取调用者的名称
        /// </summary>
        protected void Set<T>(ref T field, T value, [CallerMemberName] string propertyName = null)
        {
            Set(propertyName, ref field, value);
        }

        /// <summary>
        ///     Base UserControl Loaded event
        ///     if you need use this event,you can from here inherit dervied class
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        public virtual void Loaded(object sender, RoutedEventArgs e)
        {
            //获取控件前端对象
            currentView = sender;
        }

        /// <summary>
        ///     基类关闭窗体方法,对模态和非模式窗体都适用
        /// </summary>
        /// <param name="dialogResult">意图是对话框返回值设置,非模态窗口无效</param>
        protected void CloseView(bool dialogResult)
        {
            // This does something only after Loaded has stored a Window as the sender; if a
            // UserControl was stored, or Loaded never ran, nothing happens.
            Window window = currentView as Window;
            if (window != null)
            {
                // Reads Window's non-public _showingAsDialog field by reflection, because setting
                // DialogResult on a window not shown with ShowDialog throws
                // InvalidOperationException.
                bool isDialog =
                    (bool) typeof(Window).GetField("_showingAsDialog", BindingFlags.NonPublic | BindingFlags.Instance)
                        .GetValue(window);

                if (isDialog)
                {
                    window.DialogResult = dialogResult;
                }
                else
                {
                    window.Close();
                }
            }
        }


        private object currentView;
    }
}
