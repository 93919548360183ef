// Test stand-in for the WPF types that the code under test loads (Mono has no WPF): they only let
// the models and helpers load; no test draws anything, and the window members throw if called.
namespace System.ComponentModel
{
    public static class DesignerProperties
    {
        public static bool GetIsInDesignMode(System.Windows.DependencyObject element) => false;
    }
}

namespace System.Windows
{
    public class RoutedEventArgs : EventArgs
    {
    }

    public class Window
    {
        protected virtual void OnMouseLeftButtonDown(Input.MouseButtonEventArgs e)
        {
        }

        public bool? DialogResult { get; set; }

        public bool? ShowDialog() => throw new NotSupportedException("no WPF under Mono");

        public void Close() => throw new NotSupportedException("no WPF under Mono");
    }

    public enum WindowState
    {
        Normal,
        Minimized,
        Maximized,
    }
}

namespace System.Windows.Media.Imaging
{
    public enum BitmapCacheOption
    {
        Default,
        OnLoad,
    }

    public class BitmapImage : Freezable
    {
        public BitmapCacheOption CacheOption { get; set; }

        public IO.Stream StreamSource { get; set; }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }

        protected override Freezable CreateInstanceCore() => new BitmapImage();
    }
}

namespace System.Windows.Controls
{
    public class TextBlock
    {
    }
}

namespace System.Windows.Input
{
    public class MouseButtonEventArgs : EventArgs
    {
    }
}
