' Wraps an inner multiline text box, ControlLocalTextBox, in a user control with a notepad-style
' menu of file, edit, format, view, tools and help commands, many of which forward to members of
' that inner control or of its ObjetoContenidoMenuArchivo object. The constructor restores menu
' check marks from an INI file and font and colors from an XML file. Menu toggles and Unloaded
' write the INI back, and the font and color dialogs write the XML back. Changes in the inner
' control are re-raised as this control's own bubbling ZValueChanged event, and the Archivo menu
' header gets a leading asterisk while there is unsaved text. CanExecute handlers enable commands
' by selection, text presence or pending-save state, and the ones that test selection move focus
' into the inner control.
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini

Imports Dll_Wpf_UC_Libreria_2020.Util.Menus


Public Class Uc_Wpf_TxtBoxMultiLinea2021
    Implements IMyTextBox


    ''' <summary>
    ''' Order matters: InitializeComponent creates the menu items and ControlLocalTextBox, and both
    ''' restore steps below write into those elements.
    ''' </summary>
    Public Sub New()

        'Aquí debe ir el código necesario para la inicialización de la página
        Me.InitializeComponent()

        ' Any INI read error is rethrown from here, so it escapes the constructor and the control
        ' is not created.
        LeerDatosVentanaDeIni()
        ' XML errors are swallowed inside the call, so a missing or unreadable file leaves the
        ' defaults from the markup.
        DeSerializaTextBoxToXml()


    End Sub

#Region "Propiedades_Generales_Del_Control_Uc_TextoOriginal"


    '======================================================================================
    ''' <summary>
    ''' *IMPORTANTE* siempre sustituir los caracteres especiales según la siguiente regla.
    ''' Reglas a seguir para guardar el texto en los ficheros del disco duro 
    ''' *someText.Replace(vbCrLf, vbLf)* Desde el control de W32 al disco duro  
    ''' *someText.Replace(vbLf, vbCrLf)*  Desde el disco duro a W32 
    '''Yo no estoy pasando nunca vbCrLf, el control XamTextEditor lo trata internamente y siempre pasa LF 
    '''y por tanto a disco siempre 'LF' y de disco solo como Lf.
    ''' </summary>
    '======================================================================================
    Public Property ZTextoDelControl As String
        Get
            ' Returns an empty string instead of throwing while the inner control does not exist,
            ' for example if this is read before InitializeComponent has run.
            If Me.ControlLocalTextBox Is Nothing Then Return String.Empty
            Return Me.ControlLocalTextBox.ZText
        End Get
        Set(value As String)
            If Me.ControlLocalTextBox Is Nothing Then Exit Property
            Me.ControlLocalTextBox.ZText = value
        End Set
    End Property

    '======================================================================================
    ''' <summary>
    ''' Añade una línea de texto al control 
    ''' </summary>
    ''' <param name="paramTextoQueSeAñade"></param>
    '======================================================================================
    Public Sub ZAppendLine(paramTextoQueSeAñade As String)

        ' Does nothing when the inner control is missing; otherwise the inner control does the
        ' appending and raises its ZValueChanged, which reaches callers through the handler below.
        If Me.ControlLocalTextBox Is Nothing Then Exit Sub
        Me.ControlLocalTextBox.ZAppendLine(paramTextoQueSeAñade)

    End Sub


#End Region

