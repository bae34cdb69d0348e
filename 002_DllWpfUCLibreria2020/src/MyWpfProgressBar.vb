' A ProgressBar whose Value can be read and set from any thread, because every set and each
' off-thread read is run on the control's Dispatcher. This only applies when the caller holds a
' MyWpfProgressBar reference, since Shadows hides the base property rather than overriding it.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Windows

Public Class MyWpfProgressBar
    Inherits System.Windows.Controls.ProgressBar

    Private updatePbDelegate As New UpdateProgressBarDelegate(AddressOf SetValue)

    Public Shadows Property Value() As Double
        Get
            If Not Dispatcher.CheckAccess() Then
                Return CDbl(Dispatcher.Invoke(New Func(Of Double)(
                    Function() CDbl(GetValue(Controls.Primitives.RangeBase.ValueProperty)))))
            End If
            Return MyBase.Value
        End Get
        Set(value As Double)
            ' Invoke blocks the caller until done. Background priority queues the update below
            ' rendering, so pending layout and paint work runs first and each step can show up
            ' during a long loop.
            Dispatcher.Invoke(updatePbDelegate, System.Windows.Threading.DispatcherPriority.Background,
                New Object() {Controls.Primitives.RangeBase.ValueProperty, value})
        End Set
    End Property

    Private Delegate Sub UpdateProgressBarDelegate(
      ByVal dp As DependencyProperty, ByVal value As Object)

End Class
