' Lets the user edit the colors used to highlight VB.NET, XAML, HTML5 and JavaScript code, one
' color control per kind of token. On construction it loads the stored values from the shared
' ColoresDisponiblesSingleton into the child color controls. Accept copies every control back into
' that singleton, persists it and then raises a bubbling routed event. Cancel only raises its own
' event without writing anything. Restore refills most controls with default values but saves
' nothing until Accept is pressed.
Imports System.Windows

Namespace LayerVista
Partial Public Class UcControlOpciones

    ''' <summary>
    ''' InitializeComponent must run before ColoresDisponiblesLoadMemento, because that method
    ''' assigns to named child controls that only exist once the XAML has been loaded.
    ''' </summary>
    Sub New()

        ' Llamada necesaria para diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        ColoresDisponiblesLoadMemento()


    End Sub

    ''' <summary>
    ''' The handlers are stored on the element through the routed event rather than in a delegate
    ''' field, so ancestors in the visual tree can also listen through bubbling. The event is raised
    ''' by ZOnBotonAceptarPulsado, not by a VB RaiseEvent statement.
    ''' </summary>
    Public Custom Event ZBotonAceptarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonAceptarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonAceptarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Routed events are registered once per owner type in this shared field. WPF rejects a second
    ''' registration of the same name for the same owner.
    ''' </summary>
    Shared ReadOnly ZBotonAceptarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonAceptarPulsado",
                                                                                                    RoutingStrategy.Bubble,
                                                                                                    GetType(RoutedEventHandler),
                                                                                                    GetType(UcControlOpciones))



    ''' <summary>
    ''' Evento que se lanza cuando se Guarda las opciones de los colores.
    ''' </summary>
    Protected Sub ZOnBotonAceptarPulsado()
        ' As the event bubbles up from this control, its RoutedEventArgs carry this control as the
        ' source.
        Me.RaiseEvent(New RoutedEventArgs(ZBotonAceptarPulsadoEventArgs))
    End Sub

    ''' <summary>
    ''' Works the same way as ZBotonAceptarPulsado, but it is raised by ZOnBotonCancelarPulsado.
    ''' </summary>
    Public Custom Event ZBotonCancelarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonCancelarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonCancelarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Shared ReadOnly ZBotonCancelarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonCancelarPulsado",
                                                                                                    RoutingStrategy.Bubble,
                                                                                                    GetType(RoutedEventHandler),
                                                                                                    GetType(UcControlOpciones))

    ''' <summary>
    ''' Evento que se lanza cuando se selecciona el boton cancelar
    ''' </summary>
    Protected Sub ZOnBotonCancelarPulsado()
        ' Raised without touching the singleton, so colors edited in the controls are not
        ' persisted. The stored values stay as they were last saved.
        Me.RaiseEvent(New RoutedEventArgs(ZBotonCancelarPulsadoEventArgs))
    End Sub


    Private Sub ButtonRestablecer_Click(sender As Object, e As RoutedEventArgs)

        Reset()

    End Sub

    ''' <summary>
    ''' Writes the default hex strings into the controls only. The HTML5 and JavaScript controls are
    ''' not reset and keep their current values. Nothing reaches the singleton until
    ''' ButtonAceptar_Click saves.
    ''' </summary>
    Private Sub Reset()

        ControlColorVbNetDeUnComentario.ZColor = "008000"
        ControlColorVbNetDeUnComentarioXml.ZColor = "008000"
        ControlColorVbNetDeUnTextoNormal.ZColor = "000000"
        ControlColorVbNetDeUnTextoEntrecomillado.ZColor = "1971FF"
        ControlColorVbNetDeUnaPalabraClave.ZColor = "0000FF"
        ControlColorVbNetDeUnaPalabraDeControl.ZColor = "#800E43"
        ControlColorVbNetDeUnOperador.ZColor = "000000"

        ControlColorXamlAngulitos.ZColor = "0000FF"
        ControlColorXamlComillaDoble.ZColor = "0000FF"
        ControlColorXamEtiqueta.ZColor = "A31515"
        ControlColorXamAtributoClave.ZColor = "FF0000"
        ControlColorXamlAtributoValor.ZColor = "0000FF"
        ControlColorXamlAtributoSeparador.ZColor = "0000FF"
        ControlColorXamlComentario.ZColor = "006400"
        ControlColorXamlTexto.ZColor = "0000FF"

    End Sub

    ''' <summary>
    ''' Saving happens before the event is raised, so listeners that read the singleton in their
    ''' handler already see the new colors.
    ''' </summary>
    Private Sub ButtonAceptar_Click(sender As Object, e As RoutedEventArgs)

        ' Guardado de datos en colores disponibles
        ColoresDisponiblesSaveMemento()

        ZOnBotonAceptarPulsado()
    End Sub

    Private Sub ButtonCancelar_Click(sender As Object, e As RoutedEventArgs)
        ZOnBotonCancelarPulsado()
    End Sub

    Private Sub ControlUnColor_ZValueChanged(sender As Object, e As RoutedEventArgs)

    End Sub

    ''' <summary>
    ''' Copies each control's ZColor into the shared singleton and then persists the whole set.
    ''' </summary>
    Private Sub ColoresDisponiblesSaveMemento()

        Dim coloresDisponibles As LayerAccesoDatos.ColoresDisponiblesSingleton

        coloresDisponibles = LayerAccesoDatos.GlobalAccesoColores.GlobalColoresDisponibles

        ' Setear datos
        coloresDisponibles.ColorVbNetComentarioNormal = ControlColorVbNetDeUnComentario.ZColor
        coloresDisponibles.ColorVbNetComentarioXml = ControlColorVbNetDeUnComentarioXml.ZColor
        coloresDisponibles.ColorVbNetTextoNormal = ControlColorVbNetDeUnTextoNormal.ZColor
        coloresDisponibles.ColorVbNetTextoEntreComillas = ControlColorVbNetDeUnTextoEntrecomillado.ZColor
        coloresDisponibles.ColorVbNetPalabraClave = ControlColorVbNetDeUnaPalabraClave.ZColor
        coloresDisponibles.ColorVbNetPalabraClaveDeControl = ControlColorVbNetDeUnaPalabraDeControl.ZColor
        coloresDisponibles.ColorVbNetPalabraClaveOperador = ControlColorVbNetDeUnOperador.ZColor

        ' The dot and comma colors have no control of their own and follow the operator color. If
        ' the operator control holds 000000, both are saved as 000000.
        coloresDisponibles.ColorVbNetUnPunto = ControlColorVbNetDeUnOperador.ZColor
        coloresDisponibles.ColorVbNetUnaComa = ControlColorVbNetDeUnOperador.ZColor

        coloresDisponibles.ColorHtml5Etiqueta = ControlColorHtml5Etiqueta.ZColor
        coloresDisponibles.ColorHtml5Atributo = ControlColorHtml5Atributo.ZColor
        coloresDisponibles.ColorHtml5Evento = ControlColorHtml5Evento.ZColor
        coloresDisponibles.ColorJavastriptEtiqueta = ControlColorEtiquetaJavaScript.ZColor


        coloresDisponibles.ColorXamlAngulitos = ControlColorXamlAngulitos.ZColor
        coloresDisponibles.ColorXamlComillaDoble = ControlColorXamlComillaDoble.ZColor
        coloresDisponibles.ColorXamlEtiqueta = ControlColorXamEtiqueta.ZColor
        coloresDisponibles.ColorXamlAtributoClave = ControlColorXamAtributoClave.ZColor
        coloresDisponibles.ColorXamlAtributoValor = ControlColorXamlAtributoValor.ZColor
        coloresDisponibles.ColorXamlAtributoSeparador = ControlColorXamlAtributoSeparador.ZColor
        coloresDisponibles.ColorXamlComentario = ControlColorXamlComentario.ZColor
        coloresDisponibles.ColorXamlTexto = ControlColorXamlTexto.ZColor

        ' This is called only after every property has been assigned, so the persisted state
        ' contains the full set of colors from this save.
        coloresDisponibles.SaveMemento()


    End Sub

    ''' <summary>
    ''' This is the reverse of ColoresDisponiblesSaveMemento. The singleton reloads its stored state
    ''' first, and the result is then copied into the controls.
    ''' </summary>
    Private Sub ColoresDisponiblesLoadMemento()

        Dim coloresDisponibles As LayerAccesoDatos.ColoresDisponiblesSingleton

        coloresDisponibles = LayerAccesoDatos.GlobalAccesoColores.GlobalColoresDisponibles

        ' Restaurar datos
        coloresDisponibles.LoadMemento()

        ControlColorVbNetDeUnComentario.ZColor = coloresDisponibles.ColorVbNetComentarioNormal
        ControlColorVbNetDeUnComentarioXml.ZColor = coloresDisponibles.ColorVbNetComentarioXml
        ControlColorVbNetDeUnTextoNormal.ZColor = coloresDisponibles.ColorVbNetTextoNormal
        ControlColorVbNetDeUnTextoEntrecomillado.ZColor = coloresDisponibles.ColorVbNetTextoEntreComillas
        ControlColorVbNetDeUnaPalabraClave.ZColor = coloresDisponibles.ColorVbNetPalabraClave
        ControlColorVbNetDeUnaPalabraDeControl.ZColor = coloresDisponibles.ColorVbNetPalabraClaveDeControl
        ' Dot and comma are not read back because they are always saved from the operator control.
        ControlColorVbNetDeUnOperador.ZColor = coloresDisponibles.ColorVbNetPalabraClaveOperador

        ControlColorHtml5Etiqueta.ZColor = coloresDisponibles.ColorHtml5Etiqueta
        ControlColorHtml5Atributo.ZColor = coloresDisponibles.ColorHtml5Atributo
        ControlColorHtml5Evento.ZColor = coloresDisponibles.ColorHtml5Evento
        ControlColorEtiquetaJavaScript.ZColor = coloresDisponibles.ColorJavastriptEtiqueta

        ControlColorXamlAngulitos.ZColor = coloresDisponibles.ColorXamlAngulitos
        ControlColorXamlComillaDoble.ZColor = coloresDisponibles.ColorXamlComillaDoble
        ControlColorXamEtiqueta.ZColor = coloresDisponibles.ColorXamlEtiqueta
        ControlColorXamAtributoClave.ZColor = coloresDisponibles.ColorXamlAtributoClave
        ControlColorXamlAtributoValor.ZColor = coloresDisponibles.ColorXamlAtributoValor
        ControlColorXamlAtributoSeparador.ZColor = coloresDisponibles.ColorXamlAtributoSeparador
        ControlColorXamlComentario.ZColor = coloresDisponibles.ColorXamlComentario
        ControlColorXamlTexto.ZColor = coloresDisponibles.ColorXamlTexto

    End Sub

End Class
End Namespace