#Region "Handle_Eventos"
    '======================================================================================
    ''' <summary>
    ''' Se produce cuando el texto cambia, ya sea por que se añade algunos de los botones de copiar y pegar
    ''' esto solo se producira cuando:
    ''' - Se anyade texto con el parche de APPENLiE
    ''' - Se cargar un fichero 
    ''' - Al pegar un texto desde el MemoCache del W32 
    ''' - Al eliminar un texto por que se ha teclado y se ha pulsado cierta tecla que ha provocado la eliminacion
    ''' del texto. 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    '======================================================================================
    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            ' Subscribers are attached to the routed event registered below, so listeners on
            ' parent elements also receive it as it bubbles up.
            Me.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Registered once per type, bubbling, with this class as owner; the event name string must
    ''' stay unique for this owner type or registration fails when the type is first used.
    ''' </summary>
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_TxtBoxMultiLinea2021))

    ''' <summary>
    ''' Raising goes through this method because the RaiseEvent block of the custom event above is
    ''' empty, so a VB RaiseEvent ZValueChanged statement has no effect.
    ''' </summary>
    Protected Sub OnValueChanged()
        Me.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub

    ''' <summary>
    ''' Listens to the inner control's own ZValueChanged and turns it into this control's event, so
    ''' outside code sees one change notification whose source is this control.
    ''' </summary>
    Private Sub ControlLocalTextBox_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlLocalTextBox.ZValueChanged
        ' The header becomes "*Archivo " while the inner control reports unsaved changes and "
        ' Archivo " otherwise, one character in each case.
        If Me.ControlLocalTextBox.ZPendienteDeGrabar Then
            Me.MenuArchivo.Header = $"{"*"c}Archivo "
        Else
            Me.MenuArchivo.Header = $"{" "c}Archivo "
        End If
        ' The new event is raised with fresh RoutedEventArgs before the inner one is marked
        ' handled, so outer listeners get it even though the inner event stops here.
        OnValueChanged()
        ' Marking the inner event handled stops it from bubbling further, which keeps parents from
        ' getting the same change twice, once from each control.
        e.Handled = True
    End Sub

#End Region


