/*
 * Trial-limit dialog owned by the main window that shows a message and can be dragged with the
 * left button. Its upgrade button runs a caller-supplied action and then closes the dialog.
 */
using System.Windows;
using System.Windows.Input;

namespace VideoConverter.View
{
    /// <summary>
    /// Interaction logic for TrialLimitView.xaml
    /// </summary>
    public partial class TrialLimitView : Window
    {
        /// <summary>
        /// Null when the parameterless constructor is used; the upgrade button then only closes the
        /// dialog.
        /// </summary>
        System.Action OpenVipAction;
        public TrialLimitView()
        {
            InitializeComponent();
        }

        public TrialLimitView(string message, System.Action openVip)
        {
            InitializeComponent();
            this.Owner = Application.Current.MainWindow;
            this.tbMessage.Text = message;
            this.OpenVipAction = openVip;
        }

        protected override void OnMouseLeftButtonDown(MouseButtonEventArgs e)
        {
            base.OnMouseLeftButtonDown(e);
            if (e.LeftButton == MouseButtonState.Pressed)
            {
                this.DragMove();
            }
        }

        private void BtnOpenVip_Click(object sender, RoutedEventArgs e)
        {
            // The action runs before Close, so the dialog is still open while the upgrade starts.
            OpenVipAction?.Invoke();
            this.Close();
        }

        private void BtnClose_Click(object sender, RoutedEventArgs e)
        {
            this.Close();
        }
    }
}
