/*
 * Dialog owned by the main window that shows a finished-job title and message. It can be dragged
 * while the left button is held, and it runs a caller-supplied action to view the result.
 */
using System;
using System.Windows;
using System.Windows.Input;

namespace VideoConverter.View
{
    /// <summary>
    /// Interaction logic for SuccessTipView.xaml
    /// </summary>
    public partial class SuccessTipView : Window
    {

        /// <summary>
        /// Null when the parameterless constructor is used, so the view-result button then does
        /// nothing.
        /// </summary>
        Action ViewResultAction;
        string source;
        public SuccessTipView()
        {
            InitializeComponent();
        }

        public SuccessTipView(string title, string message, Action viewResult)
        {
            InitializeComponent();
            this.Owner = Application.Current.MainWindow;
            tbFinishTitle.Text = title;
            tbMessage.Text = message;
            ViewResultAction = viewResult;
        }
        protected override void OnMouseLeftButtonDown(MouseButtonEventArgs e)
        {
            base.OnMouseLeftButtonDown(e);
            // DragMove throws unless the left button is down, hence the check.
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
            // The dialog stays open after the action runs; only the close and confirm buttons
            // close it.
            ViewResultAction?.Invoke();
        }

        private void BtnSure_Click(object sender, RoutedEventArgs e)
        {
            this.Close();
        }
    }
}
