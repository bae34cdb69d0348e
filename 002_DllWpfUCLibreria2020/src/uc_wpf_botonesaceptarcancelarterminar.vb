' A WPF user control offering three command buttons (accept, cancel and finish/close) whose
' availability is driven by a single state value. Setting ZEstado recomputes three cached
' CanExecute flags, which the CanExecute handlers then report back to the command system. Each
' Executed handler first drops the state to None, raises a bubbling routed event so ancestors can
' react, and then moves to the opposite state. Accepting leaves only cancel enabled, while
' cancelling enables accept and finish again. The host must set ZEstado itself; before that, the
' flags allow only finish while ZEstado still reads None.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input


Partial Public Class UC_Wpf_BotonesAceptarCancelarTerminar
    Inherits UserControl

    ' Para que se inserte con el [Code Help] se puede hacer con "emuc"

    Public Enum EstadoE As Integer
        ''' <summary>
        ''' None disables all three buttons, and it is also the default value of campoEstado until
        ''' ZEstado is assigned.
        ''' </summary>
        None = 0
        Inicio = 1
        Aceptar = 2
        Cancelar = 3
    End Enum

#Region "Variables"


    ''' <summary>
    ''' Boton Aceptar - CanExecute
    ''' </summary>
    Private valorCanExecuteBotonAceptar As Boolean = False

    ''' <summary>
    ''' Boton Cancelar - CanExecute
    ''' </summary>
    Private valorCanExecuteBotonCancelar As Boolean = False

    ''' <summary>
    ''' Boton Terminar - CanExecute
    ''' </summary>
    Private valorCanExecuteBotonTerminar As Boolean = True


    ''' <summary>
    ''' Variable de Estado
    ''' </summary>
    Private campoEstado As EstadoE

#End Region

