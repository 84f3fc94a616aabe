// The delegates RelayCommand.cs reads and sets (its other partial piece was not in the first commit).
using System;

namespace NorvoTia
{
    public partial class RelayCommand
    {
        private readonly Action _methodToExecute;
        private readonly Func<bool> _canExecuteEvaluator;
        private readonly Action<object> _action;
    }
}
