// Test stand-in for the WPF types that the code under test loads (Mono has no WPF): they only let
// the models and helpers load; no test draws anything.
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
}

namespace System.Windows.Media.Imaging
{
    public class BitmapImage
    {
    }
}
