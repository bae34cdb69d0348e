' Wraps a multiline WPF TextBox (ControlLocalTextBox, created by InitializeComponent) in a user
' control that exposes it through IMyTextBox properties and a bubbling ZValueChanged routed event.
' Routed-command handlers for the File, Edit and Tools menus either decide whether a command is
' enabled (CanExecute) or run it (Executed). Each handler calls a Z* method or a helper, then
' marks the event handled. File commands go to a Wpf_TextBox_MenuArchivo helper, which must be
' built over the inner TextBox after InitializeComponent. Find and replace use a non-modal dialog
' whose buttons call the same methods as the commands. Forward and backward search share fields
' holding the last match position and the comparison mode.
Imports System.IO

Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Interop
Imports System.Windows.Media

''' <summary>
''' Interaction logic for Uc_Wpf_TxtBoxMultiLinea.xaml
''' </summary>
Partial Public Class Uc_Wpf_TxtBoxMultiLinea2018
    Implements IMyTextBox

    '-
    Friend Property ZAccesoAlTextBoxInterno As TextBox

    ''' <summary>
    ''' Adds text as a new line at the end of the inner TextBox. It does nothing when there is no
    ''' TextBox, the text is null or empty, or the box is read-only, so ZIsReadOnly also blocks this
    ''' method.
    ''' </summary>
    Public Sub ZAppendLine(paramTextoQueSeAñade As String)

        If ControlLocalTextBox Is Nothing Then Exit Sub
        If String.IsNullOrEmpty(paramTextoQueSeAñade) = True Then Exit Sub

        If ControlLocalTextBox.IsReadOnly = True Then Exit Sub

        ' The existing text is written unchanged, then the new text followed by
        ' Environment.NewLine. Starting from an empty box, appending "x" and then "y" gives "x"
        ' NewLine "y" NewLine. The separator comes after each added line, not before it.
        Using sw As New StringWriter()
            sw.Write(ControlLocalTextBox.Text)
            sw.WriteLine(paramTextoQueSeAñade)
            sw.Flush()

            ' The whole Text is replaced in one assignment, so TextChanged fires once and
            ' ZValueChanged is raised once per append.
            ControlLocalTextBox.Text = sw.ToString
        End Using

    End Sub

    ''' <summary>
    ''' Identifies the ZValueChanged routed event.
    ''' </summary>
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_TxtBoxMultiLinea2018))

    ''' <summary>
    ''' Add and remove store handlers in the element's routed-event table under
    ''' ZValueChangedEventArgs. The RaiseEvent block is empty, so a VB RaiseEvent ZValueChanged
    ''' statement does nothing. OnValueChanged is the only path that actually raises the event.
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

    ''' <summary>
    ''' Raises ZValueChanged with this control as the source, bubbling up through its ancestors.
    ''' </summary>
    Protected Sub OnValueChanged()

        '- Gestion del evento RoutedEvent
        Me.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))

    End Sub

    ''' <summary>
    ''' Turns every text change in the inner TextBox into a ZValueChanged on the user control. Users
    ''' of the control therefore listen to one event, whatever changed the text: typing, ZText,
    ''' ZAppendLine, file commands, replace or drop.
    ''' </summary>
    Private Sub ControlLocalTextBox_TextChanged(sender As Object, e As TextChangedEventArgs) Handles ControlLocalTextBox.TextChanged

        OnValueChanged()
        ' Marking TextChanged handled means ancestor handlers that don't ask for handled events
        ' won't also see the inner TextBox's event.
        e.Handled = True

    End Sub

    Public Property ZSpellCheck As Boolean Implements IMyTextBox.ZSpellCheck
        Get
            Return ControlLocalTextBox.SpellCheck.IsEnabled
        End Get
        Set(value As Boolean)
            ControlLocalTextBox.SpellCheck.IsEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Before the inner TextBox exists, reads return an empty string and writes are dropped. Once
    ''' it exists, each write goes through TextChanged and so raises ZValueChanged.
    ''' </summary>
    Public Property ZText As String Implements IMyTextBox.ZText
        Get
            If ControlLocalTextBox Is Nothing Then Return String.Empty
            Return ControlLocalTextBox.Text
        End Get
        Set(value As String)
            If ControlLocalTextBox Is Nothing Then Exit Property
            ControlLocalTextBox.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Reads return False while there is no inner TextBox. When set to True, the user cannot type
    ''' and ZAppendLine refuses to add text.
    ''' </summary>
    Public Property ZIsReadOnly As Boolean Implements IMyTextBox.ZIsReadOnly
        Get
            If ControlLocalTextBox Is Nothing Then Return False
            Return ControlLocalTextBox.IsReadOnly
        End Get
        Set(value As Boolean)
            If ControlLocalTextBox Is Nothing Then Exit Property
            ControlLocalTextBox.IsReadOnly = value
        End Set
    End Property

    Property ZBackground As Brush Implements IMyTextBox.ZBackground
        Get
            Return ControlLocalTextBox.Background
        End Get
        Set(value As Brush)
            ControlLocalTextBox.Background = value
        End Set
    End Property

    ''' <summary>
    ''' This property is not mapped to an IMyTextBox member, so it is reachable only through this
    ''' class type.
    ''' </summary>
    Property ZForeground As Brush
        Get
            Return ControlLocalTextBox.Foreground
        End Get
        Set(value As Brush)
            ControlLocalTextBox.Foreground = value
        End Set
    End Property

    Property ZSelectedText As String Implements IMyTextBox.ZSelectedText
        Get
            Return ControlLocalTextBox.SelectedText
        End Get
        Set(value As String)
            ControlLocalTextBox.SelectedText = value
        End Set
    End Property

    ''' <summary>
    ''' The selection accessors read the TextBox's character offsets. For example, with "hello" and
    ''' "ell" selected, ZSelectionStart is 1 and ZSelectionLength is 3.
    ''' </summary>
    Property ZSelectionStart As Integer Implements IMyTextBox.ZSelectionStart
        Get
            If ControlLocalTextBox Is Nothing Then Return 0
            Return ControlLocalTextBox.SelectionStart
        End Get
        Set(value As Integer)
            ControlLocalTextBox.SelectionStart = value
        End Set
    End Property

    Property ZSelectionLength As Integer Implements IMyTextBox.ZSelectionLength
        Get
            If ControlLocalTextBox Is Nothing Then Return 0
            Return ControlLocalTextBox.SelectionLength
        End Get
        Set(value As Integer)
            ControlLocalTextBox.SelectionLength = value
        End Set
    End Property

    Property ZTextWrapping As TextWrapping Implements IMyTextBox.ZTextWrapping
        Get
            ' NoWrap is returned only as a default when there is no inner TextBox to ask.
            If ControlLocalTextBox Is Nothing Then Return TextWrapping.NoWrap
            Return ControlLocalTextBox.TextWrapping
        End Get
        Set(value As TextWrapping)
            ControlLocalTextBox.TextWrapping = value
        End Set
    End Property

    Sub ZScrollToEnd() Implements IMyTextBox.ZScrollToEnd

        If ControlLocalTextBox Is Nothing Then Exit Sub
        ControlLocalTextBox.ScrollToEnd()

    End Sub

    Sub ZClear() Implements IMyTextBox.ZClear
        If ControlLocalTextBox Is Nothing Then Exit Sub
        ControlLocalTextBox.Clear()
    End Sub

    ''' <summary>
    ''' The copy is done by selecting everything first, so after ZCopyAll the whole text stays
    ''' selected.
    ''' </summary>
    Sub ZCopyAll() Implements IMyTextBox.ZCopyAll
        ZMenuEdicionCopyAll()
    End Sub

    Sub ZSelectAll() Implements IMyTextBox.ZSelectAll
        ZMenuEdicionSelectAll()
    End Sub

    '-
    Private Function Auxiliar_HayAlgunTextoSeleccionado() As Boolean

        ' Returns True only when at least one character is selected; a caret with no selection
        ' gives False.
        If ControlLocalTextBox Is Nothing Then Return False

        If ControlLocalTextBox.SelectionLength > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

#Region "MENUS"

    ' ================================================
    ' ================================================
    ' ================================================
    ' CUANDO DEBE HABER ALGO SELECCIONADO
    ' ================================================
    ' ================================================


    ' ================================================
    ' ================================================
    ' CUANDO NO DEBE HABER ALGO SELECCIONADO
    ' ================================================
    ' ================================================

    ' ================================================
    ' ================================================
    ' CUANDO SIEMPRE SE DEBE EJECUTAR LA ACCION
    ' ================================================
    ' ================================================

    Private Sub OpcionMenuSiTieneQueHaberTextoSeleccionadoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        ' Used for commands that need a selection, such as cut, copy or delete; they are disabled
        ' when the selection length is 0.
        e.CanExecute = Auxiliar_HayAlgunTextoSeleccionado()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The inverse rule: the command is enabled only while nothing is selected.
    ''' </summary>
    Private Sub OpcionMenuNoPuedeHaberTextoSeleccionadoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        e.CanExecute = Not (Auxiliar_HayAlgunTextoSeleccionado())
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Always enabled once the inner TextBox exists. The Handled flag stops the query from being
    ''' answered again further along the route.
    ''' </summary>
    Private Sub OpcionMenuSiempreSeEjecutaCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)


        If ControlLocalTextBox Is Nothing Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Enabled only when the TextBox has at least one character. An empty box, or no box at all,
    ''' disables the command.
    ''' </summary>
    Private Sub OpcionMenuSiDebeHaberAlgunTextoEnElTextBox_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)


        If ControlLocalTextBox Is Nothing Then
            e.CanExecute = False
        Else
            If (ControlLocalTextBox.Text.Length > 0) Then
                e.CanExecute = True
            Else
                e.CanExecute = False
            End If
        End If
        e.Handled = True

    End Sub

