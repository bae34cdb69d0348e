' Provides a reusable WPF menu bar with six actions: new document, load, save, copy, paste and
' help. It turns command executions into bubbling routed events and gates each command with a
' Boolean dependency property. When a bound command runs, its Executed handler calls the matching
' On... method, which raises a routed event from this control so any ancestor that attached a
' handler receives it. Each CanExecute handler reads the paired ...Enabled property, so the host
' enables or disables an action by setting or binding that property.
Imports System.Windows.Controls.Primitives
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Public Class Uc_Wpf_BotonesMenuBasico2020

    ''' <summary>
    ''' Add and remove forward to UIElement.AddHandler and RemoveHandler with the registered routed
    ''' event, so handlers are kept in the element's routed handler store rather than in a delegate
    ''' field. The RaiseEvent block is empty, so a VB RaiseEvent statement on this event has no
    ''' effect, and raising happens through OnBotonNuevoDocumentoPulsado.
    ''' </summary>
    Public Custom Event ZButtonNuevoDocumentoPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZButtonNuevoDocumento, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZButtonNuevoDocumento, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event
    ''' <summary>
    ''' The arguments carry the routed event identifier. When raised, WPF sets Source to this
    ''' control and bubbles the event up the element tree until a handler marks it handled.
    ''' </summary>
    Protected Sub OnBotonNuevoDocumentoPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZButtonNuevoDocumento))
    End Sub

    ''' <summary>
    ''' Follows the same pattern as the new-document event: subscription goes through the routed
    ''' event store, and OnBotonLoadPulsado is what actually raises it.
    ''' </summary>
    Public Custom Event ZBotonLoadPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonLoadPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonLoadPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event
    ''' <summary>
    ''' Called from the Open command's Executed handler, so the Load event fires for the Open
    ''' command rather than a command named after it.
    ''' </summary>
    Protected Sub OnBotonLoadPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonLoadPulsadoEventArgs))
    End Sub

    Public Custom Event ZBotonSavePulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonSavePulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonSavePulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event
    Protected Sub OnBotonSavePulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonSavePulsadoEventArgs))
    End Sub

    Public Custom Event ZBotonCopyPortapapelesPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonCopyPortapapelesPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonCopyPortapapelesPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event
    Protected Sub OnBotonCopyPortapapelesPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonCopyPortapapelesPulsadoEventArgs))
    End Sub

    Public Custom Event ZBotonPastePortapapelesPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonPastePortapapelesPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonPastePortapapelesPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event
    Protected Sub OnBotonPastePortapapelesPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonPastePortapapelesPulsadoEventArgs))
    End Sub


    Public Custom Event ZBotonAyudaPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonAyudaPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonAyudaPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event
    Protected Sub OnBotonAyudaPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonAyudaPulsadoEventArgs))
    End Sub

    ''' <summary>
    ''' Registered with Bubble routing, so a window or panel containing this control can listen with
    ''' AddHandler without a direct reference to it. The name string must stay unique for this owner
    ''' type, because WPF throws on a second registration with the same name and owner.
    ''' </summary>
    Shared ReadOnly ZButtonNuevoDocumento As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZButtonNuevoDocumentoPulsado", RoutingStrategy.Bubble,
                                         GetType(RoutedEventHandler), GetType(Uc_Wpf_BotonesMenuBasico2020))

    ''' <summary>
    ''' Shared initializers run when the type is first used, so these identifiers exist before any
    ''' instance's add or remove accessor references them, even though they appear after the events
    ''' in the class.
    ''' </summary>
    Shared ReadOnly ZBotonLoadPulsadoEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZBotonLoadPulsado", RoutingStrategy.Bubble,
                                         GetType(RoutedEventHandler), GetType(Uc_Wpf_BotonesMenuBasico2020))

    Shared ReadOnly ZBotonSavePulsadoEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZBotonSavePulsado", RoutingStrategy.Bubble,
                                         GetType(RoutedEventHandler), GetType(Uc_Wpf_BotonesMenuBasico2020))

    Shared ReadOnly ZBotonCopyPortapapelesPulsadoEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZBotonCopyPortapapelesPulsado", RoutingStrategy.Bubble,
                                         GetType(RoutedEventHandler), GetType(Uc_Wpf_BotonesMenuBasico2020))

    Shared ReadOnly ZBotonPastePortapapelesPulsadoEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZBotonPastePortapapelesPulsado", RoutingStrategy.Bubble,
                                         GetType(RoutedEventHandler), GetType(Uc_Wpf_BotonesMenuBasico2020))
    Shared ReadOnly ZBotonAyudaPulsadoEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZBotonAyudaPulsado", RoutingStrategy.Bubble,
                                         GetType(RoutedEventHandler), GetType(Uc_Wpf_BotonesMenuBasico2020))


    ''' <summary>
    ''' Registered without metadata, so the default value is False. Until the host sets or binds it,
    ''' CanExecute reports False and the New command stays disabled.
    ''' </summary>
    Public Shared ReadOnly ZbuttonNuevoDocumentoEnabledProperty As DependencyProperty =
            DependencyProperty.Register("ZbuttonNuevoDocumentoEnabled", GetType(Boolean),
                                        GetType(Uc_Wpf_BotonesMenuBasico2020))
    Public Shared ReadOnly ZBotonLoadEnabledProperty As DependencyProperty =
            DependencyProperty.Register("ZBotonLoadEnabled", GetType(Boolean),
                                        GetType(Uc_Wpf_BotonesMenuBasico2020))
    Public Shared ReadOnly ZBotonSaveEnabledProperty As DependencyProperty =
            DependencyProperty.Register("ZBotonSaveEnabled", GetType(Boolean),
                                        GetType(Uc_Wpf_BotonesMenuBasico2020))
    Public Shared ReadOnly ZBotonCopyPortapapelesEnabledProperty As DependencyProperty =
            DependencyProperty.Register("ZBotonCopyPortapapelesEnabled", GetType(Boolean),
                                        GetType(Uc_Wpf_BotonesMenuBasico2020))

    Public Shared ReadOnly ZBotonPastePortapapelesEnabledProperty As DependencyProperty =
        DependencyProperty.Register("ZBotonPastePortapapelesEnabled", GetType(Boolean),
                                    GetType(Uc_Wpf_BotonesMenuBasico2020))

    Public Shared ReadOnly ZBotonAyudaEnabledProperty As DependencyProperty =
        DependencyProperty.Register("ZBotonAyudaEnabled", GetType(Boolean),
                                    GetType(Uc_Wpf_BotonesMenuBasico2020))


    ''' <summary>
    ''' This CLR wrapper sits over the dependency property. GetValue returns Object, which is
    ''' converted to Boolean implicitly. XAML bindings and styles set the value through SetValue
    ''' directly, so logic added to this wrapper would be bypassed.
    ''' </summary>
    Public Property ZbuttonNuevoDocumentoEnabled() As Boolean
        Get
            Return GetValue(ZbuttonNuevoDocumentoEnabledProperty)
        End Get
        Set(value As Boolean)
            SetValue(ZbuttonNuevoDocumentoEnabledProperty, value)
        End Set
    End Property
    Public Property ZBotonLoadEnabled() As Boolean
        Get
            Return GetValue(ZBotonLoadEnabledProperty)
        End Get
        Set(value As Boolean)
            SetValue(ZBotonLoadEnabledProperty, value)
        End Set
    End Property
    Public Property ZBotonSaveEnabled() As Boolean
        Get
            Return GetValue(ZBotonSaveEnabledProperty)
        End Get
        Set(value As Boolean)
            SetValue(ZBotonSaveEnabledProperty, value)
        End Set
    End Property
    Public Property ZBotonCopyPortapapelesEnabled() As Boolean
        Get
            Return GetValue(ZBotonCopyPortapapelesEnabledProperty)
        End Get
        Set(value As Boolean)
            SetValue(ZBotonCopyPortapapelesEnabledProperty, value)
        End Set
    End Property

    Public Property ZBotonPastePortapapelesEnabled() As Boolean
        Get
            Return GetValue(ZBotonPastePortapapelesEnabledProperty)
        End Get
        Set(value As Boolean)
            SetValue(ZBotonPastePortapapelesEnabledProperty, value)
        End Set
    End Property

    Public Property ZBotonAyudaEnabled() As Boolean
        Get
            Return GetValue(ZBotonAyudaEnabledProperty)
        End Get
        Set(value As Boolean)
            SetValue(ZBotonAyudaEnabledProperty, value)
        End Set
    End Property

    'BOTON NEW
    Private Sub NewCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        ' Raises the routed event, then marks the command handled so routing stops here and no
        ' outer CommandBinding for the same command also executes.
        OnBotonNuevoDocumentoPulsado()
        e.Handled = True
    End Sub
    Private Sub NewCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        ' Availability comes only from the property. Setting it does not re-run this check by
        ' itself; WPF re-evaluates it when it next requeries commands. Example: with
        ' ZbuttonNuevoDocumentoEnabled at its default False, a button bound to the New command is
        ' shown disabled.
        e.CanExecute = ZbuttonNuevoDocumentoEnabled
        e.Handled = True
    End Sub

    'BOTON LOAD
    Private Sub OpenCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        ' The Open command is mapped to the Load event here, so renaming a routed event does not
        ' affect which command triggers it.
        OnBotonLoadPulsado()
        e.Handled = True
    End Sub

    Private Sub OpenCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        ' Marking the query handled stops ancestors from answering CanExecute for Open while this
        ' control is on the route.
        e.CanExecute = ZBotonLoadEnabled
        e.Handled = True
    End Sub


    'BOTON SAVE
    Private Sub SaveCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        ' The Save command raises the save event; the host's handler does the actual saving.
        OnBotonSavePulsado()
        e.Handled = True
    End Sub

    Private Sub SaveCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        ' Save is enabled only while ZBotonSaveEnabled is True, which starts as False.
        e.CanExecute = ZBotonSaveEnabled
        e.Handled = True
    End Sub
    'BOTON COPYPORTAPAPELES
    Private Sub CopyCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        OnBotonCopyPortapapelesPulsado()
    End Sub

    Private Sub CopyCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        ' Copy availability depends only on ZBotonCopyPortapapelesEnabled, not on whether anything
        ' is selected or what the clipboard holds.
        e.CanExecute = ZBotonCopyPortapapelesEnabled
        e.Handled = True
    End Sub
    'BOTON PASTEPORTAPAPELES
    Private Sub PasteCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        ' The paste event carries no clipboard data; a listener must read the clipboard itself.
        OnBotonPastePortapapelesPulsado()
        e.Handled = True
    End Sub

    Private Sub PasteCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        ' Paste is gated only by ZBotonPastePortapapelesEnabled; clipboard contents are never
        ' checked here.
        e.CanExecute = ZBotonPastePortapapelesEnabled
        e.Handled = True
    End Sub
    'BOTON AYUDA
    Private Sub HelpCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        ' The Help command raises the help event and marks the command handled so it does not
        ' reach outer bindings.
        OnBotonAyudaPulsado()
        e.Handled = True
    End Sub

    Private Sub HelpCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        ' Help starts disabled like every other action here, since ZBotonAyudaEnabled defaults to
        ' False.
        e.CanExecute = ZBotonAyudaEnabled
        e.Handled = True
    End Sub
End Class