#Region "Eventos"

    ''' <summary>
    ''' Evento de Aceptar pulsado
    ''' </summary>
    Public Custom Event ZBotonAceptarPulsado As RoutedEventHandler

        AddHandler(ByVal value As RoutedEventHandler)
            ' Handlers are stored in the element's routed-event handler table rather than in a
            ' delegate field, so they are reached through routing.
            Me.AddHandler(ZBotonAceptarPulsadoEventArgs, value)
        End AddHandler

        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonAceptarPulsadoEventArgs, value)
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)

        End RaiseEvent

    End Event
    ''' <summary>
    ''' Raising goes through UIElement.RaiseEvent with the registered routed event; the empty custom
    ''' RaiseEvent block plays no part.
    ''' </summary>
    Protected Sub ZOnBotonAceptarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonAceptarPulsadoEventArgs))
    End Sub
    ''' <summary>
    ''' Bubble routing lets a hosting window or panel handle the event with a handler attached above
    ''' this control.
    ''' </summary>
    Private Shared ReadOnly ZBotonAceptarPulsadoEventArgs As RoutedEvent = _
    EventManager.RegisterRoutedEvent( _
        "ZBotonAceptarPulsado", _
        RoutingStrategy.Bubble, _
        GetType(RoutedEventHandler), _
        GetType(UC_Wpf_BotonesAceptarCancelarTerminar))

    ''' <summary>
    ''' Evento de Cancelar pulsado
    ''' </summary>
    Public Custom Event ZBotonCancelarPulsado As RoutedEventHandler

        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonCancelarPulsadoEventArgs, value)
        End AddHandler

        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonCancelarPulsadoEventArgs, value)
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)

        End RaiseEvent

    End Event
    Protected Sub ZOnBotonCancelarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonCancelarPulsadoEventArgs))
    End Sub
    Private Shared ReadOnly ZBotonCancelarPulsadoEventArgs As RoutedEvent = _
    EventManager.RegisterRoutedEvent( _
        "ZBotonCancelarPulsado", _
        RoutingStrategy.Bubble, _
        GetType(RoutedEventHandler), _
        GetType(UC_Wpf_BotonesAceptarCancelarTerminar))

    ''' <summary>
    ''' Evento de Close pulsado
    ''' </summary>
    Public Custom Event ZBotonClosePulsado As RoutedEventHandler

        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonClosePulsadoEventArgs, value)
        End AddHandler

        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonClosePulsadoEventArgs, value)
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)

        End RaiseEvent

    End Event
    Protected Sub ZOnBotonClosePulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonClosePulsadoEventArgs))
    End Sub
    Private Shared ReadOnly ZBotonClosePulsadoEventArgs As RoutedEvent = _
    EventManager.RegisterRoutedEvent( _
        "ZBotonClosePulsado", _
        RoutingStrategy.Bubble, _
        GetType(RoutedEventHandler), _
        GetType(UC_Wpf_BotonesAceptarCancelarTerminar))


    ''' <summary>
    ''' Constructor de la clase
    ''' </summary>
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Propiedad de estado
    ''' </summary>
    Public Property ZEstado As EstadoE

        Get
            Return Me.campoEstado
        End Get

        Set(ByVal value As EstadoE)
            ' The field is stored before validation, so an invalid value is kept even though the
            ' setter then throws.
            Me.campoEstado = value

            ' Every case writes all three flags, so nothing carries over from the previous state.
            ' For example, Aceptar gives accept True, cancel False and finish True.
            Select Case value
                Case EstadoE.None
                    Me.valorCanExecuteBotonAceptar = False
                    Me.valorCanExecuteBotonCancelar = False
                    Me.valorCanExecuteBotonTerminar = False

                Case EstadoE.Inicio
                    Me.valorCanExecuteBotonAceptar = False
                    Me.valorCanExecuteBotonCancelar = False
                    Me.valorCanExecuteBotonTerminar = True

                Case EstadoE.Aceptar
                    Me.valorCanExecuteBotonAceptar = True
                    Me.valorCanExecuteBotonCancelar = False
                    Me.valorCanExecuteBotonTerminar = True

                Case EstadoE.Cancelar
                    Me.valorCanExecuteBotonAceptar = False
                    Me.valorCanExecuteBotonCancelar = True
                    Me.valorCanExecuteBotonTerminar = False

                ' Any integer cast to EstadoE outside 0 to 3 ends up here.
                Case Else
                    Throw New ArgumentException("Enumeración con valores no validos")

            End Select

        End Set
    End Property

#End Region

#Region "Métodos"

    ''' <summary>
    ''' Boton Aceptar - Ejecutar
    ''' </summary>
    Private Sub BotonAceptarCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ' Switching to None first makes any CanExecute query made while subscribers run report
        ' false for all three buttons.
        Me.ZEstado = EstadoE.None

        ' El botón tiene una orden Ejecutar
        Me.ZOnBotonAceptarPulsado()

        ' After accepting, only cancel is available and finish stays disabled until a cancel
        ' happens.
        Me.ZEstado = EstadoE.Cancelar

        ' Marking the command handled stops it from routing further up the tree.
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Boton Aceptar - Puede Ejecutarse
    ''' </summary>
    Private Sub BotonAceptarCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        ' Only reports the flag cached by the ZEstado setter; no state changes here.
        e.CanExecute = Me.valorCanExecuteBotonAceptar

        e.Handled = True

    End Sub


    ''' <summary>
    ''' Boton Cancelar - Ejecutar
    ''' </summary>
    Private Sub BotonCancelarCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ' Uses the same pattern as accept, disabling everything while the cancel event is handled.
        Me.ZEstado = EstadoE.None

        ' El botón tiene una orden Ejecutar
        Me.ZOnBotonCancelarPulsado()

        ' After cancelling, accept and finish are available again and cancel is disabled.
        Me.ZEstado = EstadoE.Aceptar

        e.Handled = True

    End Sub

    ''' <summary>
    ''' Boton Cancelar - Puede Ejecutarse
    ''' </summary>
    Private Sub BotonCancelarCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        e.CanExecute = Me.valorCanExecuteBotonCancelar

        e.Handled = True

    End Sub


    ''' <summary>
    ''' Boton Cerrar - Ejecutar
    ''' </summary>
    Private Sub BotonCloseCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ' No state is restored afterwards, so once the close event is raised all buttons stay
        ' disabled until the host sets ZEstado again.
        Me.ZEstado = EstadoE.None

        ' El botón tiene una orden Ejecutar
        Me.ZOnBotonClosePulsado()

        e.Handled = True

    End Sub

    ''' <summary>
    ''' Boton Cerrar - Puede Ejecutarse
    ''' </summary>
    Private Sub BotonCloseCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        ' This flag starts as True, so close can run before any state has been set.
        e.CanExecute = Me.valorCanExecuteBotonTerminar

        e.Handled = True

    End Sub


#End Region

End Class
