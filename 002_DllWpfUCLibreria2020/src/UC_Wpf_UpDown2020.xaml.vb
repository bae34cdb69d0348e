' Implements an integer spinner around the text box textBoxNumero, with the current number held in
' the ZValue dependency property and limited by ZMinimum and ZMaximum. Typing flows from
' Value_TextChanged through the private ZText setter, which converts only text that passes
' Validate. ZValue's change callback then writes the number back into the box. The mouse wheel and
' the up/down commands step the value by one inside the limits and raise ZValueChanged plus
' ZIncreaseClicked or ZDecreaseClicked. Validate builds a ValidationResult with a message, and the
' parameterless IsValid also colours the box and sets the tooltip.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Public Class UC_Wpf_UpDown2020
    Inherits UserControl


#Region "RECUPERACION PROPIEDADES MOUSEWHEEL EVENTOS"

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' An invalid edit is ignored by the ZText setter, so ZValue keeps its last good number while
    ''' the box still shows what the user typed.
    ''' </summary>
    Private Sub Value_TextChanged(sender As Object, e As TextChangedEventArgs)
        Dim textbox As TextBox = TryCast(sender, TextBox)

        Me.ZText = textbox.Text
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The wheel does nothing while the text is empty, non-numeric or out of range. Each wheel
    ''' event moves the value by exactly one, whatever the size of Delta.
    ''' </summary>
    Private Sub Value_MouseWheel(sender As Object, e As MouseWheelEventArgs) Handles Me.MouseWheel
        If Not Me.IsValid(Me.textBoxNumero.Text) Then
            Return
        End If

        '-- van sumando o restando según "e" valga positivo o negativo
        If (e.Delta > 0) Then
            Me.SumarUnaUnidad()
        End If

        If (e.Delta < 0) Then
            Me.RestarUnaUnidad()
        End If

        ' Marking it handled stops the wheel event from bubbling on to parents, so an enclosing
        ' scroll viewer does not scroll as well.
        e.Handled = True
    End Sub
#End Region

#Region "ELEVACION Y GESTION EVENTOS"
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
    ''' Bubble strategy lets any ancestor listen for value changes of every spinner inside it.
    ''' </summary>
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_Wpf_UpDown2020))
    '---
    Protected Sub OnValueChanged()
        Dim args As New RoutedEventArgs(Me.ZValueChangedEventArgs)
        Me.RaiseEvent(args)
    End Sub

    '-----------------------------
    Public Custom Event ZIncreaseClicked As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZIncreaseClickedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZIncreaseClickedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)

        End RaiseEvent
    End Event

    Private Shared ReadOnly ZIncreaseClickedEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZIncreaseClicked", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_Wpf_UpDown2020))
    '---
    Protected Sub OnIncreaseClicked()
        Dim args As New RoutedEventArgs(Me.ZIncreaseClickedEventArgs)
        Me.RaiseEvent(args)
    End Sub

    '-----------------------------

    Public Custom Event ZDecreaseClicked As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZDecreaseClickedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZDecreaseClickedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)

        End RaiseEvent
    End Event
    Private Shared ReadOnly ZDecreaseClickedEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZDecreaseClicked", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_Wpf_UpDown2020))
    '---
    Protected Sub OnDecreaseClicked()
        Dim args As New RoutedEventArgs(Me.ZDecreaseClickedEventArgs)
        Me.RaiseEvent(args)
    End Sub
#End Region

