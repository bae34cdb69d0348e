Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports Dll_Wpf_UC_Libreria_2020.Util


''' <summary>
''' One ARGB channel: a 0–255 slider, a hex text box, and a label that shows the decimal value on
''' the channel's colour.
''' </summary>
Friend Class Uc_Wpf_UnComponenteDeColor

#Region "Entradas-Salidas del componente"
    Public Enum EColoresRgb
        '''' <summary>Opacidad que se aproveche para saber si basta con un 50% hace transparente los colores que active </summary>
        Trasparencia
        '''' <summary>Cantidad de color rojo</summary>
        Rojo
        '''' <summary>Cantidad de color verde</summary>
        Verde
        '''' <summary>Cantidad de color azul</summary>
        Azul
    End Enum

    ''' <summary>
    ''' When False, a change is already being applied. This stops the text handler and the slider
    ''' handler from calling each other.
    ''' </summary>
    Private semaforoPuedoEjecutarEventoTextChanged As Boolean = True

    ''' <summary>
    ''' Registra el evento enrutado que se lanza cuando cambia el color
    ''' </summary>
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_UnComponenteDeColor))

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
    ''' el color es base
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub TextBoxHexadecimal_TextChanged(sender As Object, e As TextChangedEventArgs)

        '   Si los campos no estan disponibles return
        If TextBoxHexadecimal Is Nothing Then Return
        If TextBoxHexadecimal Is Nothing Then Return
        If Uc_ScrollBar Is Nothing Then Return
        If Not semaforoPuedoEjecutarEventoTextChanged Then Return

        ' Cleared before the writes below, so setting Uc_ScrollBar.Value does not make the slider
        ' handler write the text again.
        semaforoPuedoEjecutarEventoTextChanged = False

        '   Convertir el texto hexadecimal
        Dim retonoConversiones As New Conversiones.ColorHexadecimalDecimalEstructura(TextBoxHexadecimal.Text)

        '   Actualizar la etiqueta TextBoxHexadecimal                            
        TextBoxHexadecimal.Text = retonoConversiones.ZValueHexadecimal

        '   Actualizar el testigo de color
        TextBoxTestigoColor.Text = retonoConversiones.ZValueNumeroDouble

        '   Actualizar el TooPil
        TextBoxHexadecimal.ToolTip = retonoConversiones.ZMensajeToolTip

        '   Actualizar el ScrollBar
        Uc_ScrollBar.Value = retonoConversiones.ZValueNumeroDouble

        OnValueChanged()
        e.Handled = True
        semaforoPuedoEjecutarEventoTextChanged = True


    End Sub

    ''' <summary>
    ''' Transmite un evento por si el color del componente cambia
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Uc_ScrollBar_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))

        If TextBoxHexadecimal Is Nothing Then Return
        ' False means the text handler moved the slider, so the text is left alone.
        If Not semaforoPuedoEjecutarEventoTextChanged Then Return

        'Recoger el valor numero del ScrollBarVertical
        'Siempre tiene que estar dentro del rango los componentes de un color 
        'Entre cero y 255
        Dim textoAnterior As String = TextBoxHexadecimal.Text
        Using miConversorDeControlNumericoWpfAHexadecimal As New Conversiones.DecimalToHexadecimalConverter()
            ' Kept between 0 and 255 before conversion; 300 would become 255.
            Dim miColor As Decimal = CDec(Uc_ScrollBar.Value)
            If miColor < 0 Then
                miColor = Decimal.Zero
            End If
            If miColor > 255 Then
                miColor = CDec(255)
            End If
            ' The flag is True here, so the text handler runs too when the text changes: it updates
            ' the label and tooltip and raises ZValueChanged. Below it is raised only if the text stayed.
            TextBoxHexadecimal.Text = miConversorDeControlNumericoWpfAHexadecimal.Convert(miColor)

        End Using


        If TextBoxHexadecimal.Text = textoAnterior Then OnValueChanged()
        semaforoPuedoEjecutarEventoTextChanged = True
        e.Handled = True

    End Sub



    Public Property ZColorTestigo As EColoresRgb
        Get
            ' The channel is read back from the label background. Any colour other than blue, red
            ' or green counts as Trasparencia.
            Dim brochaTestigo As SolidColorBrush = TryCast(TextBoxTestigoColor.Background, SolidColorBrush)
            If brochaTestigo IsNot Nothing Then
                If brochaTestigo.Color = Colors.Blue Then Return EColoresRgb.Azul
                If brochaTestigo.Color = Colors.Red Then Return EColoresRgb.Rojo
                If brochaTestigo.Color = Colors.Green Then Return EColoresRgb.Verde
            End If
            Return EColoresRgb.Trasparencia
        End Get
        Set(value As EColoresRgb)

            Dim miColorBase As Color
            Dim miColorBrocha As SolidColorBrush

            Select Case value
                Case EColoresRgb.Azul
                    miColorBase = Colors.Blue
                    miColorBrocha = New SolidColorBrush(miColorBase)
                    'Cambia el fondo del la barra
                    TextBoxTestigoColor.Background = miColorBrocha
                    'Cambia el color del texto del testigo
                    miColorBrocha = New SolidColorBrush(Colors.Yellow)
                    TextBoxTestigoColor.Foreground = miColorBrocha

                Case EColoresRgb.Rojo
                    miColorBase = Colors.Red
                    miColorBrocha = New SolidColorBrush(miColorBase)
                    TextBoxTestigoColor.Background = miColorBrocha

                    miColorBrocha = New SolidColorBrush(Colors.Black)
                    TextBoxTestigoColor.Foreground = miColorBrocha

                Case EColoresRgb.Verde
                    miColorBase = Colors.Green
                    miColorBrocha = New SolidColorBrush(miColorBase)
                    TextBoxTestigoColor.Background = miColorBrocha

                    miColorBrocha = New SolidColorBrush(Colors.Azure)
                    TextBoxTestigoColor.Foreground = miColorBrocha

                Case Else
                    ' The alpha case also sets the slider to 255, fully opaque.
                    ZValueNumeroDouble = CDec(255)
                    miColorBrocha = SystemColors.ControlBrush
                    TextBoxTestigoColor.Background = miColorBrocha
                    miColorBrocha = New SolidColorBrush(Colors.Black)
                    TextBoxTestigoColor.Foreground = miColorBrocha
            End Select


        End Set
    End Property

    Public Property ZValueNumeroDouble As Double
        Get
            Return Uc_ScrollBar.Value
        End Get
        Set
            ' The ScrollBar keeps Value between its Minimum 0 and Maximum 255.
            Uc_ScrollBar.Value = Value
        End Set

    End Property

    Public Property ZValueHexadecimal As String
        Get
            Return TextBoxHexadecimal.Text
        End Get
        Set(value As String)
            TextBoxHexadecimal.Text = value
        End Set
    End Property

#End Region


    Public Sub New()

        ' Llamada necesaria al diseñador.
        InitializeComponent()

        ' The text is set first. Its TextChanged fills the label and raises ZValueChanged during
        ' construction, while the slider is already 0 and raises nothing.
        TextBoxHexadecimal.Text = "0"
        Uc_ScrollBar.Value = CDbl(0)
        TextBoxTestigoColor.Text = "0"


    End Sub

End Class
