/*
 * Base of the services that views bind to: raises PropertyChanged.
 */
using System.ComponentModel;

namespace VideoConverter.Help
{
    public class BaseService : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(string propertyName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
