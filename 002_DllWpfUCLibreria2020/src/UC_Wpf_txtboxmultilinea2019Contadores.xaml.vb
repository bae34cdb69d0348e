' Wraps an inner multiline text box, ControlLocalTextBox, in a user control that implements
' IMyTextBox by forwarding every interface member to the inner box, and shows live character, word
' and line counters beside it. Each ZValueChanged from the inner box runs ContadorDeCaracteres,
' then stops the inner event and raises this control's own bubbling ZValueChanged.
' ContadorDeCaracteres reads ZText, writes the three counts into text blocks and sets their
' tooltips. When ZColorearContadores is True, it also colours the character and word blocks by
' size tiers. A delete command is enabled only while there is text, and it clears the inner box.
Option Infer On
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Windows.Media


Public Class Uc_Wpf_TxtBoxMultiLinea2019Contadores
    Implements IMyTextBox

    ''' <summary>
    ''' With the default False, counters get only text and plain tooltips; True adds tier colours on
    ''' the next refresh.
    ''' </summary>
    Public Property ZColorearContadores As Boolean = False


    ''' <summary>
    ''' Not part of IMyTextBox; it does nothing while ControlLocalTextBox is Nothing.
    ''' </summary>
    Public Sub ZAppendLine(paramTextoQueSeAñade As String)
        If ControlLocalTextBox Is Nothing Then Return
        ControlLocalTextBox.ZAppendLine(paramTextoQueSeAñade)

    End Sub


    ''' <summary>
    ''' Registered per type with this class as owner, so the event name can match other controls'
    ''' ZValueChanged without clashing.
    ''' </summary>
    Shared Shadows ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent(
     "ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler),
     GetType(Uc_Wpf_TxtBoxMultiLinea2019Contadores))

    Public Shadows Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnValueChanged()
        Me.RaiseEvent(New RoutedEventArgs(Uc_Wpf_TxtBoxMultiLinea2019Contadores.ZValueChangedEventArgs))
    End Sub

    ''' <summary>
    ''' Counters are refreshed before re-raising, so handlers of this control's event see counts
    ''' that match the new text. The event is then marked handled so it does not bubble past this
    ''' control.
    ''' </summary>
    Private Sub ControlLocalTextBox_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlLocalTextBox.ZValueChanged
        ContadorDeCaracteres()
        OnValueChanged()
        e.Handled = True    ' Cancela el evento para el contenedor
    End Sub

    ''' <summary>
    ''' Runs only from the inner box's change event, so the counters show the text as of the last
    ''' change.
    ''' </summary>
    Private Sub ContadorDeCaracteres()

        If ControlLocalTextBox Is Nothing Then Return
        Dim NumeroCaracteres = Me.ZText.Length
        ' Counts runs of word characters: "uno dos tres" gives 3, and "uno
        ' dos tres." gives 3.
        Dim NumeroPalabras As Integer = Regex.Matches(Me.ZText, "[\w]+").Count
        If NumeroPalabras < 0 Then NumeroPalabras = 0

        ' Splitting on Environment.NewLine with RemoveEmptyEntries counts only non-empty lines.
        ' For example, "a", NewLine, NewLine, "b" gives 2, and a trailing NewLine adds nothing.
        ' Visual wrapping from ZTextWrapping is not counted.
        Dim NumeroLineas As Integer = ControlLocalTextBox.ZText.Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries).Count()
        If Me.ZText.Length = 0 Then NumeroLineas = 0
        If NumeroLineas < 0 Then NumeroLineas = 0

        ' Tooltips are reset to the plain descriptions on every call, so a warning tooltip from a
        ' longer earlier text goes away once the text shrinks or colouring is off.
        TextBlockContadorCaracteres.ToolTip = "Número de caracteres del cuadro de texto"
        TextBlockContadorPalabras.ToolTip = "Número de palabras del cuadro de texto"
        TextBlockContadorLineas.ToolTip = "Número de líneas del cuadro de texto"

        ' Each block is reset to White first, then checks run from the lowest threshold up, so the
        ' highest tier exceeded sets the final background.
        If ZColorearContadores = True Then
            'número de caracteres
            TextBlockContadorCaracteres.Background = Brushes.White
            TextBlockContadorCaracteres.ToolTip = "Número de caracteres del cuadro de texto"
            If NumeroCaracteres > 55 Then
                TextBlockContadorCaracteres.Background = Brushes.PaleGreen
                TextBlockContadorCaracteres.ToolTip = "Sobrepasa el numero de caracteres recomendado por Google (55)"
            End If
            If NumeroCaracteres > 125 Then
                TextBlockContadorCaracteres.Background = Brushes.Yellow
                TextBlockContadorCaracteres.ToolTip = "Sobrepasa el numero de caracteres recomendado por Google (125)"
            End If
            If NumeroCaracteres > 200 Then
                TextBlockContadorCaracteres.Background = Brushes.Cyan
                TextBlockContadorCaracteres.ToolTip = "Número de caracteres excesivo"
            End If
            ' Worked example: 260 characters pass 55, 125, 200 and 250, so the block ends
            ' DarkOrange. The tooltip keeps the message from the 200 tier, because the 250 and 350
            ' tiers change only the background.
            If NumeroCaracteres > 250 Then TextBlockContadorCaracteres.Background = Brushes.DarkOrange
            If NumeroCaracteres > 350 Then TextBlockContadorCaracteres.Background = Brushes.Red


            'Número de palabras
            TextBlockContadorPalabras.Background = Brushes.White
            ' Word tiers use the same thresholds as characters, but only the 250 tier changes the
            ' tooltip. For example, 130 words give Yellow with the plain tooltip.
            TextBlockContadorPalabras.ToolTip = "Número de palabras del cuadro de texto"
            If NumeroPalabras > 55 Then TextBlockContadorPalabras.Background = Brushes.PaleGreen
            If NumeroPalabras > 125 Then TextBlockContadorPalabras.Background = Brushes.Yellow
            If NumeroPalabras > 200 Then TextBlockContadorPalabras.Background = Brushes.Cyan
            If NumeroPalabras > 250 Then
                TextBlockContadorPalabras.Background = Brushes.DarkOrange
                TextBlockContadorPalabras.ToolTip = "Número de palabras Excesivo"
            End If
            If NumeroPalabras > 350 Then TextBlockContadorPalabras.Background = Brushes.Red

        End If

        ' Numbers are right-aligned in a field of 5, with the current culture's group separator,
        ' between single spaces. For example, 42 becomes "    42 " and 1234 becomes " 1,234 ".
        ' Wider values are not cut. The line count uses no separator.
        TextBlockContadorCaracteres.Text = String.Format(" {0,5:#,##0} ", NumeroCaracteres)
        TextBlockContadorPalabras.Text = String.Format(" {0,4:#,##0} ", NumeroPalabras)
        TextBlockContadorLineas.Text = String.Format(" {0,3:##0} ", NumeroLineas)

    End Sub