#Region "Implementacion_Interface_IMyTextBox"

    Public Property ZSpellCheck As Boolean Implements IMyTextBox.ZSpellCheck
        Get
            Return Me.ControlLocalTextBox.ZSpellCheck
        End Get
        Set(value As Boolean)
            Me.ControlLocalTextBox.ZSpellCheck = value
        End Set
    End Property

    ''' <summary>
    ''' Same pass-through as ZTextoDelControl, both reading and writing the inner control's ZText
    ''' and guarding for a missing inner control.
    ''' </summary>
    Public Property ZText As String Implements IMyTextBox.ZText
        Get
            If Me.ControlLocalTextBox Is Nothing Then Return String.Empty
            Return Me.ControlLocalTextBox.ZText
        End Get
        Set(value As String)
            If Me.ControlLocalTextBox Is Nothing Then Exit Property
            Me.ControlLocalTextBox.ZText = value
        End Set
    End Property

    ''' <summary>
    ''' A missing inner control reads as editable (False) and silently ignores writes.
    ''' </summary>
    Public Property ZIsReadOnly As Boolean Implements IMyTextBox.ZIsReadOnly
        Get
            If Me.ControlLocalTextBox Is Nothing Then Return False
            Return Me.ControlLocalTextBox.ZIsReadOnly
        End Get
        Set(value As Boolean)
            If Me.ControlLocalTextBox Is Nothing Then Exit Property
            Me.ControlLocalTextBox.ZIsReadOnly = value
        End Set
    End Property

    Public Property ZBackground As Brush Implements IMyTextBox.ZBackground
        Get
            Return Me.ControlLocalTextBox.ZBackground
        End Get
        Set(value As Brush)
            Me.ControlLocalTextBox.ZBackground = value
        End Set
    End Property

    Public Property ZSelectedText As String Implements IMyTextBox.ZSelectedText
        Get
            Return Me.ControlLocalTextBox.ZSelectedText
        End Get
        Set(value As String)
            Me.ControlLocalTextBox.ZSelectedText = value
        End Set
    End Property

    ''' <summary>
    ''' A missing inner control reads as a selection starting at 0, and ZSelectionLength below reads
    ''' 0 in the same case, so callers see an empty selection.
    ''' </summary>
    Public Property ZSelectionStart As Integer Implements IMyTextBox.ZSelectionStart
        Get
            If Me.ControlLocalTextBox Is Nothing Then Return 0
            Return Me.ControlLocalTextBox.ZSelectionStart
        End Get
        Set(value As Integer)
            Me.ControlLocalTextBox.ZSelectionStart = value
        End Set
    End Property

    Public Property ZSelectionLength As Integer Implements IMyTextBox.ZSelectionLength
        Get
            If Me.ControlLocalTextBox Is Nothing Then Return 0
            Return Me.ControlLocalTextBox.ZSelectionLength
        End Get
        Set(value As Integer)
            Me.ControlLocalTextBox.ZSelectionLength = value
        End Set
    End Property

    Public Property ZTextWrapping As TextWrapping Implements IMyTextBox.ZTextWrapping
        Get
            If Me.ControlLocalTextBox Is Nothing Then Return TextWrapping.NoWrap
            Return Me.ControlLocalTextBox.ZTextWrapping
        End Get
        Set(value As TextWrapping)
            Me.ControlLocalTextBox.ZTextWrapping = value
        End Set
    End Property

    ''' <summary>
    ''' Each of these interface methods just forwards to the inner control's member of the same
    ''' name, doing nothing when that control is missing.
    ''' </summary>
    Public Sub ZScrollToEnd() Implements IMyTextBox.ZScrollToEnd

        If Me.ControlLocalTextBox Is Nothing Then Exit Sub
        Me.ControlLocalTextBox.ZScrollToEnd()

    End Sub

    Public Sub ZClear() Implements IMyTextBox.ZClear

        If Me.ControlLocalTextBox Is Nothing Then Exit Sub
        Me.ControlLocalTextBox.ZClear()

    End Sub


    Public Sub ZCopyAll() Implements IMyTextBox.ZCopyAll
        Me.ControlLocalTextBox.ZCopyAll()
    End Sub

    Public Sub ZSelectAll() Implements IMyTextBox.ZSelectAll

        If Me.ControlLocalTextBox Is Nothing Then Exit Sub
        Me.ControlLocalTextBox.ZSelectAll()

    End Sub

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Unloaded is where the spell check mark reaches the INI; an error while saving is rethrown
    ''' from this handler.
    ''' </summary>
    Private Sub Uc_TextoOriginal_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
        GuardarDatosVentanaEnIni()
    End Sub

    ''' <summary>
    ''' Loads the persisted check marks of the menu items; values absent from the file fall back to
    ''' the defaults given here (bars hidden, wrap on, spell check off).
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()
        Try
            ' The INI name comes from the module holding this code, without extension; for a
            ' module named Lib.dll the name passed to IniFile is Lib.
            Dim nombreFichero As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodInfo.GetCurrentMethod().Module.Name)
            ' GetCurrentMethod returns this method, so the section is this class's name and every
            ' instance of the control shares one section.
            Dim nombreseccion As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
            Using fichero As New IniFile(nombreFichero)

                Me.MenuArchivoMostarBarraBotones.IsChecked = fichero.GetBoolean(nombreseccion, "MenuArchivoMostarBarraBotones", False)
                Me.MenuEdicionMostarBarraBotones.IsChecked = fichero.GetBoolean(nombreseccion, "MenuEdicionMostarBarraBotones", False)
                Me.MenuFormatoAjusteDeLinea.IsChecked = fichero.GetBoolean(nombreseccion, "MenuFormatoAjusteDeLinea", True)
                ' Both wrap items read the same key, as do both spell check items on the next two
                ' lines, so each pair starts out agreeing; only the Formato items are written
                ' back.
                Me.MenuAjusteDeLinea.IsChecked = fichero.GetBoolean(nombreseccion, "MenuFormatoAjusteDeLinea", True)
                Me.MenuFormatoItemSpellChecker.IsChecked = fichero.GetBoolean(nombreseccion, "MenuFormatoSpellChecker", False)
                Me.MenuItemSpellChecker.IsChecked = fichero.GetBoolean(nombreseccion, "MenuFormatoSpellChecker", False)
            End Using
        Catch ex As Exception
            ' The message is framed by "---" and " /Eof" lines around the original message, and
            ' the original exception is kept as InnerException.
            Using sw As New System.IO.StringWriter()
                sw.WriteLine("---")
                sw.WriteLine("Ocurrió durante el proceso de Lectura de datos de 'INI' ")
                sw.WriteLine(ex.Message)
                sw.WriteLine(" /Eof")
                sw.Flush()
                Throw New Exception(sw.ToString(), ex)
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' Writes the current check marks to the same file and section that LeerDatosVentanaDeIni
    ''' reads.
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        Try
            Dim nombreFichero As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodInfo.GetCurrentMethod().Module.Name)
            Dim nombreseccion As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
            Using fichero As New IniFile(nombreFichero)
                ' A null menu item is skipped, so its key keeps whatever value the file already
                ' had.
                If Not Me.MenuArchivoMostarBarraBotones Is Nothing Then fichero.WriteValue(nombreseccion, "MenuArchivoMostarBarraBotones", Me.MenuArchivoMostarBarraBotones.IsChecked)
                If Not Me.MenuEdicionMostarBarraBotones Is Nothing Then fichero.WriteValue(nombreseccion, "MenuEdicionMostarBarraBotones", Me.MenuEdicionMostarBarraBotones.IsChecked)
                If Not Me.MenuFormatoAjusteDeLinea Is Nothing Then fichero.WriteValue(nombreseccion, "MenuFormatoAjusteDeLinea", Me.MenuFormatoAjusteDeLinea.IsChecked)
                If Not Me.MenuFormatoItemSpellChecker Is Nothing Then fichero.WriteValue(nombreseccion, "MenuFormatoSpellChecker", Me.MenuFormatoItemSpellChecker.IsChecked)
                ' The explicit Flush comes before the Using block disposes the IniFile.
                fichero.Flush()
            End Using
        Catch ex As Exception
            Using sw As New System.IO.StringWriter()
                sw.WriteLine("---")
                sw.WriteLine("Ocurrió durante el proceso de escritura de datos de 'INI' ")
                sw.WriteLine(ex.Message)
                sw.WriteLine(" /Eof")
                sw.Flush()
                Throw New Exception(sw.ToString(), ex)
            End Using
        End Try
    End Sub

    '======================================================================================
    ''' <summary>
    ''' Comprueba si hay algun texto seleccionado y en caso contrario forza el hecho de que tenga el foco 
    ''' y así ya podra comprobar si cumple la condicion.
    ''' </summary>
    ''' <returns></returns>
    '======================================================================================
    Private Function Auxiliar_HayAlgunTextoSeleccionado() As Boolean
        ' A missing inner control counts as nothing selected.
        If Me.ControlLocalTextBox Is Nothing Then Return False
        ' Because CanExecute handlers call this, every command requery by WPF moves keyboard focus
        ' into the inner text box before the selection length is read.
        If Not Me.ControlLocalTextBox.IsFocused Then Me.ControlLocalTextBox.Focus()
        If Me.ControlLocalTextBox.ZSelectionLength > 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Enables a command only while at least one character is selected.
    ''' </summary>
    Private Sub OpcionMenuSiTieneQueHaberTextoSeleccionadoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = Auxiliar_HayAlgunTextoSeleccionado()
        e.Handled = True
    End Sub

    Private Sub OpcionMenuNoPuedeHaberTextoSeleccionadoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' The inverse of the previous check; when ControlLocalTextBox is Nothing the helper
        ' returns False, so this still evaluates to True and the command stays enabled.
        e.CanExecute = Not Auxiliar_HayAlgunTextoSeleccionado()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Enables a command whenever the inner control exists.
    ''' </summary>
    Private Sub OpcionMenuSiempreSeEjecutaCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        If Me.ControlLocalTextBox Is Nothing Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
        e.Handled = True
    End Sub


    ''' <summary>
    ''' Enables a command only when the inner control holds at least one character; an empty text
    ''' gives Length 0 and disables it.
    ''' </summary>
    Private Sub OpcionMenuDebeHaberAlgunTextoEnElTextBox_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        If Me.ControlLocalTextBox Is Nothing Then
            e.CanExecute = False
        Else
            If Me.ControlLocalTextBox.ZText.Length > 0 Then
                e.CanExecute = True
            Else
                e.CanExecute = False
            End If
        End If
        e.Handled = True
    End Sub

