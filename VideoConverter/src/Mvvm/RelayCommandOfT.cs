/*
 * Generic ICommand that casts the command parameter to T and passes it to ExecuteAction and
 * CanExecuteFunc. The cast is a plain unboxing or reference cast: a null parameter with a
 * value-type T throws NullReferenceException, and a parameter of another type throws
 * InvalidCastException. Without CanExecuteFunc the command is always enabled, and changes are
 * announced only through RaiseCanExecuteChanged.
 */
using System;
using System.Windows.Input;

namespace VideoConverter.Mvvm
{
public class RelayCommand<T> : ICommand
{
        public RelayCommand()
        {
        }

        public RelayCommand(Action<T> action)
        {
            ExecuteAction = action;
        }

        public RelayCommand(Action<T> action, Func<T, bool> func)
        {
            this.ExecuteAction = action;
            this.CanExecuteFunc = func;
        }


        public event EventHandler CanExecuteChanged;

        /// <summary>
        /// 要执行的方法
        /// </summary>
        public Action<T> ExecuteAction { get; }

        /// <summary>
        /// 方法是否可以执行
        /// </summary>
        public Func<T, bool> CanExecuteFunc { get; set; }


        public bool CanExecute(object parameter)
        {
            if (CanExecuteFunc == null)
            {
                return true;
            }

            return CanExecuteFunc((T) parameter);
        }


        public void Execute(object parameter)
        {
            ExecuteAction?.Invoke((T) parameter);
        }


        public void RaiseCanExecuteChanged()
        {
            CanExecuteChanged?.Invoke(this, EventArgs.Empty);
        }
    }
}
