' CanExecute reports whether ExecuteTrabajo may run; neither takes arguments.
Namespace Util.Interfaces
Public Interface ICommandSencilla
    Function CanExecute() As Boolean
    Sub ExecuteTrabajo()
End Interface
End Namespace
