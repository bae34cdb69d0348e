' A WPF user control for entering the name of a file to save: it wraps an inner text box
' (ControlLocalTextBox) that does the actual editing, plus an error button (ButtonError) that can
' blink and carries the failure reason in its tooltip. A name arrives in one of three ways: typed,
' picked through a SaveFileDialog opened by a save command, or dragged onto the control. Picked
' and dropped names pass through ZValidarLaEntrada. It writes the name into the text box on
' success, or clears the text and shows the error button on failure. By default a name fails when
' it is blank or the file already exists. Outside code listens through five bubbling routed events
' and can convert the text to and from a UnaUriVO.
Imports System.IO
Imports Microsoft.Win32
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Controls
Imports Dll_Wpf_UC_Libreria_2020.LayerModelo
Imports Dll_Wpf_UC_Libreria_2020.Util.FileDialog

''' <summary>
''' Most IMyTextBox members only forward to ControlLocalTextBox, so behaviour such as spell
''' checking, selection and wrapping comes from that inner control.
''' </summary>
Public Class Uc_Wpf_SaveFileDialog2020
    Inherits UserControl
    Implements IMyTextBox

    ''' <summary>
    ''' Identifiers of the five routed events, filled once by the shared constructor and used both
    ''' to attach handlers and to raise the events.
    ''' </summary>
    Private Shared ReadOnly ZTextChangedEventArgs As RoutedEvent
    Private Shared ReadOnly ZBotonBorrarPulsadoEventArgs As RoutedEvent
    Private Shared ReadOnly ZBotonShowDialogPulsadoStartingEventArgs As RoutedEvent
    Private Shared ReadOnly ZBotonShowDialogPulsadoCompletedEventArgs As RoutedEvent
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent

    ''' <summary>
    ''' Runs once per type, before any instance exists. Each event is registered with Bubble
    ''' routing, so a handler on any ancestor element also receives it.
    ''' </summary>
    Shared Sub New()
        ZTextChangedEventArgs =
            EventManager.RegisterRoutedEvent("ZTextChanged",
                                             RoutingStrategy.Bubble,
                                             GetType(RoutedEventHandler),
                                             GetType(Uc_Wpf_SaveFileDialog2020))
        ZBotonBorrarPulsadoEventArgs =
            EventManager.RegisterRoutedEvent("ZBotonBorrarPulsado",
                                             RoutingStrategy.Bubble,
                                             GetType(RoutedEventHandler),
                                             GetType(Uc_Wpf_SaveFileDialog2020))
        ZBotonShowDialogPulsadoStartingEventArgs =
            EventManager.RegisterRoutedEvent("ZBotonShowDialogPulsadoStarting",
                                             RoutingStrategy.Bubble,
                                             GetType(RoutedEventHandler),
                                             GetType(Uc_Wpf_SaveFileDialog2020))
        ZBotonShowDialogPulsadoCompletedEventArgs =
            EventManager.RegisterRoutedEvent("ZBotonShowDialogPulsadoCompleted",
                                             RoutingStrategy.Bubble,
                                             GetType(RoutedEventHandler),
                                             GetType(Uc_Wpf_SaveFileDialog2020))
        ZValueChangedEventArgs =
            EventManager.RegisterRoutedEvent("ZValueChanged",
                                             RoutingStrategy.Bubble,
                                             GetType(RoutedEventHandler),
                                             GetType(Uc_Wpf_SaveFileDialog2020))
    End Sub


    ''' <summary>
    ''' InitializeComponent must come first because it creates ButtonError and ControlLocalTextBox
    ''' from the XAML; the following lines write to both and would fail on Nothing otherwise.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ButtonError.Visibility = Visibility.Hidden
        ZSpellCheck = False
        ZResetError()
    End Sub
    ''' <summary>
    ''' Re-raises the inner text box's change as this control's ZTextChanged. Setting Handled stops
    ''' the inner event from bubbling on as well, so ancestors see only the control-level event.
    ''' </summary>
    Private Sub TextBoxEntraDirectorio_TextChanged(sender As Object, e As TextChangedEventArgs) Handles ControlLocalTextBox.TextChanged
        OnZTextChanged()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The AddHandler and RemoveHandler blocks store handlers in WPF's routed-event table. The
    ''' RaiseEvent block is empty, so a VB RaiseEvent statement would do nothing; the event is
    ''' raised only through OnZTextChanged.
    ''' </summary>
    Public Custom Event ZTextChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZTextChangedEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZTextChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Builds fresh RoutedEventArgs with this control as the source and sends them up the element
    ''' tree.
    ''' </summary>
    Protected Sub OnZTextChanged()
        Dim newEventArgs As New RoutedEventArgs(ZTextChangedEventArgs)
        Me.RaiseEvent(newEventArgs)
    End Sub

    ''' <summary>
    ''' Raised by the delete command after the text has been cleared and the error button hidden.
    ''' </summary>
    Public Custom Event ZBotonBorrarPulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonBorrarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonBorrarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnZBotonBorrarPulsado()
        Dim newEventArgs As New RoutedEventArgs(ZBotonBorrarPulsadoEventArgs)
        Me.RaiseEvent(newEventArgs)
    End Sub


    ''' <summary>
    ''' Raised just before the save dialog opens, so listeners can prepare state that the dialog or
    ''' the validation step depends on.
    ''' </summary>
    Public Custom Event ZBotonShowDialogPulsadoStarting As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonShowDialogPulsadoStartingEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonShowDialogPulsadoStartingEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)
        End RaiseEvent
    End Event
    Protected Sub OnZBotonShowDialogPulsadoStarting()
        Dim newEventArgs As New RoutedEventArgs(ZBotonShowDialogPulsadoStartingEventArgs)
        Me.RaiseEvent(newEventArgs)
    End Sub

    ''' <summary>
    ''' Raised after the dialog closes, whether the user accepted, cancelled or the chosen name
    ''' failed validation; listeners must read ZText or ZHayErrores to tell which.
    ''' </summary>
    Public Custom Event ZBotonShowDialogPulsadoCompleted As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonShowDialogPulsadoCompletedEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonShowDialogPulsadoCompletedEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)
        End RaiseEvent
    End Event
    Protected Sub OnZBotonShowDialogPulsadoCompleted()
        Dim newEventArgs As New RoutedEventArgs(ZBotonShowDialogPulsadoCompletedEventArgs)
        Me.RaiseEvent(newEventArgs)
    End Sub

    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)
        End RaiseEvent
    End Event
    ''' <summary>
    ''' Sends ZValueChanged up the element tree; the change handler below is the only caller shown
    ''' here.
    ''' </summary>
    Protected Sub OnValueChanged()
        Dim newEventArgs As New RoutedEventArgs(ZValueChangedEventArgs)
        Me.RaiseEvent(newEventArgs)
    End Sub

    ''' <summary>
    ''' Unlike the handler above, this method has no Handles clause; when it runs, it raises
    ''' ZValueChanged and stops the inner event.
    ''' </summary>
    Private Sub ControlLocalTextBox_TextChanged(sender As Object, e As TextChangedEventArgs)
        OnValueChanged()
        e.Handled = True
    End Sub

    Public Property ZSpellCheck As Boolean Implements IMyTextBox.ZSpellCheck
        Get
            Return ControlLocalTextBox.ZSpellCheck
        End Get
        Set(value As Boolean)
            ControlLocalTextBox.ZSpellCheck = value
        End Set
    End Property

    ''' <summary>
    ''' When the inner text box does not exist yet, reading gives an empty string and writing is
    ''' silently ignored rather than throwing.
    ''' </summary>
    Public Property ZText As String Implements IMyTextBox.ZText
        Get
            If ControlLocalTextBox IsNot Nothing Then
                Return ControlLocalTextBox.ZText
            End If
            Return String.Empty
        End Get
        Set(value As String)
            If ControlLocalTextBox Is Nothing Then Exit Property
            ControlLocalTextBox.ZText = value
        End Set
    End Property



    ''' <summary>
    ''' Same guard as ZText: False when the inner control is absent, and writes are dropped.
    ''' </summary>
    Public Property ZIsReadOnly As Boolean Implements IMyTextBox.ZIsReadOnly
        Get
            If ControlLocalTextBox IsNot Nothing Then
                Return ControlLocalTextBox.ZIsReadOnly
            End If
            Return False
        End Get
        Set(value As Boolean)
            If ControlLocalTextBox Is Nothing Then Exit Property
            ControlLocalTextBox.ZIsReadOnly = value
        End Set

    End Property

    ''' <summary>
    ''' No Nothing guard here, so this property needs the inner control to exist; it does after the
    ''' constructor.
    ''' </summary>
    Public Property ZBackground As System.Windows.Media.Brush Implements IMyTextBox.ZBackground
        Get
            Return ControlLocalTextBox.ZBackground
        End Get
        Set(value As System.Windows.Media.Brush)
            ControlLocalTextBox.ZBackground = value
        End Set
    End Property

    Public Property ZSelectedText As String Implements IMyTextBox.ZSelectedText
        Get
            Return ControlLocalTextBox.ZSelectedText
        End Get
        Set(value As String)
            ControlLocalTextBox.ZSelectedText = value
        End Set
    End Property

    ''' <summary>
    ''' The getter falls back to 0 when the inner control is absent, but the setter forwards without
    ''' a guard.
    ''' </summary>
    Public Property ZSelectionStart As Integer Implements IMyTextBox.ZSelectionStart
        Get
            If ControlLocalTextBox IsNot Nothing Then
                Return ControlLocalTextBox.ZSelectionStart
            End If
            Return 0
        End Get
        Set(value As Integer)
            ControlLocalTextBox.ZSelectionStart = value
        End Set

    End Property

    Public Property ZSelectionLength As Integer Implements IMyTextBox.ZSelectionLength
        Get
            If ControlLocalTextBox IsNot Nothing Then
                Return ControlLocalTextBox.ZSelectionLength
            End If
            Return 0
        End Get
        Set(value As Integer)
            ControlLocalTextBox.ZSelectionLength = value

        End Set

    End Property


    ''' <summary>
    ''' Falls back to NoWrap on read when the inner control is absent.
    ''' </summary>
    Public Property ZTextWrapping As TextWrapping Implements IMyTextBox.ZTextWrapping
        Get
            If ControlLocalTextBox IsNot Nothing Then
                Return ControlLocalTextBox.ZTextWrapping
            End If
            Return TextWrapping.NoWrap
        End Get
        Set(value As TextWrapping)
            ControlLocalTextBox.ZTextWrapping = value
        End Set
    End Property

    Public Sub ZScrollToEnd() Implements IMyTextBox.ZScrollToEnd
        If ControlLocalTextBox Is Nothing Then Exit Sub
        ControlLocalTextBox.ZScrollToEnd()
    End Sub

    Public Sub ZClear() Implements IMyTextBox.ZClear
        If ControlLocalTextBox Is Nothing Then Exit Sub
        ControlLocalTextBox.ZClear()
    End Sub

    Public Sub ZCopyAll() Implements IMyTextBox.ZCopyAll
        ControlLocalTextBox.ZCopyAll()

    End Sub

    Public Sub ZSelectAll() Implements IMyTextBox.ZSelectAll
        If ControlLocalTextBox Is Nothing Then Exit Sub
        ControlLocalTextBox.ZSelectAll()
    End Sub
    ''' <summary>
    ''' Order matters: Starting, then the dialog and validation, then Completed. Completed handlers
    ''' therefore see the text and error button already updated by ZValidarLaEntrada.
    ''' </summary>
    Private Sub MenuFicheroSaveCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        OnZBotonShowDialogPulsadoStarting()
        AccionButtonEligeFichero()
        OnZBotonShowDialogPulsadoCompleted()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The save command is always enabled, whatever the current text or read-only state.
    ''' </summary>
    Private Sub MenuFicheroSaveCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Clears the name and every visible trace of a validation failure. It leaves
    ''' DescripcionDelError as it was, so a message set through ZSetError still makes ZHayErrores
    ''' True.
    ''' </summary>
    Private Sub MenuEdicionDeleteCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ControlLocalTextBox.ZText = String.Empty
        ButtonError.ZParpadeoStop()
        ButtonError.Visibility = Visibility.Hidden
        ButtonError.ToolTip = String.Empty
        OnZBotonBorrarPulsado()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' A Nothing argument leaves the text unchanged. Otherwise the generated URI text replaces the
    ''' current name without validation.
    ''' </summary>
    Public Sub ZFromUnaUriVO(pObjVO As UnaUriVO)
        If pObjVO Is Nothing Then Exit Sub
        ZText = pObjVO.ZUriGenerada
    End Sub

    ''' <summary>
    ''' Blank or whitespace-only text gives an empty UnaUriVO from CreateNew, never a Create call
    ''' with an empty string.
    ''' </summary>
    Public Function ZToUnaUriVO() As UnaUriVO
        If String.IsNullOrWhiteSpace(ZText) Then
            Dim resultado As UnaUriVO = UnaUriVO.CreateNew()
            Return resultado

        Else
            Dim resultado As UnaUriVO = UnaUriVO.Create(ZText)
            Return resultado

        End If
    End Function

    ''' <summary>
    ''' Whitespace counts as empty: "   " returns True.
    ''' </summary>
    Public Function ZIsEmpty() As Boolean
        Return String.IsNullOrWhiteSpace(ZText)
    End Function


    ''' <summary>
    ''' Set only by ZSetError and ZResetError. Failures found by ZValidarLaEntrada go to the tooltip
    ''' but not here, so they do not affect ZHayErrores.
    ''' </summary>
    Private Property DescripcionDelError As String
    Public ReadOnly Property ZHayErrores As Boolean
        Get
            Return Not String.IsNullOrWhiteSpace(DescripcionDelError)
        End Get
    End Property

    ''' <summary>
    ''' Shows the button with the message but does not start blinking, unlike a failed
    ''' ZValidarLaEntrada.
    ''' </summary>
    Public Sub ZSetError(mensaje As String)
        DescripcionDelError = mensaje
        ButtonError.ToolTip = mensaje
        ButtonError.Visibility = Visibility.Visible
    End Sub

    ''' <summary>
    ''' Restores a generic default tooltip rather than an empty one, so hovering the button still
    ''' gives a hint.
    ''' </summary>
    Public Sub ZResetError()
        DescripcionDelError = String.Empty
        ButtonError.ToolTip = "[Error] El nombre de fichero tiene algún error [Normalmente esta vacío]"
        ButtonError.Visibility = Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Shows DescripcionDelError when set, otherwise the generic explanation. A failure found by
    ''' ZValidarLaEntrada does not set DescripcionDelError, so clicking the button then shows the
    ''' generic text rather than the tooltip's cause.
    ''' </summary>
    Private Sub ButtonError_Click(sender As Object, e As RoutedEventArgs)
        Dim mensaje As String = DescripcionDelError
        If String.IsNullOrWhiteSpace(mensaje) Then mensaje = AccionComponerMensajeParaButtonError()
        Dim titulo As String = "ERROR"
        Dim boton As MessageBoxButton = MessageBoxButton.OK
        Dim icono As MessageBoxImage = MessageBoxImage.Error
        Dim resultado As MessageBoxResult = MessageBoxResult.OK
        Dim opciones As MessageBoxOptions = MessageBoxOptions.None
        Dim v As MessageBoxResult = MessageBox.Show(mensaje, titulo, boton, icono, resultado, opciones)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' StringWriter.WriteLine appends Environment.NewLine after each line, so the message box shows
    ''' one item per line.
    ''' </summary>
    Private Function AccionComponerMensajeParaButtonError() As String
        Dim resultado As String
        Using pointer As New StringWriter
            pointer.WriteLine("Descripción")
            pointer.WriteLine("Este control se usa para introducir un nombre de fichero que NO exista en el disco")
            pointer.WriteLine("Con objeto de grabar un texto, sin peligro de sobrescribir alguna información.")
            pointer.WriteLine("-")
            pointer.WriteLine("Problema")
            pointer.WriteLine("O bien, falta introducir un nombre de fichero")
            pointer.WriteLine("O bien, el nombre de fichero introducido existe en el disco")
            pointer.WriteLine("/ Eof")
            pointer.Flush()
            resultado = pointer.ToString
        End Using
        Return resultado
    End Function
    ''' <summary>
    ''' Passed to SaveFileDialog.AddExtension: when True, the dialog appends ZDefaultExt to a name
    ''' typed without an extension.
    ''' </summary>
    Public Property ZAddExtension As Boolean = True
    Private CampoZDefaultExt As String = String.Empty
    ''' <summary>
    ''' Normalises the extension to a leading dot: "txt" becomes ".txt", ".txt" stays as is, and
    ''' Nothing or "  " becomes an empty string.
    ''' </summary>
    Public Property ZDefaultExt() As String
        Get
            Return CampoZDefaultExt
        End Get
        Set(ByVal value As String)
            If String.IsNullOrWhiteSpace(value) Then
                CampoZDefaultExt = String.Empty

            Else
                If Not value.StartsWith(".") Then
                    value = "." + value
                End If
                CampoZDefaultExt = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The error display is cleared before the dialog opens. If the user cancels, it stays cleared
    ''' and the text is left untouched.
    ''' </summary>
    Private Sub AccionButtonEligeFichero()
        ButtonError.ZParpadeoStop()
        ButtonError.Visibility = Visibility.Hidden
        ' CheckFileExists is False so that names of files not yet on disk can be chosen; whether
        ' the file exists is judged afterwards by ZValidarLaEntrada.
        Dim cuadroDialogo As New SaveFileDialog With {.Title = "Escribe un nombre de fichero que NO exista",
                                                    .CheckFileExists = False,
                                                    .ValidateNames = True,
                                                    .AddExtension = ZAddExtension,
                                                    .DefaultExt = ZDefaultExt
                    }
        ' Preloads the dialog with the current text so the user starts from the name already
        ' entered.
        If ControlLocalTextBox.ZText.Length > 0 Then
            cuadroDialogo.FileName = ControlLocalTextBox.ZText
        End If

        ' ShowDialog returns a Nullable(Of Boolean); VB treats both False and Nothing as not true,
        ' so only an accepted dialog reaches validation.
        If cuadroDialogo.ShowDialog Then
            ZValidarLaEntrada(cuadroDialogo.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Validates the text already in the box. On success the same text is written back; on failure
    ''' the box is cleared.
    ''' </summary>
    Public Function ZValidarLaEntrada() As Boolean
        Return ZValidarLaEntrada(ControlLocalTextBox.ZText)
    End Function

    ''' <summary>
    ''' When True, a name of a file that already exists is rejected; set it to False to allow
    ''' choosing existing files.
    ''' </summary>
    Public Property ZSoloAdmitirFicherosNuevos As Boolean = True

    ''' <summary>
    ''' Checks run in order and the first failure wins. For example, "" fails as missing, and a name
    ''' that File.Exists finds fails as existing while ZSoloAdmitirFicherosNuevos is True.
    ''' File.Exists returns False for malformed paths instead of throwing, so such a name passes
    ''' this check.
    ''' </summary>
    Public Function ZValidarLaEntrada(paramNombreFichero As String) As Boolean
        Const exitoVal As Boolean = True
        Const errorVal As Boolean = False
        Dim causaDelFallo As String = String.Empty

        Dim resultado As Boolean = exitoVal

        If String.IsNullOrWhiteSpace(paramNombreFichero) Then
            resultado = errorVal
            causaDelFallo = "Falta el nombre del fichero. No se admiten cadenas vacías"
        End If

        If resultado = exitoVal Then
            If ZSoloAdmitirFicherosNuevos Then
                If File.Exists(paramNombreFichero) Then
                    resultado = errorVal
                    causaDelFallo = "Este fichero Ya existe en el disco. Solo se admiten ficheros nuevos"
                End If
            End If

        End If
        ' On success the name goes into the text box, which raises the text-changed event. On
        ' failure the text is cleared, so the rejected name is not kept, and the tooltip holds the
        ' cause.
        If resultado = exitoVal Then
            ButtonError.ZParpadeoStop()
            ButtonError.Visibility = Visibility.Hidden
            ButtonError.ToolTip = String.Empty
            ControlLocalTextBox.ZText = paramNombreFichero
        Else
            ButtonError.Visibility = Visibility.Visible
            ButtonError.ZParpadeoStart()
            ControlLocalTextBox.ZText = String.Empty
            ButtonError.ToolTip = causaDelFallo
        End If
        Return resultado
    End Function

    ''' <summary>
    ''' Marking the tunnelling Preview event handled keeps the inner text box from running its own
    ''' drag handling.
    ''' </summary>
    Private Sub EventoPreviewDragOver(sender As Object, args As DragEventArgs)
        args.Handled = True
    End Sub

    ''' <summary>
    ''' The cursor shows Copy only when the dragged data resolves to one existing file; anything
    ''' else shows the no-drop cursor.
    ''' </summary>
    Private Sub EventoPreviewDragEnter(sender As Object, args As DragEventArgs)
        If String.IsNullOrWhiteSpace(GetFicheroArrastrado(args)) Then
            args.Effects = DragDropEffects.None
        Else
            args.Effects = DragDropEffects.Copy
        End If
        args.Handled = True
    End Sub

    ''' <summary>
    ''' A drop that resolves to nothing passes an empty string to validation, so it fails as a
    ''' missing name and clears the current text.
    ''' </summary>
    Private Sub EventoPreviewDrop(sender As Object, args As DragEventArgs)
        Dim ficheroArrastrado As String = GetFicheroArrastrado(args)
        ZValidarLaEntrada(ficheroArrastrado)
        args.Handled = True
    End Sub

    ''' <summary>
    ''' File-drop data is used only when exactly one file is dragged. With several files, the
    ''' dragged data's text format is tried instead. Either way the result passes through
    ''' AuxExtraerNombreFichero, so it names an existing file or is empty. With
    ''' ZSoloAdmitirFicherosNuevos True, such a name is then rejected as existing.
    ''' </summary>
    Private Function GetFicheroArrastrado(args As DragEventArgs) As String
        Dim ficheroArrastrado As String = String.Empty
        If args.Data.GetDataPresent(DataFormats.FileDrop, True) Then
            Dim numargin As String() = TryCast(args.Data.GetData(DataFormats.FileDrop, True), String())

            If numargin.Length = 1 Then
                ficheroArrastrado = numargin(0)
            End If
        End If
        If String.IsNullOrWhiteSpace(ficheroArrastrado) Then
            If args.Data.GetDataPresent(DataFormats.Text, True) Then
                ficheroArrastrado = TryCast(args.Data.GetData(DataFormats.Text, True), String)
            End If
        End If

        Dim resultado As String = AuxExtraerNombreFichero(ficheroArrastrado)
        Return resultado
    End Function

    ''' <summary>
    ''' FileInfo.Exists is False for a directory, so dragging a folder also yields an empty string.
    ''' </summary>
    Private Function AuxExtraerNombreFichero(textorecibido As String) As String
        Dim resultado As String = String.Empty

        If String.IsNullOrWhiteSpace(textorecibido) Then
            'No hay nada que hacer
        Else
            ' Refresh reloads the file state from disk before Exists is read. FullName turns a
            ' relative name into an absolute path based on the current directory. Text that is no
            ' valid path gives an empty result.
            Try
                Dim pointerFic As New FileInfo(textorecibido)
                pointerFic.Refresh()
                If pointerFic.Exists Then
                    resultado = pointerFic.FullName
                End If
            Catch ex As ArgumentException
            Catch ex As NotSupportedException
            Catch ex As PathTooLongException
            End Try
        End If

        Return resultado
    End Function

    ''' <summary>
    ''' Checks the current text with StringConvertToFileInfoValidationRule under the current
    ''' culture. Unlike ZValidarLaEntrada, it changes neither the text nor the error button.
    ''' </summary>
    Friend Function Validate() As ValidationResult
        If ControlLocalTextBox Is Nothing Then
            Dim errorMessage As String = "El control (ControlLocalTextBox) tiene un valor NULL"
            Return New ValidationResult(False, errorMessage)
        End If

        Using pointer As New StringConvertToFileInfoValidationRule
            Dim resultado As ValidationResult = pointer.Validate(ControlLocalTextBox.ZText, System.Globalization.CultureInfo.CurrentCulture)
            Return resultado
        End Using
    End Function

    ''' <summary>
    ''' Runs the full rule each time it is read; nothing is cached.
    ''' </summary>
    Public ReadOnly Property IsValid As Boolean
        Get
            Return Validate.IsValid
        End Get
    End Property


End Class
