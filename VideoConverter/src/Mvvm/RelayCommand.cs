/*
 * Wraps a parameterless Action as a WPF ICommand. CanExecute defers to CanExecuteFunc and answers
 * true when none is set, and Execute ignores the command parameter. CanExecuteChanged fires only
 * when RaiseCanExecuteChanged is called, so callers must call it after the state behind
 * CanExecuteFunc changes.
 */
using System;
using System.Windows.Input;

namespace VideoConverter.Mvvm
{
public class RelayCommand : ICommand
    {
            public RelayCommand(Action<int> openVip)
        {
        }

        public RelayCommand(Action action)
        {
            ExecuteAction = action;
        }

        public RelayCommand(Action action, Func<bool> func)
        {
            this.ExecuteAction = action;
            this.CanExecuteFunc = func;
        }

        public event EventHandler CanExecuteChanged;


        public Action ExecuteAction { get; set; }

        public Func<bool> CanExecuteFunc { get; set; }


        public bool CanExecute(object parameter)
        {
            if (this.CanExecuteFunc == null)
            {
                return true;
            }

            return this.CanExecuteFunc();
        }


        public void Execute(object parameter)
        {
            this.ExecuteAction?.Invoke();
        }


        public void RaiseCanExecuteChanged()
        {
            this.CanExecuteChanged?.Invoke(this, EventArgs.Empty);
        }
    }
}
