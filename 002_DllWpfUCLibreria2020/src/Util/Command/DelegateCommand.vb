' ICommand built from an execute delegate and an optional can-execute predicate. CanExecute caches
' its last answer and raises CanExecuteChanged only when that answer flips. Execute runs the
' action directly, or, when DispararEventosExecuterStartCompleted is set, wraps it between
' ExecuteStart and ExecuterCompleted so the outcome, including any exception, goes to listeners
' instead of the caller. EstaEjecutandose is True for the duration of Execute. Dispose drops both
' delegates and the descriptive properties.
Imports System.ComponentModel
Imports System.Windows.Input
Imports Dll_Wpf_UC_Libreria_2020.Util


Namespace Util.Command
Public Class DelegateCommand
    Implements ICommand, IDisposable

    Public Property ComandoNombre As String = String.Empty
    Public Property ComandoDescripcion As String = String.Empty
    Public Property KeyGesture As KeyGesture = Nothing
    Public Property DispararEventosExecuterStartCompleted As Boolean = False
    Public Property EstaEjecutandose As Boolean = False
    Public Property TextoParaInterfazUsuario As String = String.Empty

    ''' <summary>
    ''' Returns the instance itself so a binding can reach the ICommand through a property.
    ''' </summary>
    Public ReadOnly Property GetCommand As ICommand
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Crea un comando vacío para que sea usado posteriormente. Hay que rellenar todas las propiedades y métodos antes de ejecutarse
    ''' </summary>
    Protected Sub New()
        ' Leaves both delegates Nothing; a derived class must assign _executeAction before Execute
        ' runs.
        MyBase.New()
    End Sub

    Public Sub New(ByVal execAction As Action(Of Object))
        _executeAction = execAction
    End Sub
    Public Sub New(ByVal execAction As Action(Of Object), ByVal canExecFunc As Predicate(Of Object))
        _executeAction = execAction
        _canExecuteAction = canExecFunc
    End Sub


    Public Shadows Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

#Region "Propiedades propias del objeto que deben lanzar el evento del command ante el cambio.  Se sobrecarga este procedimiento de evento"

    Protected Friend Shadows Sub OnCanExecuteChanged()
        RaiseEvent CanExecuteChanged(Me, EventArgs.Empty)
    End Sub

#End Region


    Protected _canExecuteAction As Predicate(Of Object) = Nothing
    Protected _executeAction As Action(Of Object) = Nothing

    ''' <summary>
    ''' With no predicate the answer is always True. Example: the cache starts True, so a first True
    ''' answer raises nothing; a later False raises CanExecuteChanged once and caches False; a
    ''' repeated False raises nothing more.
    ''' </summary>
    Public Overloads Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        'POR DEFECTO NO TIENE UN CANEXECUTEACTION ASI QUE SE PUEDE LANZAR
        Dim result As Boolean = False
        If _canExecuteAction Is Nothing Then
            result = True
        Else
            result = _canExecuteAction.Invoke(parameter)
        End If


        If Object.Equals(campoCanExecuteAnterior, result) = False Then
            campoCanExecuteAnterior = result
            OnCanExecuteChanged()
        End If


        Return result
    End Function

    ''' <summary>
    ''' Starts True to match the default answer when no predicate is set.
    ''' </summary>
    Private campoCanExecuteAnterior As Boolean = True

    ''' <summary>
    ''' In direct mode an exception from the action reaches the caller; in event mode it is caught
    ''' and handed to ExecuterCompleted, not rethrown.
    ''' </summary>
    Public Sub Execute(parameter As Object) Implements ICommand.Execute
        EstaEjecutandose = True
        Try
        If (DispararEventosExecuterStartCompleted = False) Then
            _executeAction.Invoke(parameter)
        Else
            'IMPORTANTE:  ESTO ES IMPORTANTE PARA QUE SEA COMPATIBLE CON EL ASYNCRONO DE mYcOMMANDaSYNCRONO
            'esto es como un finally
            Dim exTratarLetraraise As Exception = Nothing
            Try
                OnExecuteStart(parameter)
                _executeAction.Invoke(parameter)
            Catch ex As Exception
                ' Unwraps one level only: if the action threw an exception wrapping an
                ' IOException, listeners receive the IOException.
                If ex.InnerException Is Nothing Then
                    exTratarLetraraise = ex
                Else
                    exTratarLetraraise = ex.InnerException
                End If
            Finally
                ' Raised whether the action succeeded or failed; the exception argument is Nothing
                ' on success.
                OnExecuteCompleted(parameter, exTratarLetraraise)
            End Try
        End If
        Finally
        ' Runs in both modes, even when the action throws, so the flag never stays True.
        EstaEjecutandose = False
        End Try
    End Sub

    Protected Friend Sub OnExecuteStart(parameter As Object)
        RaiseEvent ExecuteStart(Me, New DelegateCommandEjecutadoEventArgs(parameter, Nothing))
    End Sub
    Public Event ExecuteStart As EventHandler(Of DelegateCommandEjecutadoEventArgs)
    Protected Friend Sub OnExecuteCompleted(parameter As Object, ex As Exception)
        RaiseEvent ExecuterCompleted(Me, New DelegateCommandEjecutadoEventArgs(parameter, ex))
    End Sub
    Public Event ExecuterCompleted As EventHandler(Of DelegateCommandEjecutadoEventArgs)

#Region "IDisposable Support"


    Public ReadOnly Property IsDisposed() As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property


    Private campoDisposedValue As Boolean = False

    ''' <summary>
    ''' Para que las clases derivadas detecten las llamadas redundantes a su propio Dispose.
    ''' </summary>
    Protected _disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        ' Only a True argument changes anything and sets the disposed flag; a False call leaves
        ' the object untouched and still disposable later.
        If Not Me.campoDisposedValue Then
            If paramQuienMeLLama Then
                campoDisposedValue = True
                If _executeAction IsNot Nothing Then _executeAction = Nothing
                If _canExecuteAction IsNot Nothing Then _canExecuteAction = Nothing

                If Me.KeyGesture IsNot Nothing Then Me.KeyGesture = Nothing
                Me.ComandoNombre = Nothing
                Me.ComandoDescripcion = Nothing
                DispararEventosExecuterStartCompleted = False
                EstaEjecutandose = False
                TextoParaInterfazUsuario = Nothing

            Else
            End If

        End If
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        Call GC.SuppressFinalize(Me)
    End Sub

#End Region


End Class
End Namespace