#End Region

#Region "MENUARCHIVO"

    ''' <summary>
    ''' Field initializers run before the constructor body, so ControlLocalTextBox is still Nothing
    ''' when this first instance is built. The constructor replaces it through
    ''' InicializarMenuFichero once InitializeComponent has created the TextBox.
    ''' </summary>
    Private WithEvents CampoObjetoContenidoMenuArchivo As New Util.IO.Wpf_TextBox_MenuArchivo(ControlLocalTextBox)

    ''' <summary>
    ''' Passes the file path straight to the file-menu helper, which keeps the current file for
    ''' open, save and save-as.
    ''' </summary>
    Public Property ZNombreFicheroFileInfo As FileInfo
        Get

            Return ObjetoContenidoMenuArchivo.NombreFicheroFileInfo

        End Get
        Set(value As FileInfo)
            ObjetoContenidoMenuArchivo.NombreFicheroFileInfo = value
        End Set
    End Property

    Friend Property ObjetoContenidoMenuArchivo As Util.IO.Wpf_TextBox_MenuArchivo
        Get

            Return CampoObjetoContenidoMenuArchivo

        End Get
        Set(value As Util.IO.Wpf_TextBox_MenuArchivo)
            CampoObjetoContenidoMenuArchivo = value
        End Set
    End Property


    ''' <summary>
    ''' Must run after InitializeComponent so the helper is given the real inner TextBox rather than
    ''' Nothing.
    ''' </summary>
    Private Sub InicializarMenuFichero()

        ObjetoContenidoMenuArchivo = New Util.IO.Wpf_TextBox_MenuArchivo(ControlLocalTextBox)

    End Sub


    ''' <summary>
    ''' Each file command delegates to the helper object with no arguments. The helper already holds
    ''' the TextBox it reads and writes, and the handler only marks the command handled.
    ''' </summary>
    Private Sub FileNewCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ObjetoContenidoMenuArchivo.FileNew()
        e.Handled = True

    End Sub

    Private Sub FileInsertarFicheroTextoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ObjetoContenidoMenuArchivo.FileInsertarFichero()
        e.Handled = True

    End Sub

    Private Sub FileOpenCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ObjetoContenidoMenuArchivo.FileOpen()
        e.Handled = True

    End Sub

    Private Sub FileSaveCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ObjetoContenidoMenuArchivo.FileSave()
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Save is enabled only while the helper reports unsaved changes.
    ''' </summary>
    Private Sub FileSaveCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        e.CanExecute = ObjetoContenidoMenuArchivo.PendienteDeGrabar

    End Sub

    Private Sub FileSaveAsCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ObjetoContenidoMenuArchivo.FileSaveAs()
        e.Handled = True

    End Sub

    Private Sub FileLoadAsSoapCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ObjetoContenidoMenuArchivo.FileLoadAsSoap()
        e.Handled = True

    End Sub

    Private Sub FileSaveAsSoapCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ObjetoContenidoMenuArchivo.FileSaveAsSoap()
        e.Handled = True

    End Sub

    Private Sub FilePrintCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ObjetoContenidoMenuArchivo.FilePrint()
        e.Handled = True

    End Sub

    Private Sub FileEnviarEmailCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ObjetoContenidoMenuArchivo.FileSendEmail()
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Gives False instead of failing when no file-menu helper is set.
    ''' </summary>
    ReadOnly Property ZPendienteDeGrabar As Boolean
        Get

            If ObjetoContenidoMenuArchivo Is Nothing Then Return False
            Return ObjetoContenidoMenuArchivo.PendienteDeGrabar

        End Get
    End Property

#End Region

#Region "MENUEDICION"

    '- MENUEDICION
    Friend Function ZMenuEdicionCanUndo() As Boolean

        ' Reports False when there is no inner TextBox; otherwise it uses the TextBox's own undo
        ' state.
        If ControlLocalTextBox Is Nothing Then Return False
        Return ControlLocalTextBox.CanUndo

    End Function

    ''' <summary>
    ''' Checks CanUndo before calling Undo, so when there is nothing to undo the method returns
    ''' False without touching the text. Otherwise it returns the TextBox's own success flag.
    ''' </summary>
    Friend Function ZMenuEdicionUndo() As Boolean

        If ControlLocalTextBox Is Nothing Then Return False

        If ZMenuEdicionCanUndo() = True Then
            Return ControlLocalTextBox.Undo()
        Else

            Return False
        End If

    End Function

    Private Sub MenuEdicionUndoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ZMenuEdicionUndo()
        e.Handled = True

    End Sub

    Friend Function ZMenuEdicionCanRedo() As Boolean

        If ControlLocalTextBox Is Nothing Then Return False
        Return ControlLocalTextBox.CanRedo

    End Function


    ''' <summary>
    ''' Same pattern as undo: False when there is no TextBox or nothing to redo, otherwise the
    ''' TextBox's Redo result.
    ''' </summary>
    Friend Function ZMenuEdicionRedo() As Boolean

        If ControlLocalTextBox Is Nothing Then Return False

        If ZMenuEdicionCanRedo() = True Then
            Return ControlLocalTextBox.Redo()
        Else
            Return False
        End If

    End Function

    Private Sub MenuEdicionRedoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ZMenuEdicionRedo()
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Cut, copy and paste use the TextBox's clipboard operations on the current selection or
    ''' caret. With no TextBox they do nothing.
    ''' </summary>
    Friend Sub ZMenuEdicionCut()

        If ControlLocalTextBox Is Nothing Then Exit Sub
        ControlLocalTextBox.Cut()

    End Sub

    Private Sub MenuEdicionCutCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ZMenuEdicionCut()
        e.Handled = True

    End Sub

    Friend Sub ZMenuEdicionCopy()

        If ControlLocalTextBox Is Nothing Then Exit Sub
        ControlLocalTextBox.Copy()

    End Sub

    Private Sub MenuEdicionCopyCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ZMenuEdicionCopy()
        e.Handled = True

    End Sub

    Friend Sub ZMenuEdicionCopyAll()

        If ControlLocalTextBox Is Nothing Then Exit Sub
        ControlLocalTextBox.SelectAll()
        ControlLocalTextBox.Copy()

    End Sub

    Private Sub MenuEdicionCopyAllCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ZMenuEdicionCopyAll()
        e.Handled = True

    End Sub

    Friend Sub ZMenuEdicionSelectAll()

        If ControlLocalTextBox Is Nothing Then Exit Sub
        ControlLocalTextBox.SelectAll()
    End Sub


    Private Sub MenuEdicionSelectAllCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ZMenuEdicionSelectAll()
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Sets the selection length to 0 so the selection collapses to a caret at SelectionStart; no
    ''' text is removed.
    ''' </summary>
    Friend Sub ZMenuEdicionQuitarSeleccion()

        If ControlLocalTextBox Is Nothing Then Exit Sub
        ControlLocalTextBox.SelectionLength = 0

    End Sub

    ''' <summary>
    ''' Puts the caret after the last character and gives the TextBox focus. For example, with "abc"
    ''' this gives SelectionStart 3 and SelectionLength 0.
    ''' </summary>
    Public Sub ZMenuEdicionPonerCursorAlFinalDelTexto()

        If ControlLocalTextBox Is Nothing Then Exit Sub
        ControlLocalTextBox.SelectionStart = ControlLocalTextBox.Text.Length
        ControlLocalTextBox.SelectionLength = 0
        ControlLocalTextBox.Focus()

    End Sub


    Private Sub MenuEdicionQuitarSeleccionCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ZMenuEdicionQuitarSeleccion()
        e.Handled = True

    End Sub

    Friend Sub ZMenuEdicionPaste()

        If ControlLocalTextBox Is Nothing Then Exit Sub
        ControlLocalTextBox.Paste()

    End Sub

    Private Sub MenuEdicionPasteCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ZMenuEdicionPaste()
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Replaces the selection with an empty string, so only selected characters are removed; with
    ''' no selection the text is unchanged.
    ''' </summary>
    Friend Sub ZMenuEdicionDelete()

        If ControlLocalTextBox Is Nothing Then Exit Sub
        ControlLocalTextBox.SelectedText = String.Empty

    End Sub

    Private Sub MenuEdicionDeleteCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ZMenuEdicionDelete()
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Opens a Bing web search for the selected text. Any exception raised here, including from a
    ''' missing TextBox or a failed Process.Start, is caught and shown as an error box.
    ''' </summary>
    Friend Sub ZMenuEdicionBuscarEnBing()

        Try

            Dim textoABuscar As String

            '- Coge lo que hya seleccionado
            textoABuscar = ControlLocalTextBox.SelectedText

            textoABuscar = textoABuscar.Trim
            ' EscapeDataString encodes spaces as %20, and the Replace turns them into + for the
            ' query string. For example, "hola mundo" becomes "hola+mundo" and "a&b" becomes
            ' "a%26b".
            textoABuscar = Uri.EscapeDataString(textoABuscar).Replace("%20", "+")
            Dim HipervinculoFinal As String
            HipervinculoFinal = String.Format("https://www.bing.com/search?q={0}&form=NPCTXT", textoABuscar)

            ' Process.Start is given the search address with no argument string.
            Process.Start(HipervinculoFinal, Nothing)

        Catch ex As Exception

            ' The error text names the module, declaring type and method found through reflection.
            ' It adds the current UTC time and the exception message in brackets, and ends with an
            ' /Eof line.
            Dim cadena As String
            Using sw As New StringWriter
                sw.WriteLine("ERROR EN: >{0}>{1}>{2}",
System.Reflection.MethodInfo.GetCurrentMethod.Module.Name,
System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name,
System.Reflection.MethodInfo.GetCurrentMethod.Name)

                sw.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)

                sw.WriteLine("DESCRIPCION  : ")
                sw.WriteLine("El proceso de búsqueda en BING ha fallado.")
                sw.WriteLine("Error no previsto.")
                sw.WriteLine("Mensaje de error del sistema:")
                sw.WriteLine("[{0}]", ex.Message)
                sw.WriteLine("/Eof")
                sw.Flush()

                cadena = sw.ToString

            End Using


            MessageBox.Show(cadena, "Error",
                            MessageBoxButton.OK,
                            MessageBoxImage.Error,
                            MessageBoxResult.OK,
                            MessageBoxOptions.None)

        End Try

    End Sub

    Private Sub MenuEdicionBuscarEnBingCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ZMenuEdicionBuscarEnBing()
        e.Handled = True

    End Sub

    '- MENU EDICION - BUSCAR
    Private WithEvents ObjVentanaBuscar As WindowMenuEdicionBuscarDialog

    ''' <summary>
    ''' The dialog's buttons call the same methods as the matching commands. Because these calls
    ''' skip CanExecute, the dialog can replace even when the replacement text is empty.
    ''' </summary>
    Private Sub ObjVentanaBuscar_ZButtonBuscarSiguientePulsado(sender As Object, e As EventArgs) Handles ObjVentanaBuscar.ZButtonBuscarSiguientePulsado
        ZMenuEdicionBuscarSiguiente()
    End Sub

    Private Sub ObjVentanaBuscar_ZButtonReemplazarPulsado(sender As Object, e As EventArgs) Handles ObjVentanaBuscar.ZButtonReemplazarPulsado
        ZMenuEdicionReemplazar()
    End Sub

    Private Sub ObjVentanaBuscar_ZButtonReemplazarTodoPulsado(sender As Object, e As EventArgs) Handles ObjVentanaBuscar.ZButtonReemplazarTodoPulsado
        ZMenuEdicionReemplazarTodo()
    End Sub

    ''' <summary>
    ''' The dialog is closed and the field cleared, so the next ZMenuEdicionBuscar creates a fresh
    ''' dialog.
    ''' </summary>
    Private Sub ObjVentanaBuscar_ZButtonCancelarPulsado(sender As Object, e As EventArgs) Handles ObjVentanaBuscar.ZButtonCancelarPulsado
        ObjVentanaBuscar.Close()
        ObjVentanaBuscar = Nothing
    End Sub

    ''' <summary>
    ''' Clearing the field on Closed covers a dialog closed by its own window frame. Commands that
    ''' check ObjVentanaBuscar Is Nothing then stop finding a closed window.
    ''' </summary>
    Private Sub ObjVentanaBuscar_Closed(sender As Object, e As EventArgs) Handles ObjVentanaBuscar.Closed
        ObjVentanaBuscar = Nothing
    End Sub

    '-
    Friend Sub ZMenuEdicionBuscar()

        ' A dialog is created only when none is open; an already open one is shown again as it is.
        ' On creation, the search box is filled with the last searched word when there is one.
        ' Otherwise it gets the editor's current selection, which is then remembered as the search
        ' word.
        If ObjVentanaBuscar Is Nothing Then

            ObjVentanaBuscar = New WindowMenuEdicionBuscarDialog

            If String.IsNullOrWhiteSpace(campoPalabraQueSeBusca) = True Then
                Dim elTextoSeleccionadoEnElEditor As String = ControlLocalTextBox.SelectedText
                ObjVentanaBuscar.ZTextoABuscar = elTextoSeleccionadoEnElEditor
                campoPalabraQueSeBusca = ObjVentanaBuscar.ZTextoABuscar
            Else
                ObjVentanaBuscar.TextBoxBuscar.Text = campoPalabraQueSeBusca
            End If

        End If

        '-
        'http://stackoverflow.com/questions/7460457/how-you-set-the-startuplocation-of-a-toolwindow-to-a-sensible-location

        If Me.Parent Is Nothing = False Then
            ' When the control has a parent, the dialog's startup location is set to Manual
            ' instead of its default.
            ObjVentanaBuscar.WindowStartupLocation = WindowStartupLocation.Manual
        End If

        ' Show is non-modal, so the user can keep editing while the dialog stays open and its
        ' buttons keep driving the search.
        ObjVentanaBuscar.Show()

    End Sub

    Private Sub MenuEdicionFindCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ZMenuEdicionBuscar()
        e.Handled = True

    End Sub

    Private Sub MenuEdicionBuscarSiguienteCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ZMenuEdicionBuscarSiguiente()
        e.Handled = True

    End Sub


    ''' <summary>
    ''' Index of the last match. The value -1 means the next forward search starts at index 0. It
    ''' changes only in the two search methods, so edits and caret moves in between don't update it.
    ''' </summary>
    Private campoPalabraQueSeBusca As String
    Private campoPosicionInicioPalabra As Integer = -1
    ''' <summary>
    ''' The nullable case option picks the comparison: True gives CurrentCulture, False gives
    ''' CurrentCultureIgnoreCase, and Nothing gives InvariantCulture, which is still case-sensitive.
    ''' </summary>
    Private campoCoincidirMayusculasYMinusculas As Boolean? = Nothing
    Private campoComparacionTipo As StringComparison
    Private campoDireccionDeBusqueda As WindowMenuEdicionBuscarDialog.DireccionDeBusquedaEnum

    '- REEMPLAZAR TEXTO
    '- http://www.thecodeproject.com/Articles/18792/Custom-controls-with-menus-in-Windows-Presentation
    Friend Sub ZMenuEdicionBuscarSiguiente()

        ' Without an open dialog there is no search text, so the call is ignored. Each call
        ' re-reads the trimmed word, case option and direction from the dialog.
        If ObjVentanaBuscar Is Nothing Then Exit Sub

        ControlLocalTextBox.Focus()

        '- Palabra que se va a buscar, y le quitamos los espacios al principio y final
        campoPalabraQueSeBusca = ObjVentanaBuscar.ZTextoABuscar.Trim

        '- Buscamos mayusculas
        campoCoincidirMayusculasYMinusculas = ObjVentanaBuscar.ZCoincidirMayusculasYMinusculas

        '-
        If (campoCoincidirMayusculasYMinusculas = True) Then
            campoComparacionTipo = StringComparison.CurrentCulture
        ElseIf (campoCoincidirMayusculasYMinusculas = False) Then
            campoComparacionTipo = StringComparison.CurrentCultureIgnoreCase
        Else
            campoComparacionTipo = StringComparison.InvariantCulture
        End If

        '- Buscarsiguiente
        '- IndexOf(String, Int32, StringComparison) Devuelve
        '- El índice de base cero de la primera aparición de value que se encuentra en la
        '- cadena actual.El proceso de búsqueda se inicia en un carácter concreto
        '- de la cadena actual y usa el tipo de comparación especificada.
        '- Si el valor no se encuentra, se devuelve -1.

        '- Palabra que está buscando
        '- Necesito saber la posicion donde se ha encontrado, eso es campoPosicionInicioPalabra

        campoDireccionDeBusqueda = ObjVentanaBuscar.ZDireccionDeBusqueda

        ' The Up direction is handed to the backward search, and that method hands Down back here.
        ' Each checks the opposite value, so they don't call each other endlessly.
        If (campoDireccionDeBusqueda = WindowMenuEdicionBuscarDialog.DireccionDeBusquedaEnum.Arriba) Then
            ZMenuEdicionBuscarAnterior()
        Else

            '- Ha llegado a final del texto
            If (campoPosicionInicioPalabra + 1 >= ControlLocalTextBox.Text.Length) Then
                ' When the last match already ends the scan at the final character, the position
                ' resets so the search wraps to index 0. This also keeps startIndex inside the
                ' text.
                campoPosicionInicioPalabra = -1
            End If

            ' Searches from one past the last match. For example, in "abcabc" for "bc": starting
            ' from -1, IndexOf from 0 finds 1; the next press, from 2, finds 4; the next, from 5,
            ' misses.
            campoPosicionInicioPalabra = ControlLocalTextBox.Text.IndexOf(value:=campoPalabraQueSeBusca,
                                                                          startIndex:=campoPosicionInicioPalabra + 1,
                                                                          comparisonType:=campoComparacionTipo)

            '- No ha encontrado nada
            '-  Empezamos de 0, pero -1 significa que ha acabado de buscar y tiene que volver a empezar
            If (campoPosicionInicioPalabra = -1) Then

                '- Si ha llegado al final del texto, le avisamos
                MessageBox.Show(String.Format("No se encontró [{0}] ", campoPalabraQueSeBusca), "Buscar",
                                                                   MessageBoxButton.OK,
                                                                   MessageBoxImage.Information,
                                                                   MessageBoxResult.OK,
                                                                   MessageBoxOptions.None)

                ' After a miss the position goes back to -1, so the next press starts again from
                ' index 0 and finds the first match.
                campoPosicionInicioPalabra = -1

            Else

                ' A match is shown by selecting it, which is what ZMenuEdicionReemplazar later
                ' overwrites.
                ControlLocalTextBox.SelectionStart = campoPosicionInicioPalabra
                ControlLocalTextBox.SelectionLength = campoPalabraQueSeBusca.Length

            End If

        End If

    End Sub

    Private Sub MenuEdicionBuscarSiguienteCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        e.CanExecute = ZMenuEdicionBuscarAuxiliarSeEjecutaBuscarSiguiente()
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Find-next and find-previous are enabled only while the dialog is open and its search text is
    ''' non-null and non-empty. The check is on the untrimmed text.
    ''' </summary>
    Friend Function ZMenuEdicionBuscarAuxiliarSeEjecutaBuscarSiguiente() As Boolean

        '-
        Dim Valida As Boolean = True

        If ObjVentanaBuscar Is Nothing Then
            Valida = False
        Else

            If ObjVentanaBuscar.ZTextoABuscar Is Nothing Then
                Valida = False
            Else
                If ObjVentanaBuscar.ZTextoABuscar.Length = 0 Then
                    Valida = False
                End If

            End If
        End If

        Return Valida

    End Function

    Private Sub MenuEdicionBuscarAnteriorCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ZMenuEdicionBuscarAnterior()
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Mirrors the forward search but scans backwards with LastIndexOf from just before the last
    ''' match, wrapping from the start back to the end.
    ''' </summary>
    Friend Sub ZMenuEdicionBuscarAnterior()

        If ObjVentanaBuscar Is Nothing Then Exit Sub

        ControlLocalTextBox.Focus()

        '- Palabra que se va a buscar, y le quitamos los espacios al principio y final
        campoPalabraQueSeBusca = ObjVentanaBuscar.ZTextoABuscar.Trim

        '- Buscamos mayusculas
        campoCoincidirMayusculasYMinusculas = ObjVentanaBuscar.ZCoincidirMayusculasYMinusculas

        '-
        If (campoCoincidirMayusculasYMinusculas = True) Then
            campoComparacionTipo = StringComparison.CurrentCulture
        ElseIf (campoCoincidirMayusculasYMinusculas = False) Then
            campoComparacionTipo = StringComparison.CurrentCultureIgnoreCase
        Else
            campoComparacionTipo = StringComparison.InvariantCulture
        End If

        '- Buscarsiguiente
        '- IndexOf(String, Int32, StringComparison) Devuelve
        '- El índice de base cero de la primera aparición de value que se encuentra en la
        '- cadena actual.El proceso de búsqueda se inicia en un carácter concreto
        '- de la cadena actual y usa el tipo de comparación especificada.
        '- Si el valor no se encuentra, se devuelve -1.

        '- Palabra que está buscando
        '- Necesito saber la posicion donde se ha encontrado, eso es campoPosicionInicioPalabra

        campoDireccionDeBusqueda = ObjVentanaBuscar.ZDireccionDeBusqueda

        If (campoDireccionDeBusqueda = WindowMenuEdicionBuscarDialog.DireccionDeBusquedaEnum.Abajo) Then
            ZMenuEdicionBuscarSiguiente()
        Else

            '- Ha llegado a final del texto
            If (campoPosicionInicioPalabra < 0 OrElse campoPosicionInicioPalabra > ControlLocalTextBox.Text.Length) Then
                ' A position of -1 (the initial or forward-reset value) or one beyond the text
                ' moves the search start to the end of the text.
                campoPosicionInicioPalabra = ControlLocalTextBox.Text.Length
            End If

            If (campoPosicionInicioPalabra = 0) Then
                ' A match at index 0 would make startIndex -1, which is out of range for a
                ' non-empty string. Raising it to 1 gives startIndex 0, which then misses and
                ' wraps.
                campoPosicionInicioPalabra = 1
            End If

            ' For example, in "abcabc" for "bc" from -1: the position becomes 6 and the search
            ' from 5 finds 4. The next press, from 3, finds 1. The next, from 0, misses because
            ' "bc" cannot end at index 0.
            campoPosicionInicioPalabra = ControlLocalTextBox.Text.LastIndexOf(value:=campoPalabraQueSeBusca,
                                                                          startIndex:=campoPosicionInicioPalabra - 1,
                                                                          comparisonType:=campoComparacionTipo)


            '- No ha encontrado nada
            '-  Empezamos de 0, pero -1 significa que ha acabado de buscar y tiene que volver a empezar
            If (campoPosicionInicioPalabra = -1) Then

                '- Si ha llegado al final del texto, le avisamos
                MessageBox.Show(String.Format("No se encontró [{0}] ", campoPalabraQueSeBusca), "Buscar",
                                                                   MessageBoxButton.OK,
                                                                   MessageBoxImage.Information,
                                                                   MessageBoxResult.OK,
                                                                   MessageBoxOptions.None)

                ' After a miss the position moves past the last index, so the next press wraps round
                ' and searches back from the end.
                campoPosicionInicioPalabra = ControlLocalTextBox.Text.Length

            Else

                ' Selects the match so replace and further backward searches start from it.
                ControlLocalTextBox.SelectionStart = campoPosicionInicioPalabra
                ControlLocalTextBox.SelectionLength = campoPalabraQueSeBusca.Length


            End If

            ' Focus moves to the user control itself after a backward search, whether it found a
            ' match or not.
            Me.Focus()

        End If


    End Sub

    Private Sub MenuEdicionBuscarAnteriorCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        e.CanExecute = ZMenuEdicionBuscarAuxiliarSeEjecutaBuscarSiguiente()
        e.Handled = True

    End Sub

    Private Sub MenuEdicionReplaceCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ZMenuEdicionReemplazar()
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Overwrites whatever is selected with the replacement text, normally the match just found,
    ''' and does not search again. With no selection, setting SelectedText inserts the text at the
    ''' caret.
    ''' </summary>
    Friend Sub ZMenuEdicionReemplazar()

        If ObjVentanaBuscar Is Nothing Then Exit Sub

        ControlLocalTextBox.SelectedText = ObjVentanaBuscar.ZTextoAReemplazar
        ControlLocalTextBox.Focus()


    End Sub

    Private Sub MenuEdicionReplaceCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        e.CanExecute = ZMenuEdicionReemplazarAuxiliarSeEjecutaReemplazar()
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Replace is enabled only when find-next would be and the dialog's replacement text is also
    ''' non-empty.
    ''' </summary>
    Friend Function ZMenuEdicionReemplazarAuxiliarSeEjecutaReemplazar() As Boolean

        Dim Valida As Boolean = ZMenuEdicionBuscarAuxiliarSeEjecutaBuscarSiguiente()

        If Valida = True Then

            If ObjVentanaBuscar.ZTextoAReemplazar Is Nothing Then
                Valida = False
            Else
                If ObjVentanaBuscar.ZTextoAReemplazar.Length = 0 Then
                    Valida = False
                End If
            End If
        End If

        Return Valida

    End Function

    Private Sub MenuEdicionReemplazarTodoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ZMenuEdicionReemplazarTodo()
        e.Handled = True

    End Sub

    Friend Sub ZMenuEdicionReemplazarTodo()

        ' Replace all reads the dialog's text boxes directly, untrimmed, and honours the case
        ' option. The whole Text is rewritten and the selection cleared.
        If ObjVentanaBuscar Is Nothing Then Exit Sub

        '- REEMPLAZAR TODO
        If ObjVentanaBuscar.ZCoincidirMayusculasYMinusculas = False Then
            ' Only an explicit False for the case option takes this case-insensitive path. VB
            ' Replace with start 1 and count -1 replaces every match, and If turns a Nothing
            ' result into an empty string before it reaches Text.
            ControlLocalTextBox.Text = If(Microsoft.VisualBasic.Strings.Replace(ControlLocalTextBox.Text, ObjVentanaBuscar.TextBoxBuscar.Text, ObjVentanaBuscar.TextBoxReemplazar.Text, 1, -1, Microsoft.VisualBasic.CompareMethod.Text), String.Empty)
        Else
            ' String.Replace compares ordinally and case-sensitively. For example, replacing "a"
            ' with "b" in "Aaa" gives "Abb".
            ControlLocalTextBox.Text = ControlLocalTextBox.Text.Replace(ObjVentanaBuscar.TextBoxBuscar.Text, ObjVentanaBuscar.TextBoxReemplazar.Text)
        End If
        ' The search position field is not reset, so the next find continues from its old index in
        ' the rewritten text.
        ControlLocalTextBox.SelectionLength = 0
        ControlLocalTextBox.Focus()

    End Sub

    Friend Sub MenuEdicionReemplazarTodoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        e.CanExecute = ZMenuEdicionReemplazarAuxiliarSeEjecutaReemplazar()
        e.Handled = True

    End Sub

