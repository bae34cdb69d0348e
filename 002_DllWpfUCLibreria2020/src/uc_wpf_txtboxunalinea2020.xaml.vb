' Single-line text user control that wraps an inner ControlLocalTextBox and implements IMyTextBox
' by forwarding to it. Text flows both ways through the ZText dependency property: setting ZText
' pushes the value into the inner box, and every inner text change is copied back into ZText. Each
' change is re-raised as this control's own bubbling ZValueChanged routed event, while the inner
' event is marked handled. Several members return defaults when the inner box is Nothing.
Imports System.Text
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives


Public Class Uc_Wpf_TxtBoxUnaLinea2020
    Implements IMyTextBox


    ''' <summary>
    ''' Bubbling routed event, so ancestors can handle changes from any contained instance.
    ''' </summary>
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_TxtBoxUnaLinea2020))
    ''' <summary>
    ''' Default is String.Empty; OnZTextPropertyChanged runs only when the stored value actually
    ''' changes.
    ''' </summary>
    Public Shared ReadOnly ZTextProperty As DependencyProperty = DependencyProperty.Register("ZText", GetType(String), GetType(Uc_Wpf_TxtBoxUnaLinea2020), New PropertyMetadata(String.Empty, New PropertyChangedCallback(AddressOf OnZTextPropertyChanged)))

    ''' <summary>
    ''' The RaiseEvent block is empty; the event is raised through OnValueChanged instead.
    ''' </summary>
    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Creates ControlLocalTextBox; members that touch it without a Nothing check need this to have
    ''' run.
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()      ' This call is required by the designer.
    End Sub

    Protected Sub OnValueChanged()
        Me.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub

    ''' <summary>
    ''' Marking the inner event handled stops it bubbling further, so ancestors only see this
    ''' control's ZValueChanged.
    ''' </summary>
    Private Sub ControlLocalTextBox_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlLocalTextBox.ZValueChanged
        OnValueChanged()
        e.Handled = True
    End Sub

    Public Property ZText() As String Implements IMyTextBox.ZText
        Get
            ' Convert.ToString turns Nothing into String.Empty, so the getter never returns
            ' Nothing.
            Return System.Convert.ToString(GetValue(ZTextProperty))
        End Get
        Set(value As String)
            Me.SetValue(Uc_Wpf_TxtBoxUnaLinea2020.ZTextProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Setting the inner Text here fires TextChanged, which writes the same string back to ZText;
    ''' an unchanged dependency property value does not call this callback again, so the round trip
    ''' stops there.
    ''' </summary>
    Private Shared Sub OnZTextPropertyChanged(target As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim myNewUserControl As Uc_Wpf_TxtBoxUnaLinea2020

        myNewUserControl = TryCast(target, Uc_Wpf_TxtBoxUnaLinea2020)
        ' A Nothing value is ignored: the inner text stays as it was, while the ZText getter then
        ' returns String.Empty.
        If (e.NewValue IsNot Nothing) Then
            If (myNewUserControl IsNot Nothing) Then
                If (myNewUserControl.ControlLocalTextBox IsNot Nothing) Then
                    myNewUserControl.ControlLocalTextBox.Text = e.NewValue.ToString
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies the inner text into ZText before announcing the change, so handlers read the current
    ''' value.
    ''' </summary>
    Private Sub TextBoxNombreDirectorioCopia_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlLocalTextBox.ZValueChanged
        ZText = ControlLocalTextBox.Text
        OnValueChanged()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Keeps ZText in step with typing in the inner box.
    ''' </summary>
    Private Sub ControlLocalTextBox_TextChanged(sender As Object, e As Controls.TextChangedEventArgs) Handles ControlLocalTextBox.TextChanged
        ZText = Me.ControlLocalTextBox.Text
        OnValueChanged()
        e.Handled = True
    End Sub

    Public Property ZSpellCheck As Boolean Implements IMyTextBox.ZSpellCheck
        Get
            Return Me.ControlLocalTextBox.ZSpellCheck
        End Get
        Set(value As Boolean)
            Me.ControlLocalTextBox.ZSpellCheck = value
        End Set
    End Property

    Public Property ZIsReadOnly As Boolean Implements IMyTextBox.ZIsReadOnly
        Get
            ' Before InitializeComponent the inner box may be Nothing; this getter then reports
            ' False and the setter does nothing.
            If (Me.ControlLocalTextBox Is Nothing) Then
                Return False
            End If
            Return Me.ControlLocalTextBox.IsReadOnly
        End Get
        Set(value As Boolean)
            If (Me.ControlLocalTextBox Is Nothing) Then
                Exit Property
            End If
            Me.ControlLocalTextBox.IsReadOnly = value
        End Set
    End Property

    Public Property ZBackground As Media.Brush Implements IMyTextBox.ZBackground
        Get
            Return Me.ControlLocalTextBox.Background
        End Get
        Set(value As Media.Brush)
            Me.ControlLocalTextBox.Background = value
        End Set
    End Property

    Public Property ZSelectedText As String Implements IMyTextBox.ZSelectedText
        Get
            Return Me.ControlLocalTextBox.SelectedText
        End Get
        Set(value As String)
            Me.ControlLocalTextBox.SelectedText = value
        End Set
    End Property

    Public Property ZSelectionStart As Integer Implements IMyTextBox.ZSelectionStart
        Get
            ' Returns 0 for both selection getters when the inner box is not yet created.
            If (Me.ControlLocalTextBox Is Nothing) Then
                Return 0
            End If
            Return Me.ControlLocalTextBox.SelectionStart
        End Get
        Set(value As Integer)
            Me.ControlLocalTextBox.SelectionStart = value
        End Set
    End Property

    Public Property ZSelectionLength As Integer Implements IMyTextBox.ZSelectionLength
        Get
            If (Me.ControlLocalTextBox Is Nothing) Then
                Return 0
            End If
            Return Me.ControlLocalTextBox.SelectionLength
        End Get
        Set(value As Integer)
            Me.ControlLocalTextBox.SelectionLength = value
        End Set
    End Property

    Public Property ZTextWrapping As TextWrapping Implements IMyTextBox.ZTextWrapping
        Get
            ' Falls back to NoWrap when there is no inner box.
            If (Me.ControlLocalTextBox Is Nothing) Then
                Return TextWrapping.NoWrap
            End If
            Return Me.ControlLocalTextBox.ZTextWrapping
        End Get
        Set(value As TextWrapping)
            Me.ControlLocalTextBox.ZTextWrapping = value
        End Set
    End Property

    ''' <summary>
    ''' Both ZScrollToEnd and ZClear do nothing when the inner box is Nothing.
    ''' </summary>
    Public Sub ZScrollToEnd() Implements IMyTextBox.ZScrollToEnd
        If (Me.ControlLocalTextBox Is Nothing) Then
            Exit Sub
        End If
        Me.ControlLocalTextBox.ScrollToEnd()
    End Sub
    Public Sub ZClear() Implements IMyTextBox.ZClear
        If (Me.ControlLocalTextBox Is Nothing) Then
            Exit Sub
        End If
        Me.ControlLocalTextBox.Clear()
    End Sub

    ''' <summary>
    ''' Copy and select-all are forwarded to the inner box's own Z methods.
    ''' </summary>
    Public Sub ZCopyAll() Implements IMyTextBox.ZCopyAll
        ControlLocalTextBox.ZCopyAll()
    End Sub
    Public Sub ZSelectAll() Implements IMyTextBox.ZSelectAll
        ControlLocalTextBox.ZSelectAll()
    End Sub

    ''' <summary>
    ''' Handler pair for a delete command; the work is done by the inner box's edit-menu delete
    ''' routine.
    ''' </summary>
    Private Sub MenuEdicionDeleteCmd_Executed(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        ControlLocalTextBox.ZMenuEdicion07EliminarExecute()
    End Sub
    Private Sub MenuEdicionDeleteCmd_CanExecute(ByVal sender As Object, ByVal e As CanExecuteRoutedEventArgs)
        ' Enabled only when there is text: with ZText empty the command is disabled, since ZText
        ' is never Nothing.
        If (Me.ZText.Length > 0) Then
            e.CanExecute = True
        Else
            e.CanExecute = False
        End If
    End Sub

End Class