#Region "Handle_Items_Menu_Archivo"

    ''' <summary>
    ''' Reads and writes the file description held by the inner control's
    ''' ObjetoContenidoMenuArchivo, which the file commands below also work through.
    ''' </summary>
    Public Property ZNombreFicheroFileInfo As System.IO.FileInfo
        Get
            Return Me.ControlLocalTextBox.ObjetoContenidoMenuArchivo.NombreFicheroFileInfo
        End Get
        Set(value As System.IO.FileInfo)
            Me.ControlLocalTextBox.ObjetoContenidoMenuArchivo.NombreFicheroFileInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Each file command delegates to ObjetoContenidoMenuArchivo and then marks the routed command
    ''' handled so outer command bindings do not run it as well.
    ''' </summary>
    Private Sub MenuFicheroNewCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ControlLocalTextBox.ObjetoContenidoMenuArchivo.FileNew()
        e.Handled = True
    End Sub
    Private Sub MenuFicheroInsertarTextoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ControlLocalTextBox.ObjetoContenidoMenuArchivo.FileInsertarFichero()
        e.Handled = True
    End Sub
    Private Sub MenuFicheroOpenCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ControlLocalTextBox.ObjetoContenidoMenuArchivo.FileOpen()
        e.Handled = True
    End Sub
    Private Sub MenuFicheroSaveCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ControlLocalTextBox.ObjetoContenidoMenuArchivo.FileSave()
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Besides enabling Save, this refreshes the Archivo header on every requery, so the asterisk
    ''' follows the pending-save state even without a ZValueChanged.
    ''' </summary>
    Private Sub MenuFicheroSaveCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        If Me.ControlLocalTextBox Is Nothing Then
            e.CanExecute = False
        Else
            ' Here the flag is read from ObjetoContenidoMenuArchivo.PendienteDeGrabar, not from
            ' the inner control's ZPendienteDeGrabar used in the value-changed handler.
            If Me.ControlLocalTextBox.ObjetoContenidoMenuArchivo.PendienteDeGrabar Then
                Me.MenuArchivo.Header = $"{"*"c}Archivo "
            Else
                Me.MenuArchivo.Header = $"{" "c}Archivo "
            End If
            ' Save is enabled only while there is unsaved content; after a save clears the flag
            ' the next requery disables it.
            e.CanExecute = Me.ControlLocalTextBox.ObjetoContenidoMenuArchivo.PendienteDeGrabar
        End If
    End Sub
    Private Sub MenuFicheroSaveAsCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ControlLocalTextBox.ObjetoContenidoMenuArchivo.FileSaveAs()
        e.Handled = True
    End Sub
    Private Sub MenuFicheroLoadAsSoapCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        'Avisar 
        Dim objetoaudio As New Microsoft.VisualBasic.Devices.Audio()
        objetoaudio.PlaySystemSound(System.Media.SystemSounds.Beep)
        e.Handled = True
    End Sub
    Private Sub MenuFicheroSaveAsSoapCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        'Avisar 
        Dim objetoaudio As New Microsoft.VisualBasic.Devices.Audio()
        objetoaudio.PlaySystemSound(System.Media.SystemSounds.Beep)
        e.Handled = True
    End Sub
    Private Sub MenuFicheroPrintCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ControlLocalTextBox.ObjetoContenidoMenuArchivo.FilePrint()
        e.Handled = True
    End Sub
    Private Sub MenuFicheroEnviarEmailCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ControlLocalTextBox.ObjetoContenidoMenuArchivo.FileSendEmail()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Assigning the value IsChecked already holds does not raise the event again, so the effect of
    ''' this handler is saving every menu setting to the INI.
    ''' </summary>
    Private Sub MenuArchivoMostarBarraBotones_Unchecked(sender As Object, e As RoutedEventArgs)
        Me.MenuArchivoMostarBarraBotones.IsChecked = False
        GuardarDatosVentanaEnIni()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Same as the Unchecked handler: the mark is already set, and the handler's work is persisting
    ''' the INI right away instead of waiting for Unloaded.
    ''' </summary>
    Private Sub MenuArchivoMostarBarraBotones_Checked(sender As Object, e As RoutedEventArgs)
        Me.MenuArchivoMostarBarraBotones.IsChecked = True
        GuardarDatosVentanaEnIni()
        e.Handled = True
    End Sub

