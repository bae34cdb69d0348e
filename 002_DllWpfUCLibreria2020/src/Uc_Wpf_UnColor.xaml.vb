Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports Dll_Wpf_UC_Libreria_2020.Util

''' <summary>
''' Un componente para abrir y trabajar con colores de Windows 
''' </summary>
Public Class Uc_Wpf_UnColor
    Inherits UserControl


    ''' <summary>
    ''' Recoge el indice en el combo de nombre de los colores por defecto,NO tiene por que ser el 0
    ''' </summary>
    Private ReadOnly campoIndiceColorPorDefectoEnElComboBox As Integer = 0

#Region "Entradas-Salidas del componente"

    ''' <summary>
    ''' Registra el evento enrutado que se lanza cuando cambia el color
    ''' </summary>
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_UnColor))

    ''' <summary>
    ''' Define el evento que se lanza cuando cambia el color
    ''' </summary>
    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Lanza el evento para poder ser capturado por otros componentes
    ''' </summary>
    Protected Sub OnValueChanged()

        MyBase.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))

    End Sub

    ''' <summary>
    ''' Lanza desde el TextBoxHexadecimal hasta el componente que lo contiene 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ComponenteBaseColor_ZValueChanged(sender As Object, e As RoutedEventArgs)


        ' Returns quietly until all four channels and both text boxes exist, so a channel event
        ' arriving before then changes nothing.
        If ComponenteTrasparente Is Nothing Then Return
        If ComponenteRojo Is Nothing Then Return
        If ComponenteVerde Is Nothing Then Return
        If ComponenteAzul Is Nothing Then Return
        If TextBoxMuestraDeColor Is Nothing Then Return
        If TextBoxColorHexadecimal Is Nothing Then Return


        'Crear conversiones
        Dim comToTransparencia As New Conversiones.ColorHexadecimalDecimalEstructura(ComponenteTrasparente.ZValueHexadecimal)
        Dim comToRojo As New Conversiones.ColorHexadecimalDecimalEstructura(ComponenteRojo.ZValueHexadecimal)
        Dim comToVerde As New Conversiones.ColorHexadecimalDecimalEstructura(ComponenteVerde.ZValueHexadecimal)
        Dim comToAzul As New Conversiones.ColorHexadecimalDecimalEstructura(ComponenteAzul.ZValueHexadecimal)


        'Obtener Pincel de color
        TextBoxMuestraDeColor.Background = ZColorBrocha

        ' The text is rebuilt as #AARRGGBB from the four two-character channel values. For
        ' example, alpha 255, red 0, green 255 and blue 0 give "#FF00FF00". Setting Text raises
        ' TextBoxColorHexadecimal_TextChanged, which moves the combo selection to match.
        TextBoxColorHexadecimal.Text = $"#{comToTransparencia.ZValueHexadecimalDosCaracteres}{comToRojo.ZValueHexadecimalDosCaracteres}{comToVerde.ZValueHexadecimalDosCaracteres}{comToAzul.ZValueHexadecimalDosCaracteres}"


        ' Raised after the swatch and the text are updated, so listeners that read
        ' ZValorHexadecimalARGB see the new value. Handled stops the channel's own event from
        ' bubbling past this control.
        OnValueChanged()
        e.Handled = True

    End Sub


    ''' <summary>
    ''' Actualiza los componentes de color si se elije un color de la lista desplegable
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ComboBoxNombresColores_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        Dim unaComBo As ComboBox = CType(e.Source, ComboBox)
        Dim colorSeleccionado As UnColor = CType(unaComBo.SelectedItem, UnColor)

        ' The default entry carries no colour. Selecting it leaves the channels as they are, and
        ' TextChanged selects it for unlisted colours without writing anything back.
        If unaComBo.SelectedIndex = campoIndiceColorPorDefectoEnElComboBox Then Return

        ' Only red, green and blue are copied, so alpha keeps its current value. Each assignment
        ' moves a slider, and the hex text is rebuilt once per channel.
        ComponenteRojo.ZValueNumeroDouble = colorSeleccionado.ValorDecimalRojo
        ComponenteVerde.ZValueNumeroDouble = colorSeleccionado.ValorDecimalVerde
        ComponenteAzul.ZValueNumeroDouble = colorSeleccionado.ValorDecimalAzul

        e.Handled = True

    End Sub

    ''' <summary>
    ''' Si el textBox cambia a un color ARGB a la lista de colores desplegables les pasase que fuese ese color
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub TextBoxColorHexadecimal_TextChanged(sender As Object, e As TextChangedEventArgs)

        Dim unTextBox As TextBox = CType(e.Source, TextBox)
        If unTextBox Is Nothing Then Return

        Dim colorHexadecimalARgb As String = unTextBox.Text
        Dim ColorNoEncontrado As Boolean = False
        Dim indice As Integer = -1

        'Si el color ya existe selecciona uno de la lista 
        For Each colorDelCombo As UnColor In ComboBoxNombresColores.Items
            indice += 1
            ' Index 0 is never compared. The comparison ignores case. A match sets
            ' ColorNoEncontrado to True, and only when it stays False is the default entry
            ' selected.
            If indice > 0 Then
                If String.Equals(colorDelCombo.ValorHexadecimalARgb.ToUpper, colorHexadecimalARgb.ToUpper) Then
                    ComboBoxNombresColores.SelectedIndex = indice
                    ColorNoEncontrado = True
                    Exit For
                End If
            End If
        Next

        'Si el color no existe selecciona por defecto
        If Not ColorNoEncontrado Then
            ComboBoxNombresColores.SelectedIndex = campoIndiceColorPorDefectoEnElComboBox
        End If
    End Sub


    ''' <summary>
    ''' Representa el valor hexadecimal ARGB del color
    ''' </summary>
    ''' <returns>Un campo string que refleja el color codificado ARGB en hexadecimal Ej: #FF00FF00</returns>
    Public Property ZValorHexadecimalARGB As String
        Get
            ' Returns "0" while the parts do not exist yet.
            If ComponenteTrasparente Is Nothing Then Return "0"
            If ComponenteRojo Is Nothing Then Return "0"
            If ComponenteVerde Is Nothing Then Return "0"
            If ComponenteAzul Is Nothing Then Return "0"
            If TextBoxColorHexadecimal Is Nothing Then Return "0"

            Return TextBoxColorHexadecimal.Text
        End Get
        Set(value As String)
            ' Null or blank input is ignored and the current colour stays.
            If String.IsNullOrWhiteSpace(value) Then Return

            ' The "#" is optional, so "FF00FF00" and "#FF00FF00" are treated the same.
            If Not value.StartsWith("#") Then
                value = "#" & value   '--->String 
            End If

            Try

                'Pasar el campo de texto "value" a mayúsculas
                value = value.ToUpper

                'Que tenga el tamaño adecuado
                If value.Length = 9 Then

                    '   Conversiones desde el _valorARGB (hexadecimal) al  formato Decimal->byte(entre 0 y 255)
                    Dim comToTransparencia As New Conversiones.ColorHexadecimalDecimalEstructura(value.Substring(1, 2))    'Capa Alfa
                    ' Nine characters means "#" plus eight hex digits: alpha at 1, red at 3, green
                    ' at 5, blue at 7. For example, "#80FF0000" splits into "80", "FF", "00" and
                    ' "00".
                    Dim comToRojo As New Conversiones.ColorHexadecimalDecimalEstructura(value.Substring(3, 2))
                    Dim comToVerde As New Conversiones.ColorHexadecimalDecimalEstructura(value.Substring(5, 2))
                    Dim comToAzul As New Conversiones.ColorHexadecimalDecimalEstructura(value.Substring(7, 2))


                    'cambiar el valor del texto para que todas partes tengan dos digitos
                    value = $"#{comToTransparencia.ZValueHexadecimalDosCaracteres}{comToRojo.ZValueHexadecimalDosCaracteres}{comToVerde.ZValueHexadecimalDosCaracteres}{comToAzul.ZValueHexadecimalDosCaracteres}"

                    'Evitar interpretar valores absurdos 
                    If ComponenteTrasparente Is Nothing Then Return
                    If ComponenteRojo Is Nothing Then Return
                    If ComponenteVerde Is Nothing Then Return
                    If ComponenteVerde Is Nothing Then Return


                    ' Writing each channel's hex text moves its slider and raises that channel's
                    ' ZValueChanged.
                    ComponenteTrasparente.ZValueHexadecimal = comToTransparencia.ZValueHexadecimal    'Solo el numero entre 0 y 255
                    ComponenteRojo.ZValueHexadecimal = comToRojo.ZValueHexadecimal
                    ComponenteVerde.ZValueHexadecimal = comToVerde.ZValueHexadecimal
                    ComponenteAzul.ZValueHexadecimal = comToAzul.ZValueHexadecimal

                    TextBoxMuestraDeColor.Background = ZColorBrocha

                    TextBoxColorHexadecimal.Text = $"#{comToTransparencia.ZValueHexadecimalDosCaracteres}{comToRojo.ZValueHexadecimalDosCaracteres}{comToVerde.ZValueHexadecimalDosCaracteres}{comToAzul.ZValueHexadecimalDosCaracteres}"
                Else
                    ' With the wrong length the message replaces the text and the tooltip, and the
                    ' channels keep their previous values.
                    value = ("Dato Erróneo [Se esperan 9 caracteres ARGB]")
                End If

            Catch ex As Exception
                ' A conversion error is shown in the text box and its tooltip instead of a colour.
                value = ex.Message
            End Try

            ' On success value already holds the normalised text, so this also copies it to the
            ' tooltip.
            TextBoxColorHexadecimal.Text = value
            TextBoxColorHexadecimal.ToolTip = value

        End Set
    End Property

    Public Property ZValorHexadecimalRGB As String
        Get
            ' Built from the red, green and blue channels without alpha, so the colour
            ' "#FF00FF00" is returned as "#00FF00".
            Dim comToRojo As New Conversiones.ColorHexadecimalDecimalEstructura(ComponenteRojo.ZValueHexadecimal)
            Dim comToVerde As New Conversiones.ColorHexadecimalDecimalEstructura(ComponenteVerde.ZValueHexadecimal)
            Dim comToAzul As New Conversiones.ColorHexadecimalDecimalEstructura(ComponenteAzul.ZValueHexadecimal)
            Dim respuesta As String = $"#{comToRojo.ZValueHexadecimalDosCaracteres}{comToVerde.ZValueHexadecimalDosCaracteres}{comToAzul.ZValueHexadecimalDosCaracteres}"

            Return respuesta   '----->  Incluido Formato "#"

        End Get
        Set(value As String)

            If String.IsNullOrWhiteSpace(value) Then Return


            If Not value.StartsWith("#") Then
                value = "#" & value   '--->String 
            End If


            Select Case value.Length
                ' "#RRGGBB" gets an opaque alpha, so "#00FF00" becomes "#FF00FF00". Other lengths
                ' except 9 only show a message.
                Case = 7
                    value = value.Insert(1, "FF")
                    ZValorHexadecimalARGB = value

                Case = 9
                    ZValorHexadecimalARGB = value

                Case Else
                    TextBoxColorHexadecimal.Text = ("Tamaño Erróneo")

            End Select
        End Set
    End Property

    ''' <summary>
    ''' Representa el color que se debe de pintar en el componente o el color que selecciona el usuario
    ''' </summary>
    ''' <returns>un Brush que representa el color que el usuario</returns>
    Public Property ZColorBrocha As Brush
        Get

            ' A new brush is built on every read, so changing the returned brush does not affect
            ' the control.
            Dim brusheNuevo As New SolidColorBrush

            'Recoge el valor decimal de cada componente 
            brusheNuevo.Color = Color.FromArgb(CByte(ComponenteTrasparente.ZValueNumeroDouble), CByte(ComponenteRojo.ZValueNumeroDouble), CByte(ComponenteVerde.ZValueNumeroDouble), CByte(ComponenteAzul.ZValueNumeroDouble))

            Return brusheNuevo

        End Get
        Set(value As Brush)
            ' A SolidColorBrush prints as "#AARRGGBB", nine characters, so its alpha is kept.
            ZValorHexadecimalRGB = value.ToString
        End Set
    End Property

#End Region


    ''' <summary>
    ''' Contructor del controlador
    ''' </summary>
    Public Sub New()

        ' Llamada necesaria al diseñador.
        InitializeComponent()

        'Cargar los colores al combo
        ComboBoxNombresColores.Items.Clear()
        ' Combo indexes follow the order of the collection; the index search in TextChanged relies
        ' on that order.
        Dim collColors = New ColeccionColores
        For Each colorDeLaColeccion As UnColor In collColors
            ComboBoxNombresColores.Items.Add(colorDeLaColeccion)
        Next

        'Seleccionar el primero 
        ComboBoxNombresColores.SelectedIndex = 0


        'Buscar un elemento en el Combo para ser seleccionado como el valor por defecto
        Dim indice As Integer = -1
        For Each colorDelCombo As UnColor In ComboBoxNombresColores.Items
            indice += 1
            ' The default index is the first entry whose English name is "unnamed", ignoring case.
            ' With no such entry it stays 0.
            If colorDelCombo.NombreIngles.ToLower = "unnamed" Then
                campoIndiceColorPorDefectoEnElComboBox = indice
                ComboBoxNombresColores.SelectedIndex = campoIndiceColorPorDefectoEnElComboBox
                Exit For
            End If
        Next

        ' The sliders start at 0, so setting 0 alone would raise no change. Going to 1 and back
        ' forces the red channel to raise ZValueChanged, which fills the swatch and the hex text.
        ComponenteRojo.ZValueNumeroDouble = 1
        ComponenteRojo.ZValueNumeroDouble = 0


    End Sub

End Class
