' A user control whose three commands (accept, cancel and close) each raise their own bubbling
' routed event, and whose ZEstado property decides which commands may run. Executing accept or
' cancel sets the state to None while the event is raised, then switches it so that cancel becomes
' available after accept, and accept and close after cancel. Close leaves every command disabled.
' Listeners subscribe through the custom events, which store their handlers in the routed event
' system.
Imports System.Windows.Input
Imports System.Windows
Imports System.Windows.Controls

<Obsolete("Solo a efectos de copiar Código, no usar de momento")>
Partial Public Class UC_Wpf_AceptarCancelarTerminarVerticales
    Inherits System.Windows.Controls.UserControl

#Region "Eventos"

    ''' <summary>
    ''' Registered once per type with a bubbling strategy, so the event travels from this control up
    ''' through its ancestors.
    ''' </summary>
    Private Shared Shadows ReadOnly ZBotonAceptarPulsadoEventArgs As RoutedEvent =
EventManager.RegisterRoutedEvent("ZBotonAceptarPulsado", RoutingStrategy.Bubble,
                                 GetType(RoutedEventHandler), GetType(UC_Wpf_AceptarCancelarTerminarVerticales))
    ''' <summary>
    ''' Handlers are kept in the element's routed handler store rather than in a delegate field, and
    ''' the empty RaiseEvent block means the event is fired only through ZOnBotonAceptarPulsado.
    ''' </summary>
    Public Shadows Custom Event ZBotonAceptarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonAceptarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonAceptarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event
    '
    Protected Sub ZOnBotonAceptarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonAceptarPulsadoEventArgs))
    End Sub
    '
    Private Shared Shadows ReadOnly ZBotonCancelarPulsadoEventArgs As RoutedEvent =
EventManager.RegisterRoutedEvent("ZBotonCancelarPulsado", RoutingStrategy.Bubble,
                                 GetType(RoutedEventHandler), GetType(UC_Wpf_AceptarCancelarTerminarVerticales))
    Public Shadows Custom Event ZBotonCancelarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonCancelarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonCancelarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event
    '
    Protected Sub ZOnBotonCancelarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonCancelarPulsadoEventArgs))
    End Sub
    '
    Private Shared Shadows ReadOnly ZBotonClosePulsadoEventArgs As RoutedEvent =
EventManager.RegisterRoutedEvent("ZBotonClosePulsado", RoutingStrategy.Bubble,
                                 GetType(RoutedEventHandler), GetType(UC_Wpf_AceptarCancelarTerminarVerticales))
    Public Shadows Custom Event ZBotonClosePulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonClosePulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonClosePulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event
    '
    Protected Sub ZOnBotonClosePulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonClosePulsadoEventArgs))
    End Sub
#End Region


#Region "Estado del Componente, Funciona mediante ENUM/RADIOBOTTON"

    ''' <summary>
    ''' Value 0 is None, so a new control's campoEstado is None, even though the three flags below
    ''' start in the Inicio pattern until ZEstado is first assigned.
    ''' </summary>
    Public Enum EstadoE
        None
        Inicio
        Aceptar
        Cancelar
    End Enum

    ''' <summary>
    ''' Read only by the CanExecute handlers; the ZEstado setter is the one place that rewrites
    ''' them.
    ''' </summary>
    Dim valorCanExecuteBotonAceptar As Boolean = False
    Dim valorCanExecuteBotonCancelar As Boolean = False
    Dim valorCanExecuteBotonTerminar As Boolean = True

    Dim campoEstado As EstadoE
    '
    Public Property ZEstado As EstadoE

        Get
            Return campoEstado
        End Get

        Set(ByVal value As EstadoE)
            campoEstado = value

            ' Each state maps to an accept/cancel/close triple: None sets all false, Inicio
            ' enables only close, Aceptar enables accept and close, and Cancelar enables only
            ' cancel.
            Select Case value

                Case EstadoE.None
                    valorCanExecuteBotonAceptar = False
                    valorCanExecuteBotonCancelar = False
                    valorCanExecuteBotonTerminar = False
                Case EstadoE.Inicio
                    valorCanExecuteBotonAceptar = False
                    valorCanExecuteBotonCancelar = False
                    valorCanExecuteBotonTerminar = True
                Case EstadoE.Aceptar
                    valorCanExecuteBotonAceptar = True
                    valorCanExecuteBotonCancelar = False
                    valorCanExecuteBotonTerminar = True
                Case EstadoE.Cancelar
                    valorCanExecuteBotonAceptar = False
                    valorCanExecuteBotonCancelar = True
                    valorCanExecuteBotonTerminar = False

                Case Else
                    ' Reached only when an integer outside 0 to 3 is converted to EstadoE and
                    ' assigned.
                    Throw New ArgumentException("Enumeración con valores no validos")
            End Select

        End Set
    End Property

    '
    Private Sub BotonAceptarCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Switching to None first means that any CanExecute query made while listeners of the
        ' bubbling event are running reports every button as disabled.
        ZEstado = EstadoE.None
        ZOnBotonAceptarPulsado()
        ' Example: from Aceptar, pressing accept ends in Cancelar, which leaves only cancel
        ' enabled; pressing cancel then returns to Aceptar.
        ZEstado = EstadoE.Cancelar
        e.Handled = True
    End Sub

    Private Sub BotonAceptarCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = valorCanExecuteBotonAceptar
        e.Handled = True
    End Sub
    '
    Private Sub BotonCancelarCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ZEstado = EstadoE.None
        ZOnBotonCancelarPulsado()
        ZEstado = EstadoE.Aceptar
        e.Handled = True
    End Sub

    Private Sub BotonCancelarCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = valorCanExecuteBotonCancelar
        e.Handled = True
    End Sub
    '
    Private Sub BotonCloseCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' No state is set after the event, so once close runs, all three commands stay disabled
        ' until ZEstado is set again from outside.
        ZEstado = EstadoE.None
        ZOnBotonClosePulsado()
        e.Handled = True
    End Sub

    Private Sub BotonCloseCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = valorCanExecuteBotonTerminar
        e.Handled = True
    End Sub

#End Region


End Class
