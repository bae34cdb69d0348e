Imports System.Windows
Imports System.Windows.Controls

Partial Public Class UC_Wpf_BotonesAceptarCancelar

#Region "Eventos a Nivel de control"

    ' https://www.codeproject.com/Articles/242970/WPF-Custom-Routed-Event-1 excelente

    ' https://www.youtube.com/watch?v=pMTUaecfhls
    Private Shared ReadOnly ZBotonAceptarPulsadoEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent(Name:="ZBotonAceptarPulsado", routingStrategy:=RoutingStrategy.Bubble,
        handlerType:=GetType(RoutedEventHandler), ownerType:=GetType(UC_Wpf_BotonesAceptarCancelar))

    ''' <summary>
    ''' Add and remove go to the routed-event store, but the RaiseEvent block is empty, so a
    ''' RaiseEvent statement on this event does nothing; raise it only through
    ''' OnBotonAceptarPulsado.
    ''' </summary>
    Public Shadows Custom Event ZBotonAceptarPulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler) ' cuando el componente recibe la suscripcion
            Me.AddHandler(ZBotonAceptarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler) ' cuando elimina la suscripción
            Me.RemoveHandler(ZBotonAceptarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnBotonAceptarPulsado()
        Dim _eventArgs As RoutedEventArgs = New RoutedEventArgs(routedEvent:=UC_Wpf_BotonesAceptarCancelar.ZBotonAceptarPulsadoEventArgs)
        ' The event bubbles, so any ancestor element can handle it, not only the direct host.
        MyBase.RaiseEvent(_eventArgs)

    End Sub


    ' https://www.codeproject.com/Articles/242970/WPF-Custom-Routed-Event-1 excelente

    ' https://www.youtube.com/watch?v=pMTUaecfhls
    Private Shared ReadOnly ZBotonCancelarPulsadoEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent(Name:="ZBotonCancelarPulsado", routingStrategy:=RoutingStrategy.Bubble,
        handlerType:=GetType(RoutedEventHandler), ownerType:=GetType(UC_Wpf_BotonesAceptarCancelar))

    Public Shadows Custom Event ZBotonCancelarPulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler) ' cuando el componente recibe la suscripción
            Me.AddHandler(ZBotonCancelarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler) ' cuando elimina la suscripción
            Me.RemoveHandler(ZBotonCancelarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnBotonCancelarPulsado()
        Dim _eventArgs As RoutedEventArgs = New RoutedEventArgs(routedEvent:=UC_Wpf_BotonesAceptarCancelar.ZBotonCancelarPulsadoEventArgs)
        MyBase.RaiseEvent(_eventArgs)

    End Sub

#End Region 'Eventos a Nivel de control


#Region "DependencyProperty"

#Region "DependencyProperty IsEnabled"

    ' captura el valor de isEnabled para habilitar botón aceptar
    Public Shared ReadOnly ZBotonAceptarIsEnabledProperty As DependencyProperty =
        DependencyProperty.Register(Name:="ZBotonAceptarIsEnabled", propertyType:=GetType(Boolean),
        ownerType:=GetType(UC_Wpf_BotonesAceptarCancelar),
        typeMetadata:=New PropertyMetadata(defaultValue:=False, propertyChangedCallback:=New PropertyChangedCallback(AddressOf OnZBotonAceptarIsEnabledChanged)))
    ' Se puede añadir un 3ºparámetro de tipo PropertyChanged PropertyChangedCallback
    ' y lanzar 1 evento que el objeto llamante puede capturar
    Private Shared Sub OnZBotonAceptarIsEnabledChanged(target As DependencyObject, e As DependencyPropertyChangedEventArgs)

        Dim _oUC_Wpf_BotonesAceptarCancelar As UC_Wpf_BotonesAceptarCancelar
        _oUC_Wpf_BotonesAceptarCancelar = TryCast(target, UC_Wpf_BotonesAceptarCancelar)
        ' Copies the new value to the inner OK button; the property defaults to False, so OK
        ' starts disabled until the host enables it.
        _oUC_Wpf_BotonesAceptarCancelar.ButtonAceptar.IsEnabled = e.NewValue

    End Sub

    ' entra en el review el control
    Public Property ZBotonAceptarIsEnabled As Boolean
        Get
            Return Convert.ToBoolean(GetValue(dp:=UC_Wpf_BotonesAceptarCancelar.ZBotonAceptarIsEnabledProperty))
        End Get
        Set(value As Boolean)
            SetValue(dp:=UC_Wpf_BotonesAceptarCancelar.ZBotonAceptarIsEnabledProperty, value:=value)
        End Set
    End Property

    ' Empieza físicamente a funcionar Me.ZBotonAceptarIsEnabled = True va al control
    Private Sub ButtonAceptar_IsEnabledChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles ButtonAceptar.IsEnabledChanged

        ' Reverse sync of values set directly on the button. The button's IsEnabled also follows the
        ' Save command's CanExecute and the enabled state of its parents; those changes differ from its
        ' local value and are not copied. The
        ' loop with the change callback stops because both sides fire only on an actual change.
        If Object.Equals(ButtonAceptar.ReadLocalValue(UIElement.IsEnabledProperty), e.NewValue) Then
            SetCurrentValue(UC_Wpf_BotonesAceptarCancelar.ZBotonAceptarIsEnabledProperty, e.NewValue)
        End If

    End Sub

#End Region 'DependencyProperty IsEnabled

#End Region 'DependencyProperty

#Region "BindingCommand"


#Region "botonAceptar"
    Private Sub BotonAceptarCmd_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)

        OnBotonAceptarPulsado()

    End Sub


    Private Sub BotonAceptarCmd_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)

        ' Save can run only while ZBotonAceptarIsEnabled is True.
        e.CanExecute = Me.ZBotonAceptarIsEnabled

    End Sub
#End Region 'botonAceptar

#Region "botonCancelar"
    ''' <summary>
    ''' The Close binding has no CanExecute handler, so this binding never disables Cancel.
    ''' </summary>
    Private Sub BotonCloseCmd_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)


        OnBotonCancelarPulsado()

    End Sub

#End Region 'botonCancelar


#End Region 'BindingCommand


End Class