#End Region

#Region "Handle_Items_Menu_Edicion"

    ''' <summary>
    ''' The edit commands forward to the inner control's ZMenuEdicion methods; Handled keeps the
    ''' command from routing to outer bindings.
    ''' </summary>
    Private Sub MenuEdicionUndoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ControlLocalTextBox.ZMenuEdicionUndo()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionRedoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ControlLocalTextBox.ZMenuEdicionRedo()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionCutCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ControlLocalTextBox.ZMenuEdicionCut()
        e.Handled = True
    End Sub
    Private Sub MenuEdicionCopyCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ControlLocalTextBox.ZMenuEdicionCopy()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionCopyAllCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ControlLocalTextBox.ZMenuEdicionCopyAll()
        e.Handled = True
    End Sub
    Private Sub MenuEdicionSelectAllCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ControlLocalTextBox.ZMenuEdicionSelectAll()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionQuitarSeleccionCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ControlLocalTextBox.ZMenuEdicionQuitarSeleccion()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionPasteCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ControlLocalTextBox.ZMenuEdicionPaste()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionDeleteCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ControlLocalTextBox.ZMenuEdicionDelete()
        e.Handled = True
    End Sub
    Private Sub MenuEdicionBuscarEnGoogleCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ControlLocalTextBox.ZMenuEdicionBuscarEnBing()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionMostarBarraBotones_Unchecked(sender As Object, e As RoutedEventArgs)
        Me.MenuEdicionMostarBarraBotones.IsChecked = False
        GuardarDatosVentanaEnIni()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionMostarBarraBotones_Checked(sender As Object, e As RoutedEventArgs)
        Me.MenuEdicionMostarBarraBotones.IsChecked = True
        GuardarDatosVentanaEnIni()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionFindCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ControlLocalTextBox.ZMenuEdicionBuscar()
        e.Handled = True
    End Sub
    Private Sub MenuEdicionBuscarSiguienteCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ControlLocalTextBox.ZMenuEdicionBuscarSiguiente()
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Enabled by the inner control's own predicate; the BuscarAnterior CanExecute below uses the
    ''' same predicate.
    ''' </summary>
    Private Sub MenuEdicionBuscarSiguienteCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = ControlLocalTextBox.ZMenuEdicionBuscarAuxiliarSeEjecutaBuscarSiguiente()
        e.Handled = True
    End Sub
    Private Sub MenuEdicionBuscarAnteriorCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        e.Handled = True
    End Sub
    Private Sub MenuEdicionBuscarAnteriorCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = ControlLocalTextBox.ZMenuEdicionBuscarAuxiliarSeEjecutaBuscarSiguiente()
        e.Handled = True
    End Sub
    Private Sub MenuEdicionReplaceCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        e.Handled = True
    End Sub
    Private Sub MenuEdicionReplaceCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = ControlLocalTextBox.ZMenuEdicionReemplazarAuxiliarSeEjecutaReemplazar()
        e.Handled = True
    End Sub
    ''' <summary>
    ''' ReemplazarTodo and Replace share the inner control's
    ''' ZMenuEdicionReemplazarAuxiliarSeEjecutaReemplazar predicate for their enabled state.
    ''' </summary>
    Private Sub MenuEdicionReemplazarTodoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ControlLocalTextBox.ZMenuEdicionReemplazarTodo()
        e.Handled = True
    End Sub
    Private Sub MenuEdicionReemplazarTodoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = ControlLocalTextBox.ZMenuEdicionReemplazarAuxiliarSeEjecutaReemplazar()
        e.Handled = True
    End Sub

