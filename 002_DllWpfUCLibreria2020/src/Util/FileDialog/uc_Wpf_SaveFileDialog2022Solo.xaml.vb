' WPF user control around a single text box in which a file name for saving is entered: typed
' directly, chosen through a SaveFileDialog opened by a command, or dropped onto the box. The
' dialog and drop routes end in ZValidarLaEntrada, which rejects empty names and, while
' ZSoloAdmitirFicherosNuevos is True, names of files already on disk. On success it writes the
' name into the box; on failure it clears the box and shows ButtonError with the reason as
' tooltip. Text changes and button commands are re-raised as bubbling routed events so that parent
' elements can react. Error state is split: ZHayErrores reads only DescripcionDelError, set by
' ZSetError, while ZValidarLaEntrada changes only the button.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Dll_Wpf_UC_Libreria_2020.Util.Ficheros.Busquedas
Imports Microsoft.Win32


Namespace Util.FileDialog

Partial Public Class Uc_Wpf_SaveFileDialog2022Solo
    ''' Se sobreescribe el evento de tipo TextChanged, para renombrarlo a ZTextChanged
    ''' que tiene la ventaja de recibir los parámetros (Object, Ev)

    Public Custom Event ZTextChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            ' Handlers go into WPF's routed-event store under the registered event, not into a
            ' delegate field, so they are also reached when the event bubbles from this control.
            Me.AddHandler(ZTextChangedEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZTextChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Registered once for the type, with the Bubble strategy, so ancestors of the control can
    ''' handle ZTextChanged as well.
    ''' </summary>
    Private Shared ReadOnly ZTextChangedEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZTextChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_SaveFileDialog2022Solo))

    ''' <summary>
    ''' The custom event's RaiseEvent block is empty, so this method is the route that actually
    ''' reaches the handlers.
    ''' </summary>
    Protected Sub OnZTextChanged()
        Me.RaiseEvent(New RoutedEventArgs(ZTextChangedEventArgs))
    End Sub

    ''' <summary>
    ''' Raised after the delete command has emptied the text and hidden the error button.
    ''' </summary>
    Public Custom Event ZBotonBorrarPulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonBorrarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonBorrarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event

    Private Shared ReadOnly ZBotonBorrarPulsadoEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZBotonBorrarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_SaveFileDialog2022Solo))

    Protected Sub OnZBotonBorrarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonBorrarPulsadoEventArgs))
    End Sub

    ''' <summary>
    ''' Raised before the dialog opens, letting listeners prepare, for example by setting
    ''' ZDefaultExt.
    ''' </summary>
    Public Custom Event ZBotonShowDialogPulsadoStarting As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonShowDialogPulsadoStartingEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonShowDialogPulsadoStartingEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event

    Private Shared ReadOnly ZBotonShowDialogPulsadoStartingEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZBotonShowDialogPulsadoStarting", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_SaveFileDialog2022Solo))

    Protected Sub OnZBotonShowDialogPulsadoStarting()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonShowDialogPulsadoStartingEventArgs))
    End Sub

    ''' <summary>
    ''' Raised once AccionButtonEligeFichero has returned, whether the user accepted or cancelled
    ''' the dialog.
    ''' </summary>
    Public Custom Event ZBotonShowDialogPulsadoCompleted As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonShowDialogPulsadoCompletedEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonShowDialogPulsadoCompletedEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event

    Private Shared ReadOnly ZBotonShowDialogPulsadoCompletedEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZBotonShowDialogPulsadoCompleted", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_SaveFileDialog2022Solo))

    Protected Sub OnZBotonShowDialogPulsadoCompleted()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonShowDialogPulsadoCompletedEventArgs))
    End Sub
    ''' <summary>
    ''' The error button starts hidden, spell checking starts off, and ZResetError puts the generic
    ''' message into the button's tooltip.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ButtonError.Visibility = Visibility.Collapsed
        ZSpellCheck = False
        ZResetError()
    End Sub
    ''' <summary>
    ''' Clearing the box raises TextChanged, so ZTextChanged also fires.
    ''' </summary>
    Public Sub ZClear()
        ControlLocalTextBox.Clear()
    End Sub
    ''' <summary>
    ''' On every resize the caret moves after the last character and the box takes focus; for a
    ''' 20-character name, SelectionStart becomes 20.
    ''' </summary>
    Private Sub Uc_Wpf_OpenFileDialog2022Solo_SizeChanged(ByVal sender As Object, ByVal e As System.Windows.SizeChangedEventArgs) _
            Handles Me.SizeChanged
        ControlLocalTextBox.SelectionStart = ControlLocalTextBox.Text.Length
        ControlLocalTextBox.SelectionLength = 0
        ControlLocalTextBox.Focus()
    End Sub
    ''' <summary>
    ''' The inner event is marked handled so that it stops here, and parents get ZTextChanged
    ''' instead, whose plain RoutedEventArgs carries no change details.
    ''' </summary>
    Private Sub TextBoxEntraDirectorio_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) _
           Handles ControlLocalTextBox.TextChanged
        OnZTextChanged()
        e.Handled = True
    End Sub
    Public Property ZSpellCheck As Boolean
        Get
            Return ControlLocalTextBox.SpellCheck.IsEnabled
        End Get
        Set(value As Boolean)
            ControlLocalTextBox.SpellCheck.IsEnabled = value
        End Set
    End Property
    ''' <summary>
    ''' While ControlLocalTextBox is Nothing, reads return an empty string and writes are ignored;
    ''' the same guard is used in ZIsReadOnly.
    ''' </summary>
    Public Property ZText As String
        Get
            If ControlLocalTextBox Is Nothing Then Return String.Empty
            Return ControlLocalTextBox.Text
        End Get
        Set(value As String)
            If ControlLocalTextBox Is Nothing Then Exit Property
            ControlLocalTextBox.Text = value
        End Set
    End Property
    Public Property ZIsReadOnly As Boolean
        Get
            If ControlLocalTextBox Is Nothing Then Return False
            Return ControlLocalTextBox.IsReadOnly
        End Get
        Set(value As Boolean)
            If ControlLocalTextBox Is Nothing Then Exit Property
            ControlLocalTextBox.IsReadOnly = value
        End Set
    End Property
    ''' <summary>
    ''' Starting and Completed always bracket the dialog in that order, and the command is marked
    ''' handled so it goes no further up the tree.
    ''' </summary>
    Private Sub MenuFicheroSaveCmd_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        OnZBotonShowDialogPulsadoStarting()
        AccionButtonEligeFichero()
        OnZBotonShowDialogPulsadoCompleted()
        e.Handled = True
    End Sub
    ''' <summary>
    ''' The command is enabled only when the box holds non-whitespace text, so "  " disables it.
    ''' When the box is Nothing, the arguments are left untouched and unhandled.
    ''' </summary>
    Private Sub MenuFicheroSaveCmd_CanExecute(sender As System.Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)

        If ControlLocalTextBox Is Nothing Then Exit Sub
        If String.IsNullOrWhiteSpace(ControlLocalTextBox.Text) = True Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Setting Text raises ZTextChanged before ZBotonBorrarPulsado. DescripcionDelError is not
    ''' touched, so ZHayErrores keeps whatever value it had.
    ''' </summary>
    Private Sub MenuEdicionDeleteCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ControlLocalTextBox.Text = String.Empty
        'Caso de existir un error previo
        ButtonError.Visibility = Visibility.Collapsed
        ButtonError.ToolTip = String.Empty
        'End Caso de existir un error previo
        OnZBotonBorrarPulsado()
        e.Handled = True
    End Sub
    ''' <summary>
    ''' True for Nothing, "" or whitespace such as "   ".
    ''' </summary>
    Public Function ZIsEmpty() As Boolean
        Dim hay_error As Boolean = False

        If String.IsNullOrWhiteSpace(ZText) Then hay_error = True
        Return hay_error
    End Function
    Private Property DescripcionDelError As String
    ''' <summary>
    ''' True only after ZSetError stored a non-whitespace message; ZResetError makes it False again.
    ''' </summary>
    Public ReadOnly Property ZHayErrores As Boolean
        Get
            Return Not String.IsNullOrWhiteSpace(DescripcionDelError)
        End Get
    End Property
    ''' <summary>
    ''' Passing an empty message still shows the button, but ZHayErrores stays False.
    ''' </summary>
    Public Sub ZSetError(ByVal mensaje As String)
        DescripcionDelError = mensaje
        ButtonError.ToolTip = mensaje
        ButtonError.Visibility = Visibility.Visible
    End Sub
    ''' <summary>
    ''' After a reset the tooltip keeps a generic message rather than an empty string, although the
    ''' button is hidden.
    ''' </summary>
    Public Sub ZResetError()
        DescripcionDelError = String.Empty
        ButtonError.ToolTip = "[Error] El nombre de fichero tiene algún error [Normalmente esta vacío]"

        ButtonError.Visibility = Visibility.Collapsed
    End Sub

    ''' <summary>
    ''' A message stored by ZSetError takes priority; without one, the fixed description from
    ''' AccionComponerMensajeParaButtonError is shown. The box offers only OK.
    ''' </summary>
    Private Sub ButtonError_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim mensaje_para_usuario As String = DescripcionDelError

        If String.IsNullOrWhiteSpace(mensaje_para_usuario) = True Then mensaje_para_usuario = AccionComponerMensajeParaButtonError()

        Dim resultado As MessageBoxResult = System.Windows.MessageBox.Show(mensaje_para_usuario, "ERROR",
                                                                                    MessageBoxButton.OK,
                                                                                    MessageBoxImage.Error,
                                                                                    MessageBoxResult.OK,
                                                                                    MessageBoxOptions.None)
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Each WriteLine ends in Environment.NewLine, so the result is a multi-line text that ends in
    ''' a line break after "/ Eof".
    ''' </summary>
    Private Function AccionComponerMensajeParaButtonError() As String
        Dim msj_para_usuario As String
        Using sin As New StringWriter
            sin.WriteLine("Descripción")
            sin.WriteLine("Este control se usa para introducir un nombre de fichero que NO exista en el disco")
            sin.WriteLine("Con objeto de grabar un texto, sin peligro de sobrescribir alguna información.")
            sin.WriteLine("-")
            sin.WriteLine("Problema")
            sin.WriteLine("O bien, falta introducir un nombre de fichero")
            sin.WriteLine("O bien, el nombre de fichero introducido existe en el disco")
            sin.WriteLine("/ Eof")
            sin.Flush()
            msj_para_usuario = sin.ToString
        End Using
        Return msj_para_usuario
    End Function
    ''' <summary>
    ''' ZAddExtension and ZDefaultExt are copied into a new dialog each time it opens, so changes
    ''' take effect on the next opening.
    ''' </summary>
    Public Property ZAddExtension As Boolean = True
    Private CampoZDefaultExt As String = String.Empty
    ''' <summary>
    ''' Stored with a leading dot: "txt" becomes ".txt", ".csv" is kept, and Nothing or whitespace
    ''' becomes "".
    ''' </summary>
    Public Property ZDefaultExt As String
        Get
            Return CampoZDefaultExt
        End Get
        Set(value As String)
            If String.IsNullOrWhiteSpace(value) Then
                CampoZDefaultExt = String.Empty
            Else
                If value.StartsWith(".") = False Then value = "." & value
                CampoZDefaultExt = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The error button is hidden before the dialog opens. A cancelled dialog leaves the text
    ''' unchanged and the button hidden, even if an error was showing before.
    ''' </summary>
    Private Sub AccionButtonEligeFichero()
        ButtonError.Visibility = Visibility.Collapsed 'Ocultar el triángulo de error
        Dim FileDialog1 As New Microsoft.Win32.SaveFileDialog With
            {
            .Title = "Escribe un nombre de fichero que NO exista",
            .CheckFileExists = False,
            .ValidateNames = True,
            .AddExtension = ZAddExtension,
            .DefaultExt = ZDefaultExt
            }
        ' Non-empty text is offered as the starting name in the dialog.
        If ControlLocalTextBox.Text.Length > 0 Then FileDialog1.FileName = ControlLocalTextBox.Text
        'Mostrar la ventana de diálogo para que el usuario pueda escribir el nombre del fichero
        Dim opResult As Nullable(Of Boolean) = FileDialog1.ShowDialog()
        'La ventana de diálogo ha sido aceptada
        If opResult.GetValueOrDefault = True Then
            ' GetValueOrDefault turns a Nothing result into False, so only an explicit acceptance
            ' reaches validation.
            ZValidarLaEntrada(FileDialog1.FileName)
            ' Runs after validation, so when validation has emptied the box the caret goes to
            ' position 0.
            ControlLocalTextBox.SelectionStart = ControlLocalTextBox.Text.Length
            ControlLocalTextBox.SelectionLength = 0
            ControlLocalTextBox.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Checks the current text. On failure that text is erased from the box, not only flagged.
    ''' </summary>
    Public Function ZValidarLaEntrada() As Boolean
        Return ZValidarLaEntrada(ControlLocalTextBox.Text)
    End Function
    Public Property ZSoloAdmitirFicherosNuevos As Boolean = True
    ''' <summary>
    ''' Example: with ZSoloAdmitirFicherosNuevos True, an existing "C:\datos\a.txt" returns False,
    ''' empties the box and sets the "Ya existe" tooltip; a new path returns True and is written
    ''' into the box. Either way, writing Text raises ZTextChanged.
    ''' </summary>
    Public Function ZValidarLaEntrada(ByVal paramNombreFichero As String) As Boolean
        Dim resultado_final As Boolean = True
        Dim resultado_parcial As Boolean = True
        Dim mensaje As String = String.Empty
        'Vbuleano para saber si se pasa la validación
        If String.IsNullOrWhiteSpace(paramNombreFichero) Then
            resultado_parcial = False
            mensaje = "Falta el nombre del fichero. No se admiten cadenas vacías"
        End If
        If resultado_parcial = True Then
            'Validación de que el fichero seleccionado ya exista
            If ZSoloAdmitirFicherosNuevos = True Then
                If File.Exists(paramNombreFichero) = True Then
                    resultado_parcial = False
                    mensaje = "Este fichero Ya existe en el disco. Solo se admiten ficheros nuevos"
                End If
            End If
            'End Validación de que el fichero seleccionado ya exista
        End If
        ' resultado_final is never changed from True, so this branch means the checks passed.
        If resultado_parcial = resultado_final Then
            ButtonError.Visibility = Visibility.Collapsed
            ButtonError.ToolTip = String.Empty
            ControlLocalTextBox.Text = paramNombreFichero
        Else
            ButtonError.Visibility = Visibility.Visible
            ControlLocalTextBox.Text = String.Empty
            ButtonError.ToolTip = mensaje
        End If
        Return resultado_parcial
    End Function
    Private Sub EventoPreviewDragOver(ByVal sender As Object, ByVal args As DragEventArgs)
        ' The effect is chosen again on every DragOver, as on DragEnter, and marked handled so the
        ' text box's own drag handling does not change it.
        args.Effects = If(String.IsNullOrWhiteSpace(GetFicheroArrastrado(args)), DragDropEffects.None, DragDropEffects.Copy)
        args.Handled = True
    End Sub
    ''' <summary>
    ''' Uses the same rule as DragOver: Copy only when GetFicheroArrastrado yields a name.
    ''' </summary>
    Private Sub EventoPreviewDragEnter(ByVal sender As Object, ByVal args As DragEventArgs)
        Dim dir As String = GetFicheroArrastrado(args)
        If String.IsNullOrWhiteSpace(dir) = False Then
            args.Effects = DragDropEffects.Copy
        Else
            args.Effects = DragDropEffects.None
        End If
        args.Handled = True
    End Sub
    ''' <summary>
    ''' An empty result is rejected as a missing name. Because GetFicheroArrastrado yields only
    ''' files that exist, a drop also fails while ZSoloAdmitirFicherosNuevos is True.
    ''' </summary>
    Private Sub EventoPreviewDrop(ByVal sender As Object, args As DragEventArgs)
        Dim dir As String = GetFicheroArrastrado(args)
        ZValidarLaEntrada(dir)
        args.Handled = True
    End Sub
    ''' <summary>
    ''' The FileDrop format is used only when exactly one path is dropped; with two files, the Text
    ''' format is tried next. Either result must pass AuxExtraerNombreFichero.
    ''' </summary>
    Private Function GetFicheroArrastrado(args As DragEventArgs) As String
        Dim dir As String = String.Empty

        If args.Data.GetDataPresent(DataFormats.FileDrop, True) Then
            Dim dirs() As String = TryCast(args.Data.GetData(DataFormats.FileDrop, True), String())
            If (dirs.Length = 1) Then dir = dirs(0)
        End If
        If String.IsNullOrWhiteSpace(dir) Then
            If args.Data.GetDataPresent(DataFormats.Text, True) Then
                dir = TryCast(args.Data.GetData(DataFormats.Text, True), String)
            End If
        End If
        Dim resultado As String = AuxExtraerNombreFichero(dir)
        Return resultado
    End Function
    ''' <summary>
    ''' Returns a full path only for a file found on disk. A relative name is resolved against the
    ''' current directory by FileInfo.FullName.
    ''' </summary>
    Private Function AuxExtraerNombreFichero(ByVal textorecibido As String) As String
        Dim resultado As String = String.Empty
        If String.IsNullOrWhiteSpace(textorecibido) = True Then Return resultado
        ' Refresh reloads the state from disk before Exists is read. Text that is no valid path
        ' gives an empty result.
        Try
            Dim datos As New FileInfo(textorecibido)
            datos.Refresh()
            If datos.Exists = False Then Return resultado
            resultado = datos.FullName
        Catch ex As ArgumentException
        Catch ex As NotSupportedException
        Catch ex As PathTooLongException
        End Try
        Return resultado
    End Function

    ''' <summary>
    ''' Checks only the current text, through StringConvertToFileInfoValidationRule with the current
    ''' culture; the rule is disposed after use. It neither reads nor changes the error button or
    ''' DescripcionDelError.
    ''' </summary>
    Friend Function Validate() As ValidationResult
        Dim resultado As ValidationResult

        If ControlLocalTextBox Is Nothing Then Return New ValidationResult(False, "El control (ControlLocalTextBox) tiene un valor NULL")

        Using nueva_regla_de_validacion As New StringConvertToFileInfoValidationRule
            resultado = nueva_regla_de_validacion.Validate(ControlLocalTextBox.Text, System.Globalization.CultureInfo.CurrentCulture)
        End Using
        Return resultado
    End Function
    ''' <summary>
    ''' Re-runs Validate on every read; no result is cached.
    ''' </summary>
    Public ReadOnly Property IsValid As Boolean
        Get
            Return Validate().IsValid
        End Get
    End Property

End Class
End Namespace
