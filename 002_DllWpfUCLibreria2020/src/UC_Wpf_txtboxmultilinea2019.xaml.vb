' Wraps an inner multiline text box, ControlLocalTextBox, in a user control that implements
' IMyTextBox by forwarding every interface member to the matching member of the inner box. When
' the inner box raises its ZValueChanged routed event, this control stops it and raises its own
' bubbling ZValueChanged, so outer listeners see this control as the source. Some members return
' defaults or do nothing while ControlLocalTextBox is Nothing, and others pass straight through. A
' delete command is enabled only while there is text, and it clears the inner box.
Option Infer On

Imports System.ComponentModel
Imports System.Windows
Public Class Uc_Wpf_TxtBoxMultiLinea2019
    Implements IMyTextBox

    ''' <summary>
    ''' Not part of IMyTextBox; it does nothing while ControlLocalTextBox is Nothing.
    ''' </summary>
    Public Sub ZAppendLine(paramTextoQueSeAñade As String)
        If ControlLocalTextBox Is Nothing Then Return
        ControlLocalTextBox.ZAppendLine(paramTextoQueSeAñade)

    End Sub

    ''' <summary>
    ''' The routed event is registered once per type, with the Bubble strategy and this class as
    ''' owner, so every instance shares one event identifier.
    ''' </summary>
    Shared Shadows ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent(
     "ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler),
     GetType(Uc_Wpf_TxtBoxMultiLinea2019))

    ''' <summary>
    ''' Adding and removing handlers goes through the UIElement routed-event store, so subscribers
    ''' receive what OnValueChanged raises rather than a plain CLR delegate call.
    ''' </summary>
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
        Me.RaiseEvent(New RoutedEventArgs(Uc_Wpf_TxtBoxMultiLinea2019.ZValueChangedEventArgs))
    End Sub

    ''' <summary>
    ''' Marking the inner event handled stops it here, so ancestors get this control's event instead
    ''' of the inner one, unless they registered for handled events too.
    ''' </summary>
    Private Sub ControlLocalTextBox_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlLocalTextBox.ZValueChanged
        OnValueChanged()
        e.Handled = True    ' Cancela el evento para el contenedor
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

    Public Property ZText As String Implements IMyTextBox.ZText
        Get
            ' With no inner box the getter yields a zero-length string, which the delete
            ' CanExecute check reads as "nothing to delete".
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
    ''' Precondition: ControlLocalTextBox must be set, because unlike ZText these accessors have no
    ''' Nothing fallback.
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
    ''' The getter falls back to 0, but the setter writes straight to the inner box, so setting a
    ''' value needs ControlLocalTextBox to exist.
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

    ''' <summary>
    ''' With no inner box, the getter reports NoWrap as the default.
    ''' </summary>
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
    ''' WPF command routing invokes this only after CanExecute has reported True.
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
