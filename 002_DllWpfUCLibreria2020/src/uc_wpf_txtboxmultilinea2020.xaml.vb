' A WPF user control that works as a simple notepad around an inner text box, ControlLocalTextBox,
' and passes most of its public properties and methods through to that box. Font and colour
' settings persist in an XML file: loading the control reads them, and unloading it or confirming
' the font or colour dialog writes them. Both reading and writing build the same path from the
' control's Name. Command bindings run the file, edit, format and help actions, with CanExecute
' handlers that mostly check whether there is any text or selection. The inner box's change event
' is raised again as this control's own bubbling routed event, and drag and drop accept a single
' file path or plain text.
Option Explicit On
Option Strict On

Imports System
Imports System.IO
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Imports Dll_Wpf_UC_Libreria_2020.Util.IO
Imports Dll_Wpf_UC_Libreria_2020.Util.IO.Printer
Imports Dll_Wpf_UC_Libreria_2020.Util.NomFic
Imports Dll_Wpf_UC_Libreria_2020.Util.Lanzar

''' <summary>
''' Some pass-through members return a default when ControlLocalTextBox is Nothing (empty string,
''' False, 0, NoWrap). Others, such as ZSpellCheck, ZBackground, ZSelectedText and ZCopyAll, call
''' the inner box directly with no such check.
''' </summary>
Public Class Uc_Wpf_TxtBoxMultiLinea2020
    Implements IMyTextBox

    ''' <summary>
    ''' Registered once for the type with a bubbling strategy, so any ancestor element can listen
    ''' for ZValueChanged from this control unless a handler below it marks the event handled.
    ''' </summary>
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZValueChanged",
                                         RoutingStrategy.Bubble,
                                         GetType(RoutedEventHandler),
                                         GetType(Uc_Wpf_TxtBoxMultiLinea2020))

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' WPF can raise Loaded more than once, for example when the control is removed and added back
    ''' to the tree, and each time the saved settings are read again.
    ''' </summary>
    Private Sub Uc_Wpf_TxtBoxMultiLinea2020_Loaded(sender As Object, e As RoutedEventArgs) Handles MyClass.Loaded
        DeSerializa()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Saving on unload keeps font or colour changes made through the properties or the inner box,
    ''' not only those made through the dialogs.
    ''' </summary>
    Private Sub Uc_Wpf_TxtBoxMultiLinea2020_Unloaded(sender As Object, e As RoutedEventArgs) Handles MyClass.Unloaded
        Serializa()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Builds the path exactly as Serializa does, and the two must stay in step or settings would
    ''' be saved to one file and read from another. Unnamed controls share the default file. A
    ''' control named "txtNotas" uses txtNotas.xml in the default file's directory. A missing file
    ''' leaves the current look unchanged. Any exception is swallowed, so a damaged file also leaves
    ''' the current look.
    ''' </summary>
    Private Sub DeSerializa()
        Try
            'Nombre a un fichero.
            Using tb = TextBoxToXml.CreateNew
                'Siempre se usa un fichero con un nombre
                Dim nombreFXX = tb.XMLGetNombreFichero(tb.XMLGetNombreNodoRaiz)
                ' No vale cualquier nombre de fichero para el xml, hay que crearlo indicando una ruta
                If (Not String.IsNullOrWhiteSpace(Me.Name)) Then
                    ' Keeps only the directory of the default file and replaces the file name, so
                    ' each named control gets its own settings file.
                    nombreFXX = $"{System.IO.Path.GetDirectoryName(nombreFXX)}\{Me.Name}.xml"
                End If
                '------------------------------------------------------------------------------------
                If Not System.IO.File.Exists(nombreFXX) Then
                    Exit Sub
                End If
                '------------------------------------------------------------------------------------
                tb.XMLOpenFile(nombreFXX)
                ' The font and colour values are applied only after XMLOpenFile has read the file,
                ' so every value comes from the file just opened.
                Me.ControlLocalTextBox.FontFamily = tb.ZFontFamily
                Me.ControlLocalTextBox.FontStyle = tb.ZFontStyle
                Me.ControlLocalTextBox.FontWeight = tb.ZFontWeight
                Me.ControlLocalTextBox.FontStretch = tb.ZFontStretch
                Me.ControlLocalTextBox.FontSize = tb.ZFontSize
                Me.ControlLocalTextBox.ZBackground = tb.ZBackground
                Me.ControlLocalTextBox.Foreground = tb.ZForeground
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Always creates or overwrites the settings file at the path derived from Name. It runs on
    ''' unload and right after the font or colour dialog is confirmed, and write errors are
    ''' swallowed silently.
    ''' </summary>
    Private Sub Serializa()
        Try
            Using tb = TextBoxToXml.CreateNew
                'Siempre se usa un fichero con un nombre
                Dim nombreFXX = tb.XMLGetNombreFichero(tb.XMLGetNombreNodoRaiz)
                ' No vale cualquier nombre de fichero para el xml, hay que crearlo indicando una ruta
                If (Not String.IsNullOrWhiteSpace(Me.Name)) Then
                    nombreFXX = $"{System.IO.Path.GetDirectoryName(nombreFXX)}\{Me.Name}.xml"
                End If
                ' The seven values copied here match the seven DeSerializa restores; adding a
                ' setting means changing both methods.
                tb.ZFontFamily = Me.ControlLocalTextBox.FontFamily
                tb.ZFontStyle = Me.ControlLocalTextBox.FontStyle
                tb.ZFontWeight = Me.ControlLocalTextBox.FontWeight
                tb.ZFontStretch = Me.ControlLocalTextBox.FontStretch
                tb.ZFontSize = Me.ControlLocalTextBox.FontSize
                tb.ZBackground = Me.ControlLocalTextBox.ZBackground
                tb.ZForeground = Me.ControlLocalTextBox.Foreground
                ' Written only after every value has been copied, so the file holds one complete
                ' snapshot.
                tb.XMLSaveFile(nombreFXX)
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Null or empty text, and a read-only box, leave the content unchanged. The new text follows
    ''' the existing text and ends with a line break, so each call adds one line. From an empty box,
    ''' "abc" and then "def" give "abc", a line break, "def" and a line break.
    ''' </summary>
    Public Sub ZAppendLine(ByVal paramTextoQueSeAñade As String)
        ' Guards the case where the inner box does not exist yet, as the other pass-through
        ' members do.
        If Me.ControlLocalTextBox Is Nothing Then Exit Sub
        '---------------------------------------------------------
        If Not String.IsNullOrEmpty(paramTextoQueSeAñade) Then
            If Me.ControlLocalTextBox.ZIsReadOnly = False Then
                ' StringWriter.WriteLine appends the writer's NewLine, which by default is
                ' Environment.NewLine, so the added line ends with the platform line break.
                Using msg As New StringWriter
                    msg.Write(Me.ControlLocalTextBox.ZText)
                    msg.WriteLine(paramTextoQueSeAñade)
                    msg.Flush()
                    ' The whole text is rebuilt and assigned again, not inserted at the caret.
                    Me.ControlLocalTextBox.ZText = msg.ToString
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' The handlers are stored in the routed event system, so both VB AddHandler and XAML
    ''' attachment work. The RaiseEvent block is empty, so raising goes through OnValueChanged.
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
    ''' The new RoutedEventArgs takes this control as its source, so listeners see the user control
    ''' and not the inner box.
    ''' </summary>
    Protected Sub OnValueChanged()
        ' Raise the RoutedEvent. 
        Me.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub
    ''' <summary>
    ''' The event is raised again first, then the inner event is marked handled. Ancestors then see
    ''' one notification from this control, not one from the inner box as well.
    ''' </summary>
    Private Sub ControlLocalTextBox_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlLocalTextBox.ZValueChanged
        OnValueChanged()
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Habilita (true) o no (false) el chequeo del texto de errores ortográficos
    ''' </summary>
    Public Property ZSpellCheck() As Boolean Implements IMyTextBox.ZSpellCheck
        Get
            ' No Nothing check here, unlike ZText or ZIsReadOnly.
            Return Me.ControlLocalTextBox.ZSpellCheck
        End Get
        Set(ByVal value As Boolean)
            Me.ControlLocalTextBox.ZSpellCheck = value
        End Set
    End Property
    ''' <summary>
    ''' El texto (colección de caracteres) que tiene el control local
    ''' </summary>
    Public Property ZText As String Implements IMyTextBox.ZText
        Get
            ' Returns an empty string rather than Nothing before the inner box exists, so callers
            ' can read Length safely.
            If Me.ControlLocalTextBox Is Nothing Then Return String.Empty
            Return Me.ControlLocalTextBox.ZText
        End Get
        Set(ByVal value As String)
            If Me.ControlLocalTextBox Is Nothing Then Exit Property
            Me.ControlLocalTextBox.ZText = value
        End Set
    End Property
    ''' <summary>
    ''' Devuelve el estado de la propiedad IsReadOnly.(?)
    ''' </summary>
    Public Property ZIsReadOnly() As Boolean Implements IMyTextBox.ZIsReadOnly
        Get
            ' Reports False, meaning editable, when there is no inner box.
            If Me.ControlLocalTextBox Is Nothing Then Return False
            Return Me.ControlLocalTextBox.ZIsReadOnly
        End Get
        Set(ByVal value As Boolean)
            If Me.ControlLocalTextBox Is Nothing Then Exit Property
            Me.ControlLocalTextBox.ZIsReadOnly = value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el color del fondo del control.
    ''' </summary>
    Public Property ZBackground() As Brush Implements IMyTextBox.ZBackground
        Get
            ' This is the same inner ZBackground that Serializa stores, so a value set here is
            ' persisted on unload.
            Return Me.ControlLocalTextBox.ZBackground
        End Get
        Set(ByVal value As Brush)
            Me.ControlLocalTextBox.ZBackground = value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el color del primer plano del control.
    ''' </summary>
    Public Property ZForeground() As Brush
        Get
            ' Reads the inner box's Foreground, which is the property Serializa stores and the
            ' colour dialog starts from.
            Return Me.ControlLocalTextBox.Foreground
        End Get
        Set(ByVal value As Brush)
            Me.ControlLocalTextBox.ZForeground = value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el texto seleccionado actualmente en el control.
    ''' </summary>
    ''' <returns>El texto seleccionado actualmente.</returns>
    Public Property ZSelectedText() As String Implements IMyTextBox.ZSelectedText
        Get
            Return Me.ControlLocalTextBox.ZSelectedText
        End Get
        Set(ByVal value As String)
            Me.ControlLocalTextBox.ZSelectedText = value
        End Set
    End Property
    ''' <summary>
    ''' Returns 0 when there is no inner box; the setter has no such check.
    ''' </summary>
    Public Property ZSelectionStart() As Integer Implements IMyTextBox.ZSelectionStart
        Get
            If Me.ControlLocalTextBox Is Nothing Then Return 0
            Return Me.ControlLocalTextBox.ZSelectionStart
        End Get
        Set(ByVal value As Integer)
            Me.ControlLocalTextBox.ZSelectionStart = value
        End Set
    End Property
    Public Property ZSelectionLength() As Integer Implements IMyTextBox.ZSelectionLength
        Get
            If Me.ControlLocalTextBox Is Nothing Then Return 0
            Return Me.ControlLocalTextBox.ZSelectionLength
        End Get
        Set(ByVal value As Integer)
            Me.ControlLocalTextBox.ZSelectionLength = value
        End Set
    End Property
    ''' <summary>
    ''' NoWrap is the fallback reported when the inner box is missing.
    ''' </summary>
    Public Property ZTextWrapping() As TextWrapping Implements IMyTextBox.ZTextWrapping
        Get
            If Me.ControlLocalTextBox Is Nothing Then Return TextWrapping.NoWrap
            Return Me.ControlLocalTextBox.ZTextWrapping
        End Get
        Set(ByVal value As TextWrapping)
            Me.ControlLocalTextBox.ZTextWrapping = value
        End Set
    End Property

    ''' <summary>
    ''' Does nothing when there is no inner box.
    ''' </summary>
    Public Sub ZScrollToEnd() Implements IMyTextBox.ZScrollToEnd
        If Me.ControlLocalTextBox Is Nothing Then Exit Sub
        Me.ControlLocalTextBox.ZScrollToEnd()
    End Sub

    ''' <summary>
    ''' Borra toda la colección de caracteres del Control.
    ''' </summary>
    Public Sub ZClear() Implements IMyTextBox.ZClear
        ' Clears through the inner box; does nothing when it is missing.
        If Me.ControlLocalTextBox Is Nothing Then Exit Sub
        Me.ControlLocalTextBox.ZClear()
    End Sub
    ''' <summary>
    ''' Delegates directly, without the Nothing check that ZSelectAll has.
    ''' </summary>
    Public Sub ZCopyAll() Implements IMyTextBox.ZCopyAll
        Me.ControlLocalTextBox.ZCopyAll()
    End Sub

    ''' <summary>
    ''' Método que selecciona todo el texto del Control.
    ''' </summary>
    Public Sub ZSelectAll() Implements IMyTextBox.ZSelectAll
        ' Selects through the inner box; does nothing when it is missing.
        If Me.ControlLocalTextBox Is Nothing Then Exit Sub
        Me.ControlLocalTextBox.ZSelectAll()
    End Sub

    ''' <summary>
    ''' New clears the text at once, without asking first and without saving the current text.
    ''' </summary>
    Private Sub FileNewCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZClear()
        e.Handled = True
    End Sub
    Private Sub FileNewCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The file is read only when ShowDialog returns True; False or Nothing, from a cancelled
    ''' dialog, does nothing. The loaded text replaces the whole content. Any error from the dialog
    ''' or the read is shown in a message box, and the command is marked handled either way.
    ''' </summary>
    Private Sub FileOpenCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Try
            Using wodlg = New NombreDeFicheroOpenFileDialog2021
                If wodlg.ShowDialog = True Then
                    Using flt = New FileLoadTxtCqs2021(wodlg.NombreFicheroFileInfo)
                        flt.ExecuteTrabajo()
                        Me.ControlLocalTextBox.ZText = flt.TextoLeidoDelDisco
                    End Using
                End If
            End Using
        Catch ex As Exception
            Dim result As MessageBoxResult = MessageBox.Show(ex.Message, "ERROR", MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
        End Try
        e.Handled = True
    End Sub
    Private Sub FileOpenCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Writes the full current text to the chosen file, with the same cancel and error handling as
    ''' Open.
    ''' </summary>
    Private Sub FileSaveCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Try
            Using wodlg As New NombreDeFicheroSaveFileDialog2021()
                If wodlg.ShowDialog = True Then
                    Using fst = New FileSaveTxtCqs2021(wodlg.NombreFicheroFileInfo)
                        fst.TextoQueSeGrabaEnDisco = Me.ControlLocalTextBox.ZText
                        fst.ExecuteTrabajo()
                    End Using
                End If
            End Using
        Catch ex As Exception
            Dim result As MessageBoxResult = MessageBox.Show(ex.Message, "ERROR", MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
        End Try
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Tied to HayTexto, so Save is disabled while the box is empty; WPF queries this again as
    ''' input changes.
    ''' </summary>
    Private Sub FileSaveCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = HayTexto()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Sends the whole text to the print helper. There is no Try block here, unlike Open and Save.
    ''' </summary>
    Private Sub FilePrintCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Using pb = Wpf_ImpresionFlowDocument.CreateNew
            pb.TextoParaImprimir = Me.ControlLocalTextBox.ZText
            pb.PrintDialog()
        End Using
        e.Handled = True
    End Sub
    Private Sub FilePrintCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = HayTexto()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Passes the whole text to the mail helper, which hands it on to the mail handler.
    ''' </summary>
    Private Sub FileEnviarEmailCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Using wpfmc = WpfSendCorreo.CreateNew
            wpfmc.TextoQueSeEnviaPorCorreo = Me.ControlLocalTextBox.ZText
            wpfmc.SendMensajeCorreoEToGestorCorreos()
        End Using
        e.Handled = True
    End Sub
    Private Sub FileEnviarEmailCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = HayTexto()
        e.Handled = True
    End Sub

    Private Sub EdicionCutCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZMenuEdicionCut()
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Cut and Copy are enabled only while some text is selected.
    ''' </summary>
    Private Sub EdicionCutCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = HayTextoSeleccionado()
        e.Handled = True
    End Sub

    Private Sub EdicionCopyCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZMenuEdicionCopy()
        e.Handled = True
    End Sub
    Private Sub EdicionCopyCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = HayTextoSeleccionado()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Selects everything before copying, so the whole text stays selected after the command.
    ''' </summary>
    Private Sub MenuEdicionCopyAllCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZMenuEdicionSelectAll()
        Me.ControlLocalTextBox.ZMenuEdicionCopyAll()
        e.Handled = True
    End Sub
    Private Sub MenuEdicionCopyAllCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = HayTexto()
        e.Handled = True
    End Sub

    Private Sub EdicionPasteCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZMenuEdicionPaste()
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Paste is always enabled, whatever the clipboard holds.
    ''' </summary>
    Private Sub EdicionPasteCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    Private Sub EdicionSelectAllCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZMenuEdicionSelectAll()
        e.Handled = True
    End Sub
    Private Sub EdicionSelectAllCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = HayTexto()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The dialog starts with the current family, size, style and weight. FontStretch is not passed
    ''' in, so it keeps its value.
    ''' </summary>
    Private Sub EdicionFontDialogCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim wf = New WindowFuentesDialog With
            {
                .ZFontFamily = Me.ControlLocalTextBox.FontFamily,
                .ZFontSize = Me.ControlLocalTextBox.FontSize,
                .ZFontStyle = Me.ControlLocalTextBox.FontStyle,
                .ZFontWeight = Me.ControlLocalTextBox.FontWeight
            }
        ' On confirmation the four values are applied and saved at once, so they survive even if
        ' the control is never unloaded. The window is closed in both branches.
        If wf.ShowDialog = True Then
            Me.ControlLocalTextBox.FontFamily = wf.ZFontFamily
            Me.ControlLocalTextBox.FontSize = wf.ZFontSize
            Me.ControlLocalTextBox.FontStyle = wf.ZFontStyle
            Me.ControlLocalTextBox.FontWeight = wf.ZFontWeight
            Serializa()
        End If
        wf.Close()
        e.Handled = True
    End Sub
    Private Sub EdicionFontDialogCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The colour dialog starts with the current background and foreground brushes.
    ''' </summary>
    Private Sub EdicionColorDialogCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim wctd = New WindowColorTextoDialog With
            {
                .ZTextoBackground = Me.ControlLocalTextBox.ZBackground,
                .ZTextoForeground = Me.ControlLocalTextBox.Foreground
            }
        If wctd.ShowDialog = True Then
            ' Goes through this control's own ZBackground and ZForeground setters, then saves at
            ' once as the font dialog does.
            Me.ZBackground = wctd.ZTextoBackground
            Me.ZForeground = wctd.ZTextoForeground
            Serializa()
        End If
        wctd.Close()
        e.Handled = True
    End Sub
    Private Sub EdicionColorDialogCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Formats the current local time as a space, year/month/day hour:minute, and a space. The year
    ''' is padded to four digits and the other fields to two, so 9:05 becomes "09:05". DateTime.Hour
    ''' runs from 0 to 23, giving a 24-hour clock.
    ''' </summary>
    Private Sub EdicionInsertarFechaCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim ahora As DateTime = DateTime.Now
        Dim s0 As String = String.Format(" {0,4:0000}/{1,2:00}/{2,2:00} {3,2:00}:{4,2:00} ",
                                         ahora.Year,
                                         ahora.Month,
                                         ahora.Day,
                                         ahora.Hour,
                                         ahora.Minute)
        ' Written through ZSelectedText, so the stamp goes where the selection is rather than at
        ' the end of the text.
        Me.ControlLocalTextBox.ZSelectedText = s0
        e.Handled = True
    End Sub
    Private Sub EdicionInsertarFechaCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The toolbar button flips the menu item's check and then sets wrapping from it, so the menu
    ''' and the wrapping state stay in step.
    ''' </summary>
    Private Sub BotonAjusteDeLineaCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.MenuAjusteDeLinea.IsChecked = Not Me.MenuAjusteDeLinea.IsChecked
        If Me.MenuAjusteDeLinea.IsChecked = True Then
            Me.ControlLocalTextBox.ZTextWrapping = TextWrapping.Wrap
        Else
            Me.ControlLocalTextBox.ZTextWrapping = TextWrapping.NoWrap
        End If
        e.Handled = True
    End Sub
    Private Sub BotonAjusteDeLineaCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Here the menu item's current check state is read without being flipped, and wrapping is set
    ''' from it.
    ''' </summary>
    Private Sub BotonMenuItemAjusteDeLineaCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        If Me.MenuAjusteDeLinea.IsChecked = True Then
            Me.ControlLocalTextBox.ZTextWrapping = TextWrapping.Wrap
        Else
            Me.ControlLocalTextBox.ZTextWrapping = TextWrapping.NoWrap
        End If
    End Sub
    Private Sub BotonMenuItemAjusteDeLineaCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Flips the menu check and the spell-check flag separately, so they agree only if they agreed
    ''' before.
    ''' </summary>
    Private Sub BotonCorrectorOrtograficoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.MenuItemSpellChecker.IsChecked = Not Me.MenuItemSpellChecker.IsChecked
        ZSpellCheck = Not ZSpellCheck
        e.Handled = True
    End Sub
    Private Sub BotonCorrectorOrtograficoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Flips only the spell-check flag and leaves the menu check as it is.
    ''' </summary>
    Private Sub BotonMenuItemCorrectorOrtograficoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ZSpellCheck = Not ZSpellCheck
        e.Handled = True
    End Sub
    Private Sub BotonMenuItemCorrectorOrtograficoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    Private Sub AyudaHelpCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        MostrarMensajeAyuda()
        e.Handled = True
    End Sub
    Private Sub AyudaHelpCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Any character counts, whitespace and line breaks included, so a box holding one line break
    ''' enables Save, Print, Email, Copy All and Select All.
    ''' </summary>
    Private Function HayTexto() As Boolean
        If Me.ControlLocalTextBox Is Nothing Then Return False
        '---------------------------------------------------------------
        Dim rv As Boolean = False
        If Me.ControlLocalTextBox.ZText.Length > 0 Then rv = True
        Return rv
    End Function

    ''' <summary>
    ''' Same rule as HayTexto, applied to the current selection, for Cut and Copy.
    ''' </summary>
    Private Function HayTextoSeleccionado() As Boolean
        If Me.ControlLocalTextBox Is Nothing Then Return False
        '---------------------------------------------------------------
        Dim rv As Boolean = False
        If Me.ControlLocalTextBox.ZSelectedText.Length > 0 Then rv = True
        Return rv
    End Function

    ''' <summary>
    ''' Shows a fixed informational message; the returned button is not used.
    ''' </summary>
    Private Sub MostrarMensajeAyuda()
        Dim result As MessageBoxResult =
            MessageBox.Show("Este control se comporta como un [Block de notas] simplificado",
                            "Ayuda",
                            MessageBoxButton.OK,
                            MessageBoxImage.Information,
                            MessageBoxResult.OK,
                            MessageBoxOptions.None)
    End Sub

    ' Using the DragEnter event to determine the data object has been dragged into the boundary of the control.
    ' This event is used to give feedback to the user as to if the drop is allowed.
    Private Sub EventoPreviewDragOver(ByVal sender As Object, ByVal args As DragEventArgs)
        ' Indicates whether a drop is allowed at this location, as on enter.
        args.Effects = If(String.IsNullOrWhiteSpace(GetFicheroArrastrado(args)), DragDropEffects.None, DragDropEffects.Copy)
        ' Marking the preview event handled keeps the inner text box's own drag handling from
        ' replacing the effect chosen here.
        args.Handled = True
    End Sub
    ''' <summary>
    ''' Applies the same rule as drag-over, so the cursor feedback is correct from the moment the
    ''' drag enters.
    ''' </summary>
    Private Sub EventoPreviewDragEnter(ByVal sender As Object, ByVal args As DragEventArgs)
        If Not String.IsNullOrWhiteSpace(GetFicheroArrastrado(args)) Then
            args.Effects = DragDropEffects.Copy
        Else
            args.Effects = DragDropEffects.None
        End If
        args.Handled = True
    End Sub

    ''' <summary>
    ''' The dropped string replaces the whole content. For a file this is the file's path, not its
    ''' contents; for dropped text it is that text. An empty result leaves the box unchanged.
    ''' </summary>
    Private Sub EventoPreviewDrop(sender As Object, args As DragEventArgs)
        Dim fx = GetFicheroArrastrado(args)
        If Not String.IsNullOrWhiteSpace(fx) Then
            Me.ControlLocalTextBox.ZText = fx
        End If
        args.Handled = True
    End Sub

    ''' <summary>
    ''' A file drop is preferred, but only when exactly one file is dropped; dropping two files
    ''' gives empty here. If no single path was found, the method falls back to the Text format. For
    ''' example, two files with no text give empty and the drop is refused, while text dragged from
    ''' another application is returned as it is.
    ''' </summary>
    Private Function GetFicheroArrastrado(ByVal args As DragEventArgs) As String
        Dim fx As String = String.Empty
        '---------------------------------------------------------------
        If args.Data.GetDataPresent(DataFormats.FileDrop, True) Then
            Dim Files = TryCast(args.Data.GetData(DataFormats.FileDrop, True), String())
            If Files.Length = 1 Then
                fx = Files(0)
            End If
        End If
        '---------------------------------------------------------------
        If String.IsNullOrWhiteSpace(fx) Then
            If args.Data.GetDataPresent(DataFormats.Text, True) Then
                fx = TryCast(args.Data.GetData(DataFormats.Text, True), String)
            End If
        End If
        '---------------------------------------------------------------
        Return fx
    End Function

End Class