#End Region

#Region "MENUHERRAMIENTAS"

    ''' <summary>
    ''' Tools commands delegate to shared helpers that take no state from this control, except word
    ''' count.
    ''' </summary>
    Private Sub MenuHerramientasCalculadoraCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        Util.Menus.WpfMenuMisHerramientas.AccionMenuHerramientasCalculadora()
        e.Handled = True

    End Sub

    Private Sub MenuHerramientasNotepadCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        Util.Menus.WpfMenuMisHerramientas.AccionMenuHerramientasBlokDeNotas()
        e.Handled = True

    End Sub

    Private Sub MenuHerramientasNavegadorCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        Util.Menus.WpfMenuMisHerramientas.AccionMenuHerramientasNavegador()
        e.Handled = True

    End Sub

    Private Sub MenuHerramientasOpcionesCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        Util.Menus.WpfMenuMisHerramientas.AccionMenuHerramientasOpciones()
        e.Handled = True

    End Sub

    Private Sub MenuHerramientasContarPalabrasCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ' Word count receives a snapshot of the current text.
        Util.Menus.WpfMenuMisHerramientas.AccionMenuHerramientasContarPalabras(ControlLocalTextBox.Text)
        e.Handled = True

    End Sub

#End Region

#Region "DRAGS AND DROP AREA CONTROL"

    '- Para evitar que aparezca el cursor de prohibido, cuando comienza el DragAndDrop
    Private Sub EventoPreviewDragOver(sender As Object, args As DragEventArgs)
        ' The copy effect is allowed only when the drag carries exactly one file path or some
        ' text; otherwise None shows the no-drop cursor.
        args.Effects = If(String.IsNullOrWhiteSpace(GetFicheroArrastrado(args)), DragDropEffects.None, DragDropEffects.Copy)
        args.Handled = True
    End Sub

    ''' <summary>
    ''' Same test on entry, so the cursor is right from the first moment the drag enters the
    ''' control.
    ''' </summary>
    Private Sub EventoPreviewDragEnter(sender As Object, args As DragEventArgs)

        If Not String.IsNullOrWhiteSpace(GetFicheroArrastrado(args)) Then
            args.Effects = DragDropEffects.Copy
        Else
            args.Effects = DragDropEffects.None
        End If
        args.Handled = True

    End Sub

    Private Sub EventoPreviewDrop(ByVal sender As Object, ByVal args As DragEventArgs)

        ' Dropping replaces the whole text with the dropped path or text rather than inserting it
        ' at the caret. The change raises ZValueChanged.
        Dim pathFichero As String = GetFicheroArrastrado(args)
        If Not String.IsNullOrWhiteSpace(pathFichero) Then
            '- Insertamos el fichero arrastrado
            ControlLocalTextBox.Text = pathFichero
        End If
        ' Marking the preview event handled means later handlers on the route that don't ask for
        ' handled events skip this drop.
        args.Handled = True

    End Sub

    ''' <summary>
    ''' Returns the single dropped file path, or else the dropped text, or else an empty string. The
    ''' drag handlers use an empty result to refuse the drop.
    ''' </summary>
    Private Function GetFicheroArrastrado(args As DragEventArgs) As String

        Dim pathFichero As String = String.Empty

        '- Si es directorio lista solo una
        If args.Data.GetDataPresent(DataFormats.FileDrop, True) Then
            Dim pathFicheros As String() = TryCast(args.Data.GetData(DataFormats.FileDrop, True), String())
            ' Only a drop of exactly one file yields a path. Two or more files fall through to the
            ' text check.
            If pathFicheros.Length = 1 Then
                pathFichero = pathFicheros(0)
            End If
        End If


        If String.IsNullOrWhiteSpace(pathFichero) Then


            '- Si es un texto lo pasa
            '-http://stackoverflow.com/questions/37879393/datagrid-cell-drag-and-drop
            If args.Data.GetDataPresent(DataFormats.Text, True) Then
                ' TryCast gives Nothing if the text data is not a string, and the callers treat
                ' Nothing as no data.
                pathFichero = TryCast(args.Data.GetData(DataFormats.Text, True), String)
            End If

        End If

        Return pathFichero

    End Function

#End Region

    ''' <summary>
    ''' InitializeComponent creates ControlLocalTextBox. Only after it runs can
    ''' InicializarMenuFichero bind the file-menu helper to that TextBox.
    ''' </summary>
    Public Sub New()

        ' メインスレッドの依存関係を含む呼び出しです。
        InitializeComponent()

        '- Inicializamos menu archivo

        InicializarMenuFichero()


    End Sub

    ''' <summary>
    ''' Moving the mouse over the text area gives it keyboard focus, so typing and focus-routed
    ''' commands reach the TextBox without a click.
    ''' </summary>
    Private Sub ControlLocalTextBox_MouseEnter(sender As Object, e As MouseEventArgs) Handles ControlLocalTextBox.MouseEnter
        ControlLocalTextBox.Focus()

    End Sub

End Class
