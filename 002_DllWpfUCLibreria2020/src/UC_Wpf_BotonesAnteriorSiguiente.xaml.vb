' Provides a reusable pair of previous/next buttons whose clicks reach the host as bubbling routed
' events. The buttons' commands use the CanExecute handlers below, which read the
' ZBotonAnteriorEnabled and ZBotonSiguienteEnabled dependency properties, so the host switches
' each button on or off by setting or binding those properties. The Executed handlers turn a
' command into the matching routed event. Neither event carries data, so a listener only learns
' which button was pressed.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Windows
Imports System.Windows.Input

Public Class UC_Wpf_BotonesAnteriorSiguiente
    Inherits System.Windows.Controls.UserControl

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Handlers are kept in the element's routed-event store, not in a delegate field, so ancestors
    ''' can also subscribe through the routed event itself. Raising goes through
    ''' OnBotonAnteriorPulsado.
    ''' </summary>
    Public Custom Event ZBotonAnteriorPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonAnteriorPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonAnteriorPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)

        End RaiseEvent
    End Event

    ''' <summary>
    ''' Registered once for the type with Bubble strategy: the event starts at this control and
    ''' climbs through its ancestors until some handler marks it handled.
    ''' </summary>
    Private Shared ReadOnly ZBotonAnteriorPulsadoEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZBotonAnteriorPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_Wpf_BotonesAnteriorSiguiente))
    Protected Sub OnBotonAnteriorPulsado()
        ' The args must carry the registered routed event so the routing system knows which
        ' handlers to call.
        Dim args As New RoutedEventArgs(Me.ZBotonAnteriorPulsadoEventArgs)
        Me.RaiseEvent(args)
    End Sub
    '-----------------------------

    Public Custom Event ZBotonSiguientePulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonSiguientePulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonSiguientePulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)

        End RaiseEvent
    End Event
    Private Shared ReadOnly ZBotonSiguientePulsadoEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZBotonSiguientePulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_Wpf_BotonesAnteriorSiguiente))
    Protected Sub OnBotonSiguientePulsado()
        Dim args As New RoutedEventArgs(Me.ZBotonSiguientePulsadoEventArgs)
        Me.RaiseEvent(args)
    End Sub

    Public Property ZBotonAnteriorEnabled As Boolean
        Get
            Return CType(Me.GetValue(ZBotonAnteriorEnabledProperty), Boolean)
        End Get
        Set(value As Boolean)
            Me.SetValue(ZBotonAnteriorEnabledProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' No metadata is given, so the default is False and both commands report disabled until the
    ''' host sets the property to True.
    ''' </summary>
    Public Shared ReadOnly ZBotonAnteriorEnabledProperty As DependencyProperty =
        DependencyProperty.Register("ZBotonAnteriorEnabled",
            GetType(System.Boolean),
            GetType(UC_Wpf_BotonesAnteriorSiguiente))

    '-------------------------------------

    Public Property ZBotonSiguienteEnabled As Boolean
        Get
            Return CType(Me.GetValue(ZBotonSiguienteEnabledProperty), Boolean)
        End Get
        Set(value As Boolean)
            Me.SetValue(ZBotonSiguienteEnabledProperty, value)
        End Set
    End Property

    Public Shared ReadOnly ZBotonSiguienteEnabledProperty As DependencyProperty =
        DependencyProperty.Register("ZBotonSiguienteEnabled",
            GetType(System.Boolean),
            GetType(UC_Wpf_BotonesAnteriorSiguiente))


    ''' <summary>
    ''' Marking the command handled stops it from routing on to outer command bindings once the
    ''' routed event has been raised.
    ''' </summary>
    Private Sub BotonAnteriorCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.OnBotonAnteriorPulsado()
        e.Handled = True
    End Sub

    Private Sub BotonAnteriorCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' WPF disables the command's source while this reports False, so a button bound to the
        ' command greys out when the property is False.
        e.CanExecute = Me.ZBotonAnteriorEnabled
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Mirrors the previous-button handler: raises ZBotonSiguientePulsado and stops the command
    ''' there.
    ''' </summary>
    Private Sub BotonSiguienteCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.OnBotonSiguientePulsado()
        e.Handled = True
    End Sub

    Private Sub BotonSiguienteCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = Me.ZBotonSiguienteEnabled
        e.Handled = True
    End Sub

End Class
