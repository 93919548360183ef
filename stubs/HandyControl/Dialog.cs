// Stand-in for HandyControl's dialog (the library isn't served here), called members only: a
// panel marked with Dialog.Token="name" hosts the dialogs shown with that token, laid over the
// panel's content; Initialize gives the content its view model and GetResultAsync ends with the
// view model's Result when it calls CloseAction, which also closes the dialog.
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using HandyControl.Controls;

namespace HandyControl.Controls
{
    public class Dialog : Border
    {
        private static readonly Dictionary<string, Panel> Hosts = new Dictionary<string, Panel>();

        public static readonly DependencyProperty TokenProperty = DependencyProperty.RegisterAttached(
            "Token", typeof(string), typeof(Dialog), new PropertyMetadata(null, OnTokenChanged));

        public static string GetToken(DependencyObject element) => (string)element.GetValue(TokenProperty);

        public static void SetToken(DependencyObject element, string value) => element.SetValue(TokenProperty, value);

        private static void OnTokenChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            if (e.OldValue is string oldToken) Hosts.Remove(oldToken);
            if (e.NewValue is string newToken && d is Panel panel) Hosts[newToken] = panel;
        }

        public static Dialog Show<T>(string token) where T : new()
        {
            return Show(new T(), token);
        }

        public static Dialog Show(object content, string token)
        {
            if (!Hosts.TryGetValue(token, out var host))
                throw new InvalidOperationException($"No panel has Dialog.Token \"{token}\".");
            var dialog = new Dialog
            {
                Child = (UIElement)content,
                Background = new SolidColorBrush(Color.FromArgb(0x80, 0, 0, 0)),
            };
            if (host is Grid grid)
            {
                Grid.SetRowSpan(dialog, Math.Max(1, grid.RowDefinitions.Count));
                Grid.SetColumnSpan(dialog, Math.Max(1, grid.ColumnDefinitions.Count));
            }
            Panel.SetZIndex(dialog, int.MaxValue);
            host.Children.Add(dialog);
            return dialog;
        }

        public void Close()
        {
            (Parent as Panel)?.Children.Remove(this);
        }
    }
}

namespace HandyControl.Tools.Extension
{
    public interface IDialogResultable<T>
    {
        T Result { get; set; }
        Action CloseAction { get; set; }
    }

    public static class DialogExtension
    {
        public static Dialog Initialize<TContext>(this Dialog dialog, Action<TContext> configure) where TContext : new()
        {
            if (dialog.Child is FrameworkElement content)
            {
                // When the content lacks a TContext view model, this stub creates a new one.
                // HandyControl instead passes the content's existing view model to configure, or
                // default when there is none.
                if (!(content.DataContext is TContext))
                    content.DataContext = new TContext();
                configure?.Invoke((TContext)content.DataContext);
            }
            return dialog;
        }

        public static Task<TResult> GetResultAsync<TResult>(this Dialog dialog)
        {
            var done = new TaskCompletionSource<TResult>();
            if ((dialog.Child as FrameworkElement)?.DataContext is IDialogResultable<TResult> resultable)
            {
                // Here only CloseAction completes the task, so a dialog closed with Close alone
                // leaves it pending. HandyControl also completes it when the dialog unloads.
                resultable.CloseAction = () =>
                {
                    dialog.Close();
                    done.TrySetResult(resultable.Result);
                };
            }
            return done.Task;
        }
    }
}
