' Lets the user pick a byte count in one of three ways and writes the outcome into
' TextBoxResultado. The three ways are typing raw bytes, typing an amount with a unit from
' ComboBoxCapacidades, or choosing an entry of ComboBoxTamañosPredefinidos. Every input handler
' calls one of three private routines that rewrite TextBoxResultado, and that box's TextChanged
' handler raises the bubbling ZValueChanged event, so any change to the result notifies ancestor
' elements. Handlers react to their own inputs whichever radio button is checked, so the last
' input touched decides the result. ZValor parses the result text back into bytes, and its setter
' pushes a value into all the inputs.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
Imports Wpf_UC_Libreria_2020

Public Class UC_EligeTamaño

    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    ''' <summary>
    ''' Handlers are stored by the WPF routed-event system under ZValueChangedEventArgs rather than
    ''' in a delegate field, so listeners on ancestor elements also receive the event; it is raised
    ''' through OnValueChanged, not through RaiseEvent.
    ''' </summary>
    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler

        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Registered once for the type with Bubble routing, so the event travels from this control up
    ''' the element tree.
    ''' </summary>
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler),
                                         GetType(UC_EligeTamaño))

    Protected Sub OnValueChanged()
        Me.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub


    Private Sub TextBoxResultado_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TextBoxResultado.TextChanged
        OnValueChanged()
    End Sub

    Private Sub RadioButtonBytes_Checked(sender As Object, e As RoutedEventArgs) Handles RadioButtonBytes.Checked
        RadioButtonBytesChecked()
        e.Handled = True
    End Sub

    Private Sub TextBoxBytes_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TextBoxBytes.TextChanged
        Me.RadioButtonBytesChecked()
        e.Handled = True
    End Sub


    ''' <summary>
    ''' Checked and TextChanged can fire while InitializeComponent is still creating the named
    ''' controls, hence the Nothing guard; the bytes text is copied as typed, with no parsing or
    ''' formatting.
    ''' </summary>
    Private Sub RadioButtonBytesChecked()
        If Me.TextBoxResultado Is Nothing Then Return

        Me.TextBoxResultado.Text = Me.TextBoxBytes.Text
    End Sub

    Private Sub RadioButtonMegas_Checked(sender As Object, e As RoutedEventArgs) Handles RadioButtonMegas.Checked
        Me.RadioButtonMegasChecked()
        e.Handled = True
    End Sub

    Private Sub TextBoxMegas_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TextBoxMegas.TextChanged
        Me.RadioButtonMegasChecked()
        e.Handled = True
    End Sub

    Private Sub ComboBoxCapacidades_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles ComboBoxCapacidades.SelectionChanged
        RadioButtonMegasChecked()
        e.Handled = True
    End Sub

    Private Sub RadioButtonMegasChecked()
        If Me.TextBoxResultado Is Nothing Then Return
        If Me.ComboBoxCapacidades Is Nothing Then Return

        ' An empty amount shows "0" instead of going through the conversion.
        If String.IsNullOrWhiteSpace(Me.TextBoxMegas.Text) Then
            Me.TextBoxResultado.Text = "0"
            Return
        End If


        Dim unidades = CType(Me.ComboBoxCapacidades.SelectedValue, LocalUnidadesCapacidadE)
        Dim resultado As Long
        ' Missing or unparseable amounts arrive as ArgumentException and are shown as "0".
        Try
            resultado = Me.ToBytesNumero(Me.TextBoxMegas.Text, unidades)
        Catch ex As ArgumentException
            Me.TextBoxResultado.Text = "0"
            Return
        End Try
        ' N0 in the current culture adds group separators and no decimals, so 1572864 becomes
        ' [1,572,864] in English or [1.572.864] in Spanish; the ZValor getter strips this
        ' formatting again.
        Me.TextBoxResultado.Text = String.Format(CultureInfo.CurrentCulture, "[{0:N0}]", resultado)
    End Sub

    ''' <summary>
    ''' Parses the amount as a Decimal with the current culture, so fractions are accepted, then
    ''' multiplies by a decimal (1000) or binary (1024) factor. The conversion to Long rounds to the
    ''' nearest integer, ties to even; for example 1.5 MiB gives 1.5 * 1024 * 1024 = 1572864. A
    ''' product outside the Long range raises OverflowException from the conversion, and an unknown
    ''' unit raises InvalidEnumArgumentException.
    ''' </summary>
    Private Function ToBytesNumero(pcantidad As String, punidad As LocalUnidadesCapacidadE) As Long

        If String.IsNullOrWhiteSpace(pcantidad) Then Throw New ArgumentException("Falta la cantidad")

        Dim numero As Decimal
        If decimal.TryParse(pcantidad, numero) = False Then
            Throw New ArgumentException($"El numero no esta bien formado. Contiene caracteres no numéricos")
        End If

        Dim resultado As Long

        Select Case punidad
            Case LocalUnidadesCapacidadE.Byte
                ' Byte amounts are converted implicitly, so fractional input is rounded too: 2.5
                ' becomes 2.
                resultado = numero
            Case LocalUnidadesCapacidadE.KB
                resultado = CType(numero * 1000, Long)
            Case LocalUnidadesCapacidadE.KiB
                resultado = CType(numero * 1024, Long)
            Case LocalUnidadesCapacidadE.MB
                resultado = CType(numero * 1000 * 1000, Long)
            Case LocalUnidadesCapacidadE.MiB
                resultado = CType(numero * 1024 * 1024, Long)
            Case LocalUnidadesCapacidadE.GB
                resultado = CType(numero * 1000 * 1000 * 1000, Long)
            Case LocalUnidadesCapacidadE.GiB
                resultado = CType(numero * 1024 * 1024 * 1024, Long)
            Case Else
                Throw New System.ComponentModel.InvalidEnumArgumentException
        End Select

        Return resultado
    End Function

    Private Sub RadioButtonPredefinidos_Checked(sender As Object, e As RoutedEventArgs) Handles _
        RadioButtonPredefinidos.Checked
        Me.RadioButtonPredefinidosChecked()
        e.Handled = True
    End Sub

    Private Sub ComboBoxTamañosPredefinidos_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles ComboBoxTamañosPredefinidos.SelectionChanged
        RadioButtonPredefinidosChecked()
        e.Handled = True
    End Sub


    Private Sub RadioButtonPredefinidosChecked()
        If Me.TextBoxResultado Is Nothing Then Return
        If Me.ComboBoxCapacidades Is Nothing Then Return

        ' SelectedItem is Nothing when no entry is selected, and the result is then left
        ' untouched.
        Dim seleccionado As TamañoPredefinido = CType(Me.ComboBoxTamañosPredefinidos.SelectedItem, TamañoPredefinido)
        If seleccionado Is Nothing Then Return

        Dim unidades As LocalUnidadesCapacidadE = seleccionado.Unidad

        Dim cantidad As String = seleccionado.Cantidad
        ' The "0" entry is written as a plain "0", without the brackets the other results get.
        If cantidad = "0" Then
            Me.TextBoxResultado.Text = "0"
            Return
        End If

        Dim resultado = Me.ToBytesNumero(cantidad, unidades)
        Me.TextBoxResultado.Text = String.Format(CultureInfo.CurrentCulture, "[{0:N0}]", resultado)

    End Sub

    ''' <summary>
    ''' The getter reads bytes back from TextBoxResultado: it trims the text, drops one leading "["
    ''' and one trailing "]", removes every "." so Spanish group separators vanish, then parses the
    ''' rest as a Double. Any failure yields 0.
    ''' </summary>
    Public Property ZValor As Double
        Get
            If Me.TextBoxResultado Is Nothing Then Return 0
            If String.IsNullOrWhiteSpace(Me.TextBoxResultado.Text) Then Return 0

            Dim resultado As Double  'En bytes 
            Try
                Dim texto As String = Me.TextBoxResultado.Text
                texto = texto.Trim()

                If texto.StartsWith("[") Then
                    texto = texto.Remove(0, 1)
                End If

                If texto.EndsWith("]") Then
                    texto = texto.Remove(texto.Length - 1)
                End If

                ' Cuando aparece separador decimal no seria quitar el punto y si quizá transformalo 
                ' por la coma decimal, pero asi de momento lo tengo que solo funciona para nú enteros y los separaodres
                ' de miles
                texto = texto.Replace(".", "")

                Dim bytes As Double = Double.Parse(texto)
                resultado = bytes

            Catch ex As Exception
                resultado = 0

            End Try

            Return resultado
        End Get

        Set
            ' Formatting with N0 rounds the value to whole bytes for display.
            Me.TextBoxResultado.Text = String.Format(CultureInfo.CurrentCulture, "[{0:N0}]", value)

            Dim buscado As TamañoPredefinido = TamañoPredefinido.Parse(value)

            ' These assignments fire the SelectionChanged and TextChanged handlers, which rewrite
            ' TextBoxResultado again; when the TextBoxBytes text changes, its handler runs last
            ' and leaves the unformatted value.ToString() as the result.
            Me.ComboBoxCapacidades.SelectedValue = buscado.Unidad
            Me.TextBoxMegas.Text = buscado.Cantidad.ToString()
            Me.TextBoxBytes.Text = value.ToString()

        End Set
    End Property

    ''' <summary>
    ''' Unchecks all three modes and restores the default selections. Those selection changes and
    ''' the clears fire the input handlers, which can write "0" into the result, so TextBoxResultado
    ''' is cleared last to end up empty.
    ''' </summary>
    Public Sub ZReset()
        Me.RadioButtonBytes.IsChecked = False
        Me.RadioButtonMegas.IsChecked = False
        Me.RadioButtonPredefinidos.IsChecked = False

        Me.ComboBoxCapacidades.SelectedIndex = 3
        Me.ComboBoxTamañosPredefinidos.SelectedIndex = 0

        Me.TextBoxBytes.Clear()
        Me.TextBoxMegas.Clear()
        Me.TextBoxResultado.Clear()
    End Sub

End Class
