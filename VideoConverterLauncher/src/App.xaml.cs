using System.Windows;

namespace VideoConverterLauncher
{
    public partial class App : Application
    {
    }
}