#End Region

#Region "Handle_Items_Menu_Formato"

    ''' <summary>
    ''' Button path: flips the Formato mark itself, copies it to the second wrap item and applies
    ''' it, so both marks and the wrapping agree afterwards.
    ''' </summary>
    Private Sub BotonAjusteDeLineaCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Example: a checked mark becomes False, both items show unchecked, the inner control gets
        ' NoWrap and the INI stores False.
        Me.MenuFormatoAjusteDeLinea.IsChecked = Not Me.MenuFormatoAjusteDeLinea.IsChecked
        Me.MenuAjusteDeLinea.IsChecked = Me.MenuFormatoAjusteDeLinea.IsChecked
        If Me.MenuFormatoAjusteDeLinea.IsChecked Then
            Me.ControlLocalTextBox.ZTextWrapping = TextWrapping.Wrap
        Else
            Me.ControlLocalTextBox.ZTextWrapping = TextWrapping.NoWrap
        End If
        GuardarDatosVentanaEnIni()
        e.Handled = True
    End Sub

    Private Sub BotonAjusteDeLineaCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Menu-item path: does not flip anything and treats MenuFormatoAjusteDeLinea as the source,
    ''' copying its current mark to MenuAjusteDeLinea before applying wrap.
    ''' </summary>
    Private Sub MenuItemAjusteDeLineaCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.MenuAjusteDeLinea.IsChecked = Me.MenuFormatoAjusteDeLinea.IsChecked
        If Me.MenuFormatoAjusteDeLinea.IsChecked Then
            Me.ControlLocalTextBox.ZTextWrapping = TextWrapping.Wrap
        Else
            Me.ControlLocalTextBox.ZTextWrapping = TextWrapping.NoWrap
        End If
        GuardarDatosVentanaEnIni()
        e.Handled = True
    End Sub

    Private Sub MenuItemAjusteDeLineaCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    Private Sub BotonCorrectorOrtograficoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' The new state is the inverse of the inner control's ZSpellCheck; for example, with spell
        ' check off both marks become checked and ZSpellCheck becomes True.
        Me.MenuFormatoItemSpellChecker.IsChecked = Not ZSpellCheck
        Me.MenuItemSpellChecker.IsChecked = Me.MenuFormatoItemSpellChecker.IsChecked
        ' The check marks follow the inner control's state, so the two always agree, also where a
        ' checkable menu item has already flipped its own mark. The new state reaches the INI only
        ' on Unloaded.
        ZSpellCheck = Me.MenuFormatoItemSpellChecker.IsChecked
        e.Handled = True
    End Sub

    Private Sub BotonCorrectorOrtograficoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    Private Sub MenuItemCorrectorOrtograficoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Copies the Formato item's mark onto this item, then inverts the inner control's spell
        ' check from its own current value rather than from either mark.
        Me.MenuItemSpellChecker.IsChecked = Me.MenuFormatoItemSpellChecker.IsChecked
        ZSpellCheck = Not ZSpellCheck
        e.Handled = True
    End Sub
    Private Sub MenuItemCorrectorOrtograficoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub


#End Region

#Region "Handle_Items_Menu_Ver"

    ''' <summary>
    ''' Seeds the dialog with the inner control's current font so that cancelling changes nothing.
    ''' </summary>
    Private Sub MenuVerModificarFuenteCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim dialogo As New WindowFuentesDialog()
        dialogo.ZFontFamily = ControlLocalTextBox.FontFamily
        dialogo.ZFontSize = ControlLocalTextBox.FontSize
        dialogo.ZFontStyle = ControlLocalTextBox.FontStyle
        dialogo.ZFontWeight = ControlLocalTextBox.FontWeight
        ' ShowDialog blocks until the dialog closes and returns True, False or Nothing.
        Dim resul As System.Nullable(Of Boolean) = dialogo.ShowDialog()

        ' Comparing a Nullable(Of Boolean) with True gives Nothing when the result is Nothing,
        ' which If treats as false, so only an explicit True applies the new font.
        If resul = True Then
            ControlLocalTextBox.FontFamily = dialogo.ZFontFamily
            ControlLocalTextBox.FontSize = dialogo.ZFontSize
            ControlLocalTextBox.FontStyle = dialogo.ZFontStyle
            ControlLocalTextBox.FontWeight = dialogo.ZFontWeight
            ' Saves all stored appearance values, including the stretch and colors this dialog
            ' does not touch, so the XML always holds the complete current look.
            SerializaTextBoxToXml()
        End If

        dialogo.Close()
        e.Handled = True
    End Sub


    ''' <summary>
    ''' Works like the font dialog: seeds both brushes, applies them only on an explicit True
    ''' result, then rewrites the XML.
    ''' </summary>
    Private Sub MenuVerModificarColorCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim dialogo As New WindowColorTextoDialog()
        dialogo.ZTextoBackground = ControlLocalTextBox.ZBackground
        dialogo.ZTextoForeground = ControlLocalTextBox.Foreground

        Dim resul As System.Nullable(Of Boolean) = dialogo.ShowDialog()

        If resul = True Then
            ControlLocalTextBox.ZBackground = dialogo.ZTextoBackground
            ControlLocalTextBox.Foreground = dialogo.ZTextoForeground
            SerializaTextBoxToXml()
        End If
        dialogo.Close()
        e.Handled = True
    End Sub

#End Region

#Region "Serializacion_A_Xml"

    ''' <summary>
    ''' Restores font and colors saved by SerializaTextBoxToXml; the Using block disposes the helper
    ''' even on the early exit.
    ''' </summary>
    Private Sub DeSerializaTextBoxToXml()
        Try
            Using oDeserializaXml As TextBoxToXml = TextBoxToXml.CreateNew()

                ' The key is "Control" followed by this class's name, so every instance reads the
                ' same file; SerializaTextBoxToXml builds the same key.
                Dim nombreFichero As String = oDeserializaXml.XMLGetNombreFichero($"Control{System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name}")

                ' With no saved file there is nothing to restore and the markup defaults stay.
                If Not System.IO.File.Exists(nombreFichero) Then
                    Exit Sub
                End If

                ' Properties are copied one at a time, so an exception part way through leaves the
                ' earlier ones applied; the empty Catch then hides the error.
                oDeserializaXml.XMLOpenFile(nombreFichero)
                ControlLocalTextBox.FontFamily = oDeserializaXml.ZFontFamily
                ControlLocalTextBox.FontStyle = oDeserializaXml.ZFontStyle
                ControlLocalTextBox.FontWeight = oDeserializaXml.ZFontWeight
                ' FontStretch is restored here although neither dialog edits it; it only
                ' round-trips whatever the control already had.
                ControlLocalTextBox.FontStretch = oDeserializaXml.ZFontStretch

                ControlLocalTextBox.FontSize = oDeserializaXml.ZFontSize

                ControlLocalTextBox.ZBackground = oDeserializaXml.ZBackground
                ControlLocalTextBox.Foreground = oDeserializaXml.ZForeground

            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Captures the inner control's current font and colors and writes them to the file that
    ''' DeSerializaTextBoxToXml reads at construction.
    ''' </summary>
    Private Sub SerializaTextBoxToXml()
        Try
            Using oSerializaTextBoxToXml As TextBoxToXml = TextBoxToXml.CreateNew()

                Dim nombreFichero As String = oSerializaTextBoxToXml.XMLGetNombreFichero($"Control{System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name}")

                oSerializaTextBoxToXml.ZFontFamily = ControlLocalTextBox.FontFamily
                oSerializaTextBoxToXml.ZFontStyle = ControlLocalTextBox.FontStyle
                oSerializaTextBoxToXml.ZFontWeight = ControlLocalTextBox.FontWeight
                ' Property order here matches the restore method, so each saved value has a
                ' matching read.
                oSerializaTextBoxToXml.ZFontStretch = ControlLocalTextBox.FontStretch

                oSerializaTextBoxToXml.ZFontSize = ControlLocalTextBox.FontSize

                oSerializaTextBoxToXml.ZBackground = ControlLocalTextBox.ZBackground
                oSerializaTextBoxToXml.ZForeground = ControlLocalTextBox.Foreground

                ' Errors while writing are swallowed by the empty Catch, so the user gets no
                ' message and the next start restores whatever was last written successfully.
                oSerializaTextBoxToXml.XMLSaveFile(nombreFichero)

            End Using
        Catch ex As Exception

        End Try
    End Sub

#End Region
#Region "Herramientas"

    ''' <summary>
    ''' Tool commands call shared helpers of WpfMenuMisHerramientas and need nothing from this
    ''' control except, for word counting, its text.
    ''' </summary>
    Private Sub MenuHerramientasCalculadoraCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        WpfMenuMisHerramientas.AccionMenuHerramientasCalculadora()
        e.Handled = True
    End Sub
    Private Sub MenuHerramientasNotepadCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        WpfMenuMisHerramientas.AccionMenuHerramientasBlokDeNotas()
        e.Handled = True
    End Sub
    Private Sub MenuHerramientasNavegadorCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        WpfMenuMisHerramientas.AccionMenuHerramientasNavegador()
        e.Handled = True
    End Sub

    Private Sub MenuHerramientasOpcionesCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        WpfMenuMisHerramientas.AccionMenuHerramientasOpciones()
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Passes the whole current text, not the selection, to the word counter.
    ''' </summary>
    Private Sub MenuHerramientasContarPalabrasCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        WpfMenuMisHerramientas.AccionMenuHerramientasContarPalabras(ControlLocalTextBox.ZText)
        e.Handled = True
    End Sub

#End Region


#Region "Ayuda"
    ''' <summary>
    ''' F1 or the help menu routes here and shows a fixed informational message.
    ''' </summary>
    Private Sub AyudaHelpCommandBindingCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        MostrarMensajeAyuda()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Builds a fixed information box with only an OK button and no owner window.
    ''' </summary>
    Private Sub MostrarMensajeAyuda()
        Dim caption As String = "Ayuda"
        Dim messageBoxText As String = "Este control se comporta como un [Block de notas] simplificado"
        Dim button As MessageBoxButton = MessageBoxButton.OK
        Dim icon As MessageBoxImage = MessageBoxImage.Asterisk
        Dim defaultResult As MessageBoxResult = MessageBoxResult.OK
        Dim options As MessageBoxOptions = MessageBoxOptions.None
        ' The returned button is stored but not used, since OK is the only choice.
        Dim resultado As MessageBoxResult = System.Windows.MessageBox.Show(messageBoxText, caption, button, icon, defaultResult, options)
    End Sub
#End Region

#End Region

End Class
