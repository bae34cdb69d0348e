Imports System.Windows.Controls
Imports System.Windows

''' <summary>
''' Lógica de interacción para UC_PideUnTamañoBytes.xaml
''' </summary>
Partial Friend Class UC_PideUnTamañoBytes

    Private Const ZERO_LONG As Long = 0

    ''' <summary>
    ''' The event bubbles, so any ancestor element can handle ZValueChanged.
    ''' </summary>
    Private Shared ReadOnly ValueChangedEvent As RoutedEvent =
                        EventManager.RegisterRoutedEvent("ZValueChanged",
                                                         RoutingStrategy.Bubble,
                                                         GetType(RoutedEventHandler),
                                                         GetType(UC_PideUnTamañoBytes))

    Sub New()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ValueChangedEvent, value)
        End AddHandler

        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ValueChangedEvent, value)
        End RemoveHandler

        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnValueChanged()
        Dim args As New RoutedEventArgs(ValueChangedEvent)
        MyBase.RaiseEvent(args)

    End Sub


    ''' <summary>
    ''' Esta propiedad a la escritura el valor del texto a escribir en la cabecera del control
    ''' </summary>
    ''' <value>valor</value>
    Public Property ZTextoCabecera As String
        Get
            If GroupBoxTextoCabecera Is Nothing = True Then Return String.Empty
            Return GroupBoxTextoCabecera.Header
        End Get
        Set(valor As String)
            GroupBoxTextoCabecera.Header = valor
        End Set
    End Property

    Private campoValor As Long

    ''' <summary>
    ''' Puede ser usado tanto en modo lectura como escritura, de modo que si hacemos una escritura en este valor
    ''' ese valor será precargado en el control,si hacemos una lectura, será devuelto este valor ,independientemente
    ''' del tamaño ,Kb,Mb,Gb. 
    ''' NOTA: Por "defecto" se pondrá el tamaño de bytes
    ''' NOTA:Si el valor asignado error <=0 o cualquier otra excepción se pone a cero el campo
    ''' </summary>
    ''' <returns></returns>
    Public Property ZValor As Long
        Get
            Return campoValor
        End Get
        Set(valor As Long)
            ' Bytes is selected before the text is written, so the assigned number is read as
            ' bytes. Both steps can raise ZValueChanged.
            radioButtonBytes.IsChecked = True
            ' If the text already equals valor, TextChanged does not fire, and only this
            ' assignment updates the field.
            campoValor = valor   'Almacenamos el último valor asignado
            TextBoxTamaño.Text = valor      'Cargamos el valor asignada en modo Bytes
        End Set
    End Property

    Private WriteOnly Property SetCampoValor As Long
        Set(valor As Long)
            campoValor = valor
            ' The event is raised on every assignment, even when the value is unchanged.
            OnValueChanged()
        End Set
    End Property


    Friend Sub ZReset()

        ' Setting "0" triggers a recalculation that stores 0 and raises ZValueChanged, but
        ' only if the text was not already "0".
        Me.TextBoxTamaño.Text = "0"

    End Sub

    Public ReadOnly Property ZText As String
        Get
            Return TextBoxTamaño.Text
        End Get
    End Property


    ''' <summary>
    ''' Está chequeado
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property RadioButtonBytesIsCheched As Boolean
        Get
            ' Checked handlers can run while other named controls are still unassigned, so
            ' Nothing reads as unchecked.
            If radioButtonBytes Is Nothing = True Then Return False
            Return radioButtonBytes.IsChecked
        End Get
    End Property

    ''' <summary>
    ''' Está chequeado
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property RadioButtonKiloBIsCheched As Boolean
        Get
            If radioButtonKiloB Is Nothing = True Then Return False
            Return radioButtonKiloB.IsChecked
        End Get
    End Property


    ''' <summary>
    ''' Está chequeado
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property RadioButtonMegaBIsCheched As Boolean
        Get
            If radioButtonMegaB Is Nothing = True Then Return False
            Return radioButtonMegaB.IsChecked
        End Get
    End Property


    ''' <summary>
    ''' Está chequeado
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property RadioButtonGigaBIsCheched As Boolean
        Get
            If radioButtonGigaB Is Nothing = True Then Return False
            Return radioButtonGigaB.IsChecked
        End Get
    End Property

