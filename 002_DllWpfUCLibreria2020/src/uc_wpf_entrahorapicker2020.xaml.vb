' A WPF time-entry control that holds hour, minute and second as three integer fields and shows
' them in three text boxes. Up and down buttons step one field with wraparound. Typed text is
' parsed back into the fields. The Z-prefixed properties replace out-of-range values before
' storing them. Button clicks and property setters end in EscribirLaHora, which rewrites all three
' boxes as two-digit text and raises ZTextChanged.
Imports System.Windows
Imports System.Windows.Controls

<Serializable()>
Friend Class UC_Wpf_EntraHoraPicker2020
    ' control diseñado para el ingreso de horas sin milisegundos


    Private campoHora As Integer
    ''' <summary>
    ''' Together with campoHora, these fields hold the time that the text boxes only display; the
    ''' constructor, handlers and setters keep minute and second within 0 to 59.
    ''' </summary>
    Private campoMinuto As Integer
    Private campoSegundo As Integer

    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' La hora actual (coja la del sistema)
        Dim ahora As DateTime = DateTime.Now
        Me.campoHora = ahora.Hour
        Me.campoMinuto = ahora.Minute
        Me.campoSegundo = ahora.Second

        ' Runs after InitializeComponent so that the three text boxes exist when the initial time
        ' is written into them.
        Me.EscribirLaHora()
    End Sub

    ''' <summary>
    ''' Keeps the event's subscribers out of serialization of the control.
    ''' </summary>
    <NonSerialized()>
    Public Event ZTextChanged As EventHandler(Of EventArgs)

    ''' <summary>
    ''' Passes the caller's sender and TextChangedEventArgs through unchanged, whereas the
    ''' parameterless overload reports this control as sender with empty args.
    ''' </summary>
    Protected Sub OnTextChanged(sender As Object, e As TextChangedEventArgs)
        RaiseEvent ZTextChanged(sender, e)
    End Sub

    Protected Sub OnTextChanged()
        RaiseEvent ZTextChanged(Me, New EventArgs)
    End Sub

    Private Sub TextBoxHora_TextChanged(sender As Object, e As TextChangedEventArgs)
        Dim valor As Integer
        ' Text that does not parse, such as an empty box or letters, leaves the field unchanged
        ' and raises nothing.
        If Integer.TryParse(Me.TextBoxHora.Text, valor) Then
            If valor >= 0 AndAlso valor <= 23 Then
                Me.campoHora = valor
                Me.OnTextChanged()
            Else
                ' An out-of-range number goes through the ZHora setter, which stores 0 and
                ' rewrites the boxes, so typing 25 shows "00".
                Me.ZHora = valor
            End If
        End If
    End Sub

    Private Sub TextBoxMinuto_TextChanged(sender As Object, e As TextChangedEventArgs)
        Dim valor As Integer
        If Integer.TryParse(Me.TextBoxMinuto.Text, valor) Then
            If valor >= 0 AndAlso valor <= 59 Then
                Me.campoMinuto = valor
                Me.OnTextChanged()
            Else
                ' As with hours, 75 becomes 0 and the boxes are rewritten.
                Me.ZMinuto = valor
            End If
        End If
    End Sub

    Private Sub TextBoxSegundo_TextChanged(sender As Object, e As TextChangedEventArgs)
        Dim valor As Integer
        If Integer.TryParse(Me.TextBoxSegundo.Text, valor) Then
            If valor >= 0 AndAlso valor <= 59 Then
                Me.campoSegundo = valor
                Me.OnTextChanged()
            Else
                Me.ZSegundo = valor
            End If
        End If
    End Sub

    Private Sub ButtonHoraArriba_Click(sender As Object, e As Windows.RoutedEventArgs)
        Me.campoHora += 1
        ' Wraps around, so stepping up from 23 gives 0.
        If Me.campoHora > 23 Then
            Me.campoHora = 0
        End If
        Me.EscribirLaHora()
        ' Marks the routed click as handled so it does not bubble to parent elements.
        e.Handled = True
    End Sub

    Private Sub ButtonHoraAbajo_Click(sender As Object, e As Windows.RoutedEventArgs)
        Me.campoHora -= 1
        ' Wraps around, so stepping down from 0 gives 23.
        If Me.campoHora < 0 Then
            Me.campoHora = 23
        End If
        Me.EscribirLaHora()
        e.Handled = True
    End Sub

    Private Sub ButtonMinutoArriba_Click(sender As Object, e As Windows.RoutedEventArgs)
        Me.campoMinuto += 1
        If Me.campoMinuto > 59 Then
            Me.campoMinuto = 0
        End If
        Me.EscribirLaHora()
        e.Handled = True
    End Sub

    Private Sub ButtonMinutoAbajo_Click(sender As Object, e As Windows.RoutedEventArgs)
        Me.campoMinuto -= 1
        If Me.campoMinuto < 0 Then
            Me.campoMinuto = 59
        End If
        Me.EscribirLaHora()
        e.Handled = True
    End Sub

    Private Sub ButtonSegundoArriba_Click(sender As Object, e As Windows.RoutedEventArgs)
        Me.campoSegundo += 1
        If Me.campoSegundo > 59 Then
            Me.campoSegundo = 0
        End If
        Me.EscribirLaHora()
        e.Handled = True
    End Sub

    Private Sub ButtonSegundoAbajo_Click(sender As Object, e As Windows.RoutedEventArgs)
        Me.campoSegundo -= 1
        If Me.campoSegundo < 0 Then
            Me.campoSegundo = 59
        End If
        Me.EscribirLaHora()
        e.Handled = True
    End Sub

    Private Sub EscribirLaHora()
        ' The boxes can be Nothing if this runs before InitializeComponent has created them; then
        ' nothing is written and no event is raised.
        If Not IsNothing(Me.TextBoxHora) Then
            If Not IsNothing(Me.TextBoxMinuto) Then
                If Not IsNothing(Me.TextBoxSegundo) Then
                    ' The alignment and "00" format pad to two digits, so 7 is written as "07".
                    Me.TextBoxHora.Text = $"{Me.campoHora,2:00}"
                    Me.TextBoxMinuto.Text = $"{Me.campoMinuto,2:00}"
                    Me.TextBoxSegundo.Text = $"{Me.campoSegundo,2:00}"
                    Me.OnTextChanged()
                End If
            End If
        End If
    End Sub

    Public Property ZHora() As Integer
        Get
            Return Me.campoHora
        End Get
        Set(ByVal value As Integer)
            ' Values below 0 and above 23 both become 0 rather than the nearest limit, so -3 and
            ' 30 each store 0.
            If value < 0 Then
                value = 0
            End If
            If value > 23 Then
                value = 0
            End If
            Me.campoHora = value
            Me.EscribirLaHora()
        End Set
    End Property

    Public Property ZMinuto() As Integer
        Get
            Return Me.campoMinuto
        End Get
        Set(ByVal value As Integer)
            If value < 0 Then
                value = 0
            End If
            If value > 59 Then
                value = 0
            End If
            Me.campoMinuto = value
            Me.EscribirLaHora()
        End Set
    End Property


    Public Property ZSegundo() As Integer
        Get
            Return Me.campoSegundo
        End Get
        Set(ByVal value As Integer)
            If value < 0 Then
                value = 0
            End If
            If value > 59 Then
                value = 0
            End If
            Me.campoSegundo = value
            Me.EscribirLaHora()
        End Set
    End Property


    Public Property ZDateTime() As DateTime
        Get
            Dim hoy As DateTime = DateTime.Today
            ' Combines today's date with the stored time, with milliseconds always zero.
            Dim d As New DateTime(hoy.Year, hoy.Month, hoy.Day, Me.campoHora, Me.campoMinuto, Me.campoSegundo)
            Return (d)
        End Get
        Set(ByVal value As DateTime)
            ' Only the time of day is kept; the date part and milliseconds of the value are
            ' discarded.
            Me.campoHora = value.Hour
            Me.campoMinuto = value.Minute
            Me.campoSegundo = value.Second
            Me.EscribirLaHora()
        End Set
    End Property

    Public Overrides Function ToString() As String
        ' Produces hh:mm:ss, so hour 9, minute 5, second 3 gives "09:05:03".
        Return $"{Me.campoHora,2:00}:{Me.campoMinuto,2:00}:{Me.campoSegundo,2:00}"
    End Function

End Class
