/*
 * Wraps delegates as a WPF ICommand: Execute runs the stored action, and CanExecute asks the
 * stored evaluator or returns true when none is set. CanExecuteChanged handlers are forwarded to
 * CommandManager.RequerySuggested only when an evaluator is set, so WPF re-queries CanExecute on
 * its own schedule.
 */
using System;
using System.Windows;
using System.Windows.Input;
using Microsoft.VisualBasic;

namespace NorvoTia
{
    public partial class RelayCommand : ICommand
    {
        public event EventHandler CanExecuteChanged
        {
            add
            {
                // Without an evaluator CanExecute has a fixed answer, so handlers are dropped; the
                // check happens at add time, not later.
                if (!Information.IsNothing(_canExecuteEvaluator))
                    CommandManager.RequerySuggested += value;
            }
            remove
            {
                if (!Information.IsNothing(_canExecuteEvaluator))
                    CommandManager.RequerySuggested -= value;
            }
        }

        private void raise_CanExecuteChanged(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// The ref parameters are only read; the caller's variables stay unchanged.
        /// </summary>
        public RelayCommand(ref Action methodToExecute, ref Func<bool> canExecuteEvaluator)
        {
            _methodToExecute = methodToExecute;
            _canExecuteEvaluator = canExecuteEvaluator;
        }

        public bool CanExecute(object parameter)
        {
            bool r_return;
            if (Information.IsNothing(_canExecuteEvaluator))
            {
                r_return = true;
            }
            else
            {
                r_return = _canExecuteEvaluator();
            }

            return r_return;
        }

        /// <summary>
        /// 執行委派的方法
        /// </summary>
        public void Execute(object parameter)
        {
            // The parameter is ignored.
            _methodToExecute();
        }

        /// <summary>
        /// Execute runs the action with a null parameter; no evaluator, so the command may always run.
        /// </summary>
        public RelayCommand(Action<object> action)
        {
            _action = action;
            // The lambda reads _action when it runs, so it calls whatever _action then holds,
            // passing null.
            _methodToExecute = () => _action(null);
        }
    }
}