#Region "PROPIEDADES DEPENDENCIA"
    ''' <summary>
    ''' The getter formats ZValue rather than returning the raw box text, and gives an empty string
    ''' before the text box exists. With limits 0..10, setting "7" makes ZValue 7, while "abc", ""
    ''' or "15" leave ZValue unchanged.
    ''' </summary>
    Private Property ZText As String
        Get
            Return If(Me.textBoxNumero Is Nothing, String.Empty, Me.ZValue.ToString())
        End Get
        Set(value As String)
            If Not Me.IsValid(value) Then
                Return
            End If

            ' Validate has already confirmed with Integer.TryParse that the text parses as an
            ' Integer within the limits.
            Me.ZValue = Convert.ToInt32(value)
        End Set
    End Property

    ''' <summary>
    ''' The setter raises ZValueChanged every time it runs, even when the new value equals the old
    ''' one. Values set through a binding or by calling SetValue directly skip this setter, so they
    ''' do not raise the event.
    ''' </summary>
    Public Property ZValue As Integer
        Get
            Return CInt(GetValue(ZValueProperty))
        End Get
        Set(value As Integer)
            SetValue(ZValueProperty, value)
            OnValueChanged()
        End Set
    End Property


    ''' <summary>
    ''' The default is 0. The callback runs only when the stored value actually changes, so writing
    ''' the text back cannot loop forever: the resulting TextChanged sets the same number, and the
    ''' property does not notify again.
    ''' </summary>
    Public Shared ReadOnly ZValueProperty As DependencyProperty =
        DependencyProperty.Register("ZValue", GetType(System.Int32), GetType(UC_Wpf_UpDown2020), New PropertyMetadata(0, AddressOf OnSomeTextPropertyChanged))

    Private Shared Sub OnSomeTextPropertyChanged(target As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim control As UC_Wpf_UpDown2020 = TryCast(target, UC_Wpf_UpDown2020)
        ' Replaces whatever was typed with the canonical form of the number. For example, typing
        ' "007" becomes "7".
        control.textBoxNumero.Text = e.NewValue.ToString()
    End Sub

    Public Property ZMinimum As Integer
        Get
            Return CType(Me.GetValue(ZMinimumProperty), System.Int32)
        End Get
        Set(value As Integer)
            Me.SetValue(ZMinimumProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Integer.MinValue as the default means there is effectively no lower limit until the host
    ''' sets one. ZMaximum below works the same way with Integer.MaxValue.
    ''' </summary>
    Public Shared ReadOnly ZMinimumProperty As DependencyProperty =
        DependencyProperty.Register("ZMinimum", GetType(System.Int32), GetType(UC_Wpf_UpDown2020),
                                    New UIPropertyMetadata(Integer.MinValue))

    Public Property ZMaximum As Integer
        Get
            Return CType(Me.GetValue(ZMaximumProperty), System.Int32)
        End Get
        Set(value As Integer)
            Me.SetValue(ZMaximumProperty, value)
        End Set
    End Property

    Public Shared ReadOnly ZMaximumProperty As DependencyProperty =
        DependencyProperty.Register("ZMaximum", GetType(System.Int32), GetType(UC_Wpf_UpDown2020),
                                    New UIPropertyMetadata(Integer.MaxValue))
#End Region

#Region "METODOS RELACIONADOS CON SUBIR O BAJAR EL VALOR DEL CONTADOR"
    ''' <summary>
    ''' This guard keeps ZValue at or below ZMaximum and avoids overflow at Integer.MaxValue. With
    ''' ZValue 9 and ZMaximum 10, the value becomes 10 and ZValueChanged then ZIncreaseClicked are
    ''' raised. At 10, nothing happens and no event is raised.
    ''' </summary>
    Private Sub SumarUnaUnidad()
        If Me.ZValue < Me.ZMaximum Then
            Me.ZValue += 1
            OnIncreaseClicked()
        End If
    End Sub
    ''' <summary>
    ''' Mirror of SumarUnaUnidad: with ZMinimum 0 and ZValue 0, nothing changes and ZDecreaseClicked
    ''' is not raised.
    ''' </summary>
    Private Sub RestarUnaUnidad()
        If Me.ZValue > Me.ZMinimum Then
            Me.ZValue -= 1
            OnDecreaseClicked()
        End If
    End Sub
#End Region

#Region "REGION ENLACE FISICO CON ELEMENTOS XAML DE LA REGION"

    Private Sub MoveUpCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.SumarUnaUnidad()
    End Sub

    Private Sub MoveUpCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Only text validity is checked, not whether the value sits at a limit. At ZMaximum the up
        ' command stays enabled, but executing it changes nothing.
        e.CanExecute = Me.IsValid(Me.textBoxNumero.Text)
    End Sub

    Private Sub MoveDownCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.RestarUnaUnidad()
    End Sub

    Private Sub MoveDownCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = Me.IsValid(Me.textBoxNumero.Text)
    End Sub