#Region "Manejo de los eventos de los RadioButon y del Textbox "

    Private Sub RadioButtonBytes_Checked(sender As Object, e As RoutedEventArgs) Handles radioButtonBytes.Checked
        If radioButtonBytes Is Nothing = True Then Exit Sub
        AccionOperacionCalculoValor()
        ' Marking the event handled keeps the inner Checked and TextChanged from bubbling to
        ' the host, which then sees only ZValueChanged.
        e.Handled = True
    End Sub

    Private Sub RadioButtonKiloB_Checked(sender As Object, e As RoutedEventArgs) Handles radioButtonKiloB.Checked
        If radioButtonKiloB Is Nothing = True Then Exit Sub
        AccionOperacionCalculoValor()
        e.Handled = True
    End Sub

    Private Sub RadioButtonMegaB_Checked(sender As Object, e As RoutedEventArgs) Handles radioButtonMegaB.Checked
        If radioButtonMegaB Is Nothing = True Then Exit Sub

        AccionOperacionCalculoValor()
        e.Handled = True
    End Sub

    Private Sub RadioButtonGigaB_Checked(sender As Object, e As RoutedEventArgs) Handles radioButtonGigaB.Checked
        If radioButtonGigaB Is Nothing = True Then Exit Sub

        AccionOperacionCalculoValor()
        e.Handled = True
    End Sub

    Private Sub TextBoxTamaño_TextChanged(sender As Object, e As RoutedEventArgs) Handles TextBoxTamaño.TextChanged
        ' TextBox Text="0" is applied during InitializeComponent, before the radio buttons
        ' exist, so TextChanged can arrive while they are still Nothing.
        If radioButtonBytes Is Nothing = True Then Exit Sub
        If Me.TextBoxTamaño Is Nothing = True Then Exit Sub

        AccionOperacionCalculoValor()
        e.Handled = True

    End Sub

    Private Sub AccionOperacionCalculoValor()

        If radioButtonBytes Is Nothing = True Then Exit Sub

        Dim valorEnBytes As Long = CalculoValorEnBytes()
        If valorEnBytes <= ZERO_LONG Then
            ' A zero or negative result falls back to Bytes and is stored as zero. Checking Bytes raises Checked only when it was not
            ' already checked, and that runs this calculation again.
            radioButtonBytes.IsChecked = True
            SetCampoValor = ZERO_LONG
        Else
            SetCampoValor = valorEnBytes
        End If


    End Sub

    ''' <summary>
    ''' Obtiene el valor multiplicador en función del RadioButton que está Chequeado.
    ''' Devuelve como Valor:1073741824(Gb) Ó 1048576(Mb) Ó 1024(Kb) Ó 1(Bytes)
    ''' NOTA:Los valores individuales ,no pueden ser >0 porque el control es inicializado siempre con 0
    ''' siendo el valor Bytes quien por defecto comienza activo 
    ''' </summary>
    ''' <returns></returns>
    Private Function CalculoValorMultilicador() As Long

        'Dando dados de que por defecto y durante el diseño son siempre marcado el RadioButonBytes-> el 1 siempre<1
        Dim valor As Long = 0

        ' Bytes is tested last, so it wins if several units report checked. If none is checked
        ' the multiplier stays 0, and the text is not parsed.
        If RadioButtonGigaBIsCheched = True Then valor = 1_073_741_824

        If RadioButtonMegaBIsCheched = True Then valor = 1_048_576

        If RadioButtonKiloBIsCheched = True Then valor = 1024

        'Siempre por defecto se marcará si no se chequean los otros
        If RadioButtonBytesIsCheched = True Then valor = 1

        Return valor

    End Function

    ''' <summary>
    ''' Obtiene los Bytes del valor obtenidos por el Textbox del control, en caso de que el valor sea 0 <=0
    ''' se pondrá a cero dico valor ,tanto en la ventana asociada ,como internamente.
    ''' Se puede dar el caso de requerir un valor en GB y que al multiplicarlo desborde un Entero
    ''' de 8 bytes ,con lo cual ponemos en el tooltip de la Ventana el mensaje .
    ''' </summary>
    ''' <returns></returns>
    Private Function CalculoValorEnBytes() As Long

        Dim valorEnBytes As Long = 0
        Dim multiplicador As Long = CalculoValorMultilicador()

        If multiplicador > ZERO_LONG Then

            If TextBoxTamaño Is Nothing = False Then

                Try

                    ' Blank text counts as 0 and leaves the tooltip as it was.
                    If String.IsNullOrWhiteSpace(TextBoxTamaño.Text) = True Then Return 0

                    ' The text must be a whole number in the current culture. Decimals or
                    ' thousands separators throw FormatException, which the general catch
                    ' turns into 0.
                    Dim valor As Long = Convert.ToInt64(TextBoxTamaño.Text, Globalization.CultureInfo.CurrentCulture)

                    ' Long multiplication overflows here before any wrap. For example, 5 with
                    ' Mb gives 5 × 1,048,576 = 5,242,880 bytes, but 9,000,000,000 with Gb
                    ' exceeds Long.MaxValue.
                    valorEnBytes = valor * multiplicador

                    TextBoxTamaño.ToolTip = $"El valor que devolverá este control es de [{valorEnBytes}] Bytes"

                Catch exOverFlow As OverflowException
                    ' Writing "0" fires TextChanged, which recalculates and sets the tooltip.
                    ' The error tooltip is set after that, so it is the one left showing.
                    TextBoxTamaño.Text = "0"
                    valorEnBytes = 0
                    TextBoxTamaño.ToolTip = "[OverflowException] - Error por desbordamiento "

                Catch ex As Exception
                    TextBoxTamaño.Text = "0"
                    valorEnBytes = 0
                    TextBoxTamaño.ToolTip = $"[Exception] - {ex.Message} "

                End Try

            End If

        End If

        Return valorEnBytes

    End Function


#End Region

End Class
