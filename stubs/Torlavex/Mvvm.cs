// Stand-in for the vendor's UI helpers (Torlavex SDK, not available here): a bindable base that
// sets and notifies, and EnsureCommand, which hands on to MVVM Light's RelayCommand.
using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Windows.Input;
using GalaSoft.MvvmLight.Command;
using Torlavex.UI.Mvvm;

namespace Torlavex.UI.Mvvm
{
    public class BindableBase : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(string propertyName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        protected void SetValue<T>(ref T field, T value, [CallerMemberName] string propertyName = null)
        {
            field = value;
            OnPropertyChanged(propertyName);
        }
    }
}

namespace Torlavex.UI.Utility
{
    public static class CommandExtensions
    {
        public static ICommand EnsureCommand(this BindableBase viewModel, Action execute, Func<bool> canExecute, string commandName)
        {
            return new RelayCommand(execute, canExecute);
        }
    }
}