#End Region


#Region "REGION VALIDACIONES"
    Friend Function Validate() As ValidationResult
        Return Validate(Me.textBoxNumero.Text)
    End Function

    ''' <summary>
    ''' Checks run in a fixed order (blank, not an integer, above the maximum, below the minimum),
    ''' and the first failure returns its message. With limits 0..10, "15" gives the maximum message
    ''' showing [10], "-3" gives the minimum message showing [0], and "7" is valid with no error
    ''' content.
    ''' </summary>
    Friend Function Validate(paramNumeroAExaminar As String) As ValidationResult
        Dim lResultadoValidacion As New ValidationResult(True, Nothing)
        Dim iNumeroAExaminar As Integer

        If String.IsNullOrWhiteSpace(paramNumeroAExaminar) Then
            lResultadoValidacion = New ValidationResult(False, "¡¡ ATENCIÓN !! no hay ningún numero escrito")
            Return lResultadoValidacion
        End If

        '-- viene con algo escrito. comprobar que es un número.
        If lResultadoValidacion.IsValid Then

            ' TryParse rejects text such as "3.5" and numbers outside the Integer range. Both
            ' cases get the "not a valid number" message.
            If Not Integer.TryParse(paramNumeroAExaminar, iNumeroAExaminar) Then        '-- convierto a número
                lResultadoValidacion = New ValidationResult(False, String.Format("¡¡ ATENCIÓN !! el valor [{0}] No es un número valido", paramNumeroAExaminar))
                Return lResultadoValidacion
            End If

        End If

        '-- Comprobar que está en los limites MIN / MAX
        If lResultadoValidacion.IsValid Then
            '-- Es un número. Veamos si está dentro del rango
            '-- Comparar MAXIMO
            If iNumeroAExaminar > Me.ZMaximum Then
                lResultadoValidacion = New ValidationResult(False,
                                                            String.Format("¡¡ ATENCIÓN !! El número supera el valor máximo [{0}] permitido",
                                                                            Me.ZMaximum))
                Return lResultadoValidacion
            End If
        End If

        '-- Comparar MINIMO
        If lResultadoValidacion.IsValid Then
            If iNumeroAExaminar < Me.ZMinimum Then
                lResultadoValidacion = New ValidationResult(False,
                                                            String.Format("¡¡ ATENCIÓN !! El número no alcanza el valor mínimo [{0}] permitido",
                                                                            Me.ZMinimum))
                Return lResultadoValidacion
            End If
        End If

        '-- si ha conseguido llegar aquí, no ha habido ningún "return" que me saque del camino.
        Return lResultadoValidacion

    End Function


    ''' <summary>
    ''' comprueba si el DATO ALMACENADO es correcto
    ''' </summary>
    ''' <returns></returns>
    Function IsValid() As Boolean
        Dim lResultadoValidacion As New ValidationResult(True, Nothing)
        lResultadoValidacion = Me.Validate(Me.textBoxNumero.Text)

        Dim lzBackGround As SolidColorBrush
        ' A valid value gets a white background and an empty tooltip. Otherwise the box turns
        ' orange and the whole control's tooltip shows the validation message.
        If lResultadoValidacion.IsValid Then
            '-- No hay error. Poner tooltip en blanco
            lzBackGround = New SolidColorBrush(Colors.White)
            Me.ToolTip = String.Empty
        Else
            '-- Hay un ERROR. Mostrar tooltip de error
            lzBackGround = New SolidColorBrush(Colors.Orange)
            Me.ToolTip = Convert.ToString(lResultadoValidacion.ErrorContent)
        End If


        Me.textBoxNumero.Background = lzBackGround
        Return lResultadoValidacion.IsValid
    End Function


    ''' <summary>
    '''     Comprobará que es un NUMERICO. Si no es numerico no fuerza cambio.
    ''' </summary>
    ''' <returns></returns>

    Function IsValid(paramNumeroAExaminar As String) As Boolean
        ' Same checks without any colour or tooltip change. The wheel, the command CanExecute
        ' handlers and the ZText setter use this overload, so they never restyle the box.
        Return Me.Validate(paramNumeroAExaminar).IsValid
    End Function




#End Region


End Class
