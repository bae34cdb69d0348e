Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Media

''' <summary>
''' A caption in an Auto column next to a single-line text box in the remaining width. Text members
''' are passed on to ControlLocalTextBox, and the caption members to LabelNombre.
''' </summary>
Public Class Uc_Wpf_TextBoxUnaLineaConLabel2022
    Inherits UserControl
    Implements IMyTextBox

#Region "PROPIEDADES DEL TEXTBOX OCULTO CON EVENTO PROPIO"

#Region "TEXTBOX"

    Public Shadows Custom Event ZLabelBackgroundChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZLabelBackgroundChangedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZLabelBackgroundChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As System.Object, e As System.EventArgs)
        End RaiseEvent
    End Event

    ' Create a custom routed event by first registering a RoutedEventID
    ' This event uses the bubbling routing strategy
    Private Shared ReadOnly ZLabelBackgroundChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent(
        "ZLabelBackgroundChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_TextBoxUnaLineaConLabel2022))

    ' Eventos AddRoutedEventHandler
    Protected Sub OnLabelBackgroundChanged()
        ' Raises the routed event on this control. You can call this from
        ' any routed event, the bubbling will continue to follow the visual
        ' tree until if finds a handler or reaches the top of the tree.
        Me.RaiseEvent(New RoutedEventArgs(ZLabelBackgroundChangedEventArgs))
    End Sub


    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As System.Object, e As System.EventArgs)
        End RaiseEvent
    End Event

    ' Create a custom routed event by first registering a RoutedEventID
    ' This event uses the bubbling routing strategy
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent(
        "ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_TextBoxUnaLineaConLabel2022))

    ' Eventos AddRoutedEventHandler
    Protected Sub OnValueChanged()
        ' Raises the routed event on this control. You can call this from
        ' any routed event, the bubbling will continue to follow the visual
        ' tree until if finds a handler or reaches the top of the tree.
        Me.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub

#End Region

#End Region

#Region "UN TEXTBOX MAS UN LABEL INLINE"

#Region "SpellCheck"
    Property ZSpellCheck As Boolean Implements IMyTextBox.ZSpellCheck
        Set(value As Boolean)
            ' There is no null check, so setting or reading this before InitializeComponent
            ' throws.
            ControlLocalTextBox.ZSpellCheck = value
        End Set
        Get
            Return ControlLocalTextBox.ZSpellCheck
        End Get
    End Property
#End Region

#Region "Text"
#Region "Definición de la Dependency Property"
#Region "Constructor De La Dependecy Property"
    Public Shared ReadOnly ZTextProperty As DependencyProperty =
        DependencyProperty.Register("ZText", GetType(String), GetType(Uc_Wpf_TextBoxUnaLineaConLabel2022),
        New PropertyMetadata("El TextBox", AddressOf OnZTextPropertyChanged))
#End Region
    Property ZText() As String Implements IMyTextBox.ZText
        Set(value As String)
            'Put the "value" into the dependecy property
            SetValue(ZTextProperty, value)
            ' Runs only when code goes through this setter. A binding or SetValue on ZTextProperty
            ' skips it and reaches only OnZTextPropertyChanged.
            OnValueChanged()
        End Set
        Get
            'Get the value from the Dependecy property and return it
            Return CType(GetValue(ZTextProperty), String)
        End Get
    End Property
#End Region
#Region "Encargado de Actualizar El Valor Al Cambiar la Dependency Property"
    ''' <summary>
    ''' When ZText is set to Nothing, the inner text box receives an empty string. WPF does
    ''' not run this callback for the default "El TextBox", so the inner text box keeps its own
    ''' initial text until ZText is first given a different value.
    ''' </summary>
    Private Shared Sub OnZTextPropertyChanged(target As DependencyObject,
    e As DependencyPropertyChangedEventArgs)
        ' Apuntamos al usercontrol que tiene la Dependencia.
        Dim my_usercontrol As Uc_Wpf_TextBoxUnaLineaConLabel2022 = TryCast(target,
            Uc_Wpf_TextBoxUnaLineaConLabel2022)

        ' Cargamos el valor que tiene la Dependency porpery
        ' Al textbox local.
        ' El value Changed cambia el valor de la referencia.
        my_usercontrol.ControlLocalTextBox.ZText = If(CStr(e.NewValue), String.Empty)
    End Sub
#End Region
#Region "ZText_ZValueChanged"
    ''' <summary>
    ''' Copies the inner text outward through the ZText setter, so this control raises its own
    ''' ZValueChanged. Setting the same string again does not change the dependency property, so the
    ''' callback does not push it back into the inner box.
    ''' </summary>
    Private Sub ControlLocalTextBox_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlLocalTextBox.ZValueChanged
        'Cambiamos el valor que deseamos mostrar al externo.
        ZText = ControlLocalTextBox.ZText
        ' Marks the inner routed event handled, so ancestors without handledEventsToo see only
        ' this control's ZValueChanged.
        e.Handled = True
    End Sub
#End Region
#End Region

#Region "IsReadOnly"
    ''' <summary>
    ''' Es la Propiedad final que se mostrara al programador.
    ''' Sera una referencia al objeto deseado.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property ZIsReadOnly As Boolean Implements IMyTextBox.ZIsReadOnly
        Set(value As Boolean)
            'El valor del textbox local referenciado al externo.
            If ControlLocalTextBox Is Nothing Then Return
            ControlLocalTextBox.ZIsReadOnly = value
        End Set
        Get
            'El valor del textbox local referenciado al externo.
            If ControlLocalTextBox Is Nothing Then Return Nothing
            ' Before the inner box exists, Nothing makes this return False.
            Return ControlLocalTextBox.ZIsReadOnly
        End Get
    End Property
#End Region

#Region "Propiedades Mantenidas Temporalmente"

#Region "Background"
    ' No se usa una DependencyProperty para acceder al valor.
    Public Property ZBackground As Brush Implements IMyTextBox.ZBackground
        Set(value As Brush)
            ' Writes the same inner brush as ZTextBoxBackground, so the last one set wins.
            ControlLocalTextBox.ZBackground = value
        End Set
        Get
            Return ControlLocalTextBox.ZBackground
        End Get
    End Property
#End Region

#Region "SelectedText"
    ''' <summary>
    ''' Text que ha sido seleccionado.
    ''' Si no se selecciona ningun valor, devuelve una cadena vacia.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property ZSelectedText As String Implements IMyTextBox.ZSelectedText
        Set(value As String)
            ControlLocalTextBox.ZSelectedText = value
        End Set
        Get
            Return ControlLocalTextBox.ZSelectedText
        End Get
    End Property
#End Region

#Region "SelectionStart"
    ''' <summary>
    ''' Forzamos al cursor a posicionarnos en el lugar deseado
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property ZSelectionStart As Integer Implements IMyTextBox.ZSelectionStart
        Set(value As Integer)
            ' Unlike the getter, this setter has no null check. Set it only after
            ' InitializeComponent has created ControlLocalTextBox.
            ControlLocalTextBox.ZSelectionStart = value
        End Set
        Get
            If (ControlLocalTextBox Is Nothing) Then Return Nothing
            ' Before the inner box exists, Nothing makes this return 0.
            Return ControlLocalTextBox.ZSelectionStart
        End Get
    End Property
#End Region

#Region "SelectionLength"
    ''' <summary>
    ''' Permite seleccionar un rrango de caracteres
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property ZSelectionLength As Integer Implements IMyTextBox.ZSelectionLength
        Set(value As Integer)
            ControlLocalTextBox.ZSelectionLength = value
        End Set
        Get
            If (ControlLocalTextBox Is Nothing) Then Return Nothing
            Return ControlLocalTextBox.ZSelectionLength
        End Get
    End Property
#End Region

#Region "TextWrapping"
    Property ZTextWrapping As TextWrapping Implements IMyTextBox.ZTextWrapping
        Get
            If (ControlLocalTextBox Is Nothing) Then Return Nothing
            ' Before the inner box exists, Nothing makes this return the enum's zero value.
            Return ControlLocalTextBox.ZTextWrapping
        End Get
        Set(value As TextWrapping)
            ControlLocalTextBox.ZTextWrapping = value
        End Set
    End Property
#End Region

#Region "Metodos"
#Region "ScrollToEnd"
    ''' <summary>
    ''' scroll automatico
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ZScrollToEnd() Implements IMyTextBox.ZScrollToEnd
        ' Does nothing instead of throwing when called before the inner box is created.
        If (ControlLocalTextBox Is Nothing) Then Return
        ControlLocalTextBox.ZScrollToEnd()
    End Sub
#End Region

#Region "Clear"
    Public Sub ZClear() Implements IMyTextBox.ZClear
        If (ControlLocalTextBox Is Nothing) Then Return
        ControlLocalTextBox.ZClear()
    End Sub
#End Region

#Region "ZCopyAll"

    ''' <summary>
    ''' Copia el contenido del textox a memoria
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ZCopyAll() Implements IMyTextBox.ZCopyAll
        If (ControlLocalTextBox Is Nothing) Then Return
        ControlLocalTextBox.ZCopyAll()
    End Sub

#End Region

#Region "ZSelectAll"

    ''' <summary>
    ''' Selecciona todo el texto del textbox
    ''' </summary>
    Public Sub ZSelectAll() Implements IMyTextBox.ZSelectAll
        If (ControlLocalTextBox Is Nothing) Then Return
        ControlLocalTextBox.ZSelectAll()
    End Sub

#End Region

#End Region

#End Region

#End Region

#Region "LABEL PROPIO ASOCILADO AL PPROPIO TEXTBOX"

#Region "1) Propiedades Del LABEL dependecy property"
#Region "ZLabelBackground"
#Region "Definición de la Dependency Property"

#Region "Constructor De La Dependecy Property"
    Public Shared ReadOnly ZLabelBackgroundProperty As DependencyProperty =
        DependencyProperty.Register("ZLabelBackground", GetType(Brush), GetType(Uc_Wpf_TextBoxUnaLineaConLabel2022),
        New PropertyMetadata(Brushes.White, AddressOf OnZLabelBackgroundPropertyChanged))
#End Region
    Property ZLabelBackground() As Brush
        Set(value As Brush)
            'Put the "value" into the dependecy property
            SetValue(ZLabelBackgroundProperty, value)
        End Set
        Get
            'Get the value from the Dependecy property and return it
            Return CType(GetValue(ZLabelBackgroundProperty), Brush)
        End Get
    End Property
#End Region

#Region "Encargado de Actualizar El Valor Al Cambiar la Dependency Property"
    ''' <summary>
    ''' Not called for the default Brushes.White, so the label keeps its own background until
    ''' ZLabelBackground is first changed.
    ''' </summary>
    Private Shared Sub OnZLabelBackgroundPropertyChanged(target As DependencyObject,
    e As DependencyPropertyChangedEventArgs)
        ' Apuntamos al usercontrol que tiene la Dependencia.
        Dim my_usercontrol As Uc_Wpf_TextBoxUnaLineaConLabel2022 = TryCast(target, Uc_Wpf_TextBoxUnaLineaConLabel2022)

        ' Cargamos el valor que tiene la Dependency porpery.
        my_usercontrol.LabelNombre.Background = CType(e.NewValue, Brush)
    End Sub
#End Region

#Region "ZLabelBackground_BackgroundChanged"
    ''' <summary>
    ''' A change of the label's background is reported through ZLabelBackgroundChanged.
    ''' </summary>
    Private Sub LabelNombre_ZBackgroundChanged(sender As Object, e As RoutedEventArgs) Handles LabelNombre.ZBackgroundChanged
        'Cambiamos el valor que deseamos mostrar al externo.
        ZLabelBackground = LabelNombre.Background
        OnLabelBackgroundChanged()
    End Sub
#End Region

#End Region

#Region "ZContent Del Label"
#Region "Definición de la Dependency Property"

#Region "Constructor De La Dependecy Property"
    Public Shared ReadOnly ZContentProperty As DependencyProperty =
        DependencyProperty.Register("ZContent", GetType(String), GetType(Uc_Wpf_TextBoxUnaLineaConLabel2022),
        New PropertyMetadata("El Label", AddressOf OnZLabelContentPropertyChanged))
#End Region
    Property ZContent() As String
        Set(value As String)
            'Put the "value" into the dependecy property
            SetValue(ZContentProperty, value)
            ' Raises ZValueChanged as well, so a caption change looks like a value change to
            ' listeners.
            OnValueChanged()
        End Set
        Get
            'Get the value from the Dependecy property and return it
            Return CType(GetValue(ZContentProperty), String)
        End Get
    End Property
#End Region

#Region "Encargado de Actualizar El Valor Al Cambiar la Dependency Property"
    ''' <summary>
    ''' When ZContent is set to Nothing, the label receives an empty string. The default "El Label"
    ''' never reaches the label, since no change callback runs for a default.
    ''' </summary>
    Private Shared Sub OnZLabelContentPropertyChanged(target As DependencyObject,
    e As DependencyPropertyChangedEventArgs)
        ' Apuntamos al usercontrol que tiene la Dependencia.
        Dim my_usercontrol As Uc_Wpf_TextBoxUnaLineaConLabel2022 = TryCast(target, Uc_Wpf_TextBoxUnaLineaConLabel2022)

        ' Cargamos el valor que tiene la Dependency porpery a la propiedad del objeto.
        my_usercontrol.LabelNombre.Content = If(CStr(e.NewValue), String.Empty)
    End Sub
#End Region
#End Region

#Region "Width"
    ''' <summary>
    ''' Ancho del label dejado libre para 
    ''' que lo pueda cambiar el programador en cualquie momento. 
    '''Las dependecy proporty no nos dejan modificar su valor una vez inicializado.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property ZLabelWidth As Double
        Get
            ' Returning Nothing from a Double gives 0, not the NaN that an unset Width holds.
            ' Column 0 is Auto-sized, so this width decides how much room the caption takes.
            If LabelNombre Is Nothing Then Return Nothing
            Return LabelNombre.Width
        End Get
        Set(value As Double)
            LabelNombre.Width = value
        End Set
    End Property
#End Region

#End Region

#Region "2) Propiedades Del TextBox creadas Para exponer Las Propiedades Locales dejadas libre."

#Region "ZBackground"
    ''' <summary>
    ''' Color del fondo de la caja de texto.
    ''' Realmente estamos modificando el valor del
    ''' controlTextBoxLocal que se ha apilado en sima del primario.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property ZTextBoxBackground As Brush
        Get
            ' Before the inner box exists, this returns a new white brush instead of the box's
            ' real background.
            If (ControlLocalTextBox Is Nothing) Then Return New SolidColorBrush(Colors.White)
            Return ControlLocalTextBox.ZBackground
        End Get
        Set(value As Brush)
            ControlLocalTextBox.ZBackground = value
        End Set
    End Property
#End Region

#Region "ZWidth"
    ''' <summary>
    ''' Ancho de la caja de texto
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property ZTextBoxWidth As Double
        Get
            If (ControlLocalTextBox Is Nothing) Then Return Nothing
            Return ControlLocalTextBox.Width
        End Get
        Set(value As Double)
            ' The text box sits in the star column. A fixed width here overrides filling the space
            ' left after the label.
            ControlLocalTextBox.Width = value
        End Set
    End Property
#End Region
#End Region

#End Region

End Class
