/*
 * Trial notice dialog owned by the main window that shows a message and can be dragged with the
 * left button. It runs a caller-supplied action to view the result and sends the user to the
 * membership purchase page.
 */
using System;
using System.Windows;
using System.Windows.Input;

namespace VideoConverter.View
{
    /// <summary>
    /// Interaction logic for TrialTipsView.xaml
    /// </summary>
    public partial class TrialTipsView : Window
    {
        /// <summary>
        /// Null when the parameterless constructor is used, so the view-result button then does
        /// nothing.
        /// </summary>
        Action ViewResultAction;
        string source;
        public TrialTipsView()
        {
            InitializeComponent();
        }

        public TrialTipsView(string message, string source, Action viewResult)
        {
            InitializeComponent();
            this.Owner = Application.Current.MainWindow;
            tbMessage.Text = message;
            ViewResultAction = viewResult;
            this.source = source;
        }
        protected override void OnMouseLeftButtonDown(MouseButtonEventArgs e)
        {
            base.OnMouseLeftButtonDown(e);
            if (e.LeftButton == MouseButtonState.Pressed)
            {
                this.DragMove();
            }
        }

        private void BtnClose_Click(object sender, RoutedEventArgs e)
        {
            this.Close();
        }

        private void BtnViewResult_Click(object sender, RoutedEventArgs e)
        {
            // The dialog stays open after this action, unlike with the close and upgrade buttons.
            ViewResultAction?.Invoke();
        }

        private void BtnOpenVip_Click(object sender, RoutedEventArgs e)
        {
            // Unlike TrialLimitView, this closes first and then opens the purchase page itself
            // through PayHelp.Instance instead of through a caller-supplied action.
            this.Close();
            MelreTix.PayHelp.Instance.OpenBuyVipPage();
        }
    }
}