#Region "IMytextBox"
    Public Property ZSpellCheck As Boolean Implements IMyTextBox.ZSpellCheck
        Get
            Return ControlLocalTextBox.ZSpellCheck
        End Get
        Set
            ControlLocalTextBox.ZSpellCheck = Value
        End Set
    End Property

    ''' <summary>
    ''' With no inner box, the getter yields a zero-length string, which gives zero counts and
    ''' disables the delete command.
    ''' </summary>
    Public Property ZText As String Implements IMyTextBox.ZText
        Get
            If ControlLocalTextBox Is Nothing Then
                Return String.Empty
            Else
                Return ControlLocalTextBox.ZText
            End If
        End Get
        Set
            If ControlLocalTextBox Is Nothing Then Return
            ControlLocalTextBox.ZText = Value
        End Set
    End Property

    Public Property ZIsReadOnly As Boolean Implements IMyTextBox.ZIsReadOnly
        Get
            If ControlLocalTextBox Is Nothing Then
                Return False
            Else
                Return ControlLocalTextBox.ZIsReadOnly
            End If
        End Get
        Set
            If ControlLocalTextBox Is Nothing Then Return
            ControlLocalTextBox.ZIsReadOnly = Value
        End Set
    End Property

    ''' <summary>
    ''' Precondition: ControlLocalTextBox must be set, because these accessors have no Nothing
    ''' fallback.
    ''' </summary>
    Public Property ZBackground As Media.Brush Implements IMyTextBox.ZBackground
        Get
            Return ControlLocalTextBox.ZBackground
        End Get
        Set
            ControlLocalTextBox.ZBackground = Value
        End Set
    End Property

    ''' <summary>
    ''' Devuelve o establece el texto seleccionado en la TextBox
    ''' </summary>
    ''' <returns></returns>
    Public Property ZSelectedText As String Implements IMyTextBox.ZSelectedText
        Get
            Return ControlLocalTextBox.ZSelectedText
        End Get
        Set
            ControlLocalTextBox.ZSelectedText = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter falls back to 0, but the setter writes straight to the inner box.
    ''' </summary>
    Public Property ZSelectionStart As Integer Implements IMyTextBox.ZSelectionStart
        Get
            If ControlLocalTextBox Is Nothing Then
                Return 0
            Else
                Return ControlLocalTextBox.ZSelectionStart
            End If
        End Get
        Set
            ControlLocalTextBox.ZSelectionStart = Value
        End Set
    End Property

    Public Property ZSelectionLength As Integer Implements IMyTextBox.ZSelectionLength
        Get
            If ControlLocalTextBox Is Nothing Then
                Return 0
            Else
                Return ControlLocalTextBox.ZSelectionLength
            End If
        End Get
        Set
            ControlLocalTextBox.ZSelectionLength = Value
        End Set
    End Property

    Public Property ZTextWrapping As TextWrapping Implements IMyTextBox.ZTextWrapping
        Get
            If ControlLocalTextBox Is Nothing Then
                Return TextWrapping.NoWrap
            Else
                Return ControlLocalTextBox.ZTextWrapping
            End If
        End Get
        Set
            ControlLocalTextBox.ZTextWrapping = Value
        End Set
    End Property

    Public Sub ZScrollToEnd() Implements IMyTextBox.ZScrollToEnd
        If ControlLocalTextBox Is Nothing Then Return
        ControlLocalTextBox.ZScrollToEnd()
    End Sub

    Sub ZClear() Implements IMyTextBox.ZClear
        If ControlLocalTextBox Is Nothing Then Return
        ControlLocalTextBox.ZClear()
    End Sub

    Public Sub ZCopyAll() Implements IMyTextBox.ZCopyAll
        ControlLocalTextBox.ZCopyAll()
    End Sub

    Public Sub ZSelectAll() Implements IMyTextBox.ZSelectAll
        If ControlLocalTextBox Is Nothing Then Return
        ControlLocalTextBox.ZSelectAll()
    End Sub
#End Region

    ''' <summary>
    ''' WPF command routing invokes this only after CanExecute has reported True. Clearing the inner
    ''' box should also refresh the counters through its change event.
    ''' </summary>
    Private Sub MenuEdicionDeleteCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZClear()
    End Sub

    ''' <summary>
    ''' The delete command is enabled only for non-empty text, so "" disables it and "a" enables it.
    ''' </summary>
    Private Sub MenuEdicionDeleteCmd_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        If Me.ZText.Length > 0 Then
            e.CanExecute = True
        Else
            e.CanExecute = False
        End If
    End Sub
End Class
