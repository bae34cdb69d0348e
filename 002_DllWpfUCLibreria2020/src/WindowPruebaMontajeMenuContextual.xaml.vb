Imports System.IO
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Dll_Wpf_UC_Libreria_2020.Util.Menus
Imports System.Windows

''' <summary>
''' Test window that hosts a text box with a full context menu. Command enablement comes from the
''' CanExecute handlers below, and file actions are delegated to Wpf_TextBox_MenuArchivo.
''' </summary>
Public Class WindowPruebaMontajeMenuContextual

    ''' <summary>
    ''' Evento para interceptar el cambio de texto dentro del control de texto
    ''' 
    ''' GESTION DEL MENU FICHERO
    ''' </summary>
    Public Event TextChanged As TextChangedEventHandler

    ''' <summary>
    ''' Propiedad interna que gestiona el menu de ficheros
    ''' </summary>
    Private WithEvents ObjMenuArchivo As New Dll_Wpf_UC_Libreria_2020.Util.IO.Wpf_TextBox_MenuArchivo(LocalTextBox)

    ''' <summary>
    ''' Iniciliza los componentes visuales del control de usuario 
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ' The field initializer of ObjMenuArchivo runs before InitializeComponent, when
        ' LocalTextBox is still Nothing. This call replaces that instance with one bound to the
        ' created text box, so it must stay after InitializeComponent.
        InicializarMenuFichero()
    End Sub

    ''' <summary>
    ''' Señal la fijación de un cambio del Texto de la Aplicación
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub LocalTextBox_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Pasamos el evento a la aplicación que intereses
        RaiseEvent TextChanged(sender, e)
        ' Handled stops the original TextChanged from bubbling further once it has been re-raised
        ' through this class's own event.
        e.Handled = True
    End Sub

#Region "GESTION METODOS PARA EL HABILITAR EL MENU"

    ''' <summary>
    ''' Este método auxiliar, averigua si hay algún texto 
    ''' selecionado en el objeto LocalTextBox
    ''' </summary>
    ''' <returns></returns>
    Private Function Auxiliar_HayAlgunTextoSeleccionado() As Boolean

        ' LocalTextBox is Nothing until InitializeComponent has run, and any command relying on it
        ' is then reported as disabled.
        If LocalTextBox Is Nothing Then
            Return False
        ElseIf LocalTextBox.SelectionLength > 0 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Menu en ejecución siempre debe haber un texto selecionado
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub OpcionMenuSiTieneQueHaberTextoSeleccionadoCmd_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        ' Shared by Cut, Copy, Delete, web search and clearing the selection: all of them need
        ' SelectionLength > 0.
        e.CanExecute = Auxiliar_HayAlgunTextoSeleccionado()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Membú en ejecución. Solo se activa si no hay ningún texto seleccionado
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub OpcionMenuNoPuedeHaberTextoSeleccionadoCmd_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = Not Auxiliar_HayAlgunTextoSeleccionado()
        e.Handled = True
    End Sub


    ''' <summary>
    ''' El menu siempre se ejecuta
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub OpcionMenuSiempreSeEjecutaCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        ' "Always" here means as soon as the text box exists.
        If LocalTextBox Is Nothing Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If

        e.Handled = True
    End Sub

    ''' <summary>
    ''' Enabled only when the box holds at least one character, whitespace included.
    ''' </summary>
    Private Sub OpcionMenuSiDebeHaberAlgunTextoEnElTextBox_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        If LocalTextBox Is Nothing Then
            e.CanExecute = False
        ElseIf LocalTextBox.Text.Length > 0 Then
            e.CanExecute = True
        Else
            e.CanExecute = False
        End If
        e.Handled = True
    End Sub
#End Region

#Region "METODOS PARA EL MENÚ DE FICHERO"


    ''' <summary>
    ''' Inicializa una sesión de gestión de menu fichero
    ''' </summary>
    Private Sub InicializarMenuFichero()
        Me.ObjMenuArchivo = New Dll_Wpf_UC_Libreria_2020.Util.IO.Wpf_TextBox_MenuArchivo(LocalTextBox)
    End Sub

    Private Sub FileNewCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        ObjMenuArchivo.FileNew()

        e.Handled = True
    End Sub


    ''' <summary>
    ''' Inserta un fichero (in situ) dentro del mismo fichero
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub FileInsertarFicheroTextoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ObjMenuArchivo.FileInsertarFichero()

        e.Handled = True
    End Sub

    Private Sub FileOpenCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        ObjMenuArchivo.FileOpen()

        e.Handled = True
    End Sub

    Private Sub FileSaveCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        ObjMenuArchivo.FileSave()

        e.Handled = True
    End Sub


    Private Sub FileSaveCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Save is enabled only while the file menu object reports unsaved changes.
        e.CanExecute = ObjMenuArchivo.PendienteDeGrabar
    End Sub

    Private Sub FileSaveAsCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        ObjMenuArchivo.FileSaveAs()

        e.Handled = True
    End Sub

    Private Sub FileLoadAsSoapCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' Vaya de momento pongo este pito porque suena a retro.
        Dim audio As New Microsoft.VisualBasic.Devices.Audio()
        audio.PlaySystemSound(System.Media.SystemSounds.Beep)

        e.Handled = True
    End Sub

    Private Sub FileSaveAsSoapCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' Vaya de momento pongo este pito para dar la sensación de que estoy trabajando bien
        Dim audio As New Microsoft.VisualBasic.Devices.Audio()
        audio.PlaySystemSound(System.Media.SystemSounds.Beep)

        e.Handled = True
    End Sub

    Private Sub FilePrintCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        ObjMenuArchivo.FilePrint()

        e.Handled = True
    End Sub

    Private Sub FileEnviarEmailCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ObjMenuArchivo.FileSendEmail()

        e.Handled = True
    End Sub


#End Region
#Region "METODOS PARA EL MENÚ DE EDICION (CON EXPCECCION DE LAS BUSQUEDAS)"

    Private Sub MenuEdicionUndoCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' The Undo binding is always enabled, so this check is what prevents acting on an empty
        ' undo stack.
        If LocalTextBox.CanUndo Then
            LocalTextBox.Undo()
        End If

        e.Handled = True
    End Sub


    Private Sub MenuEdicionRedoCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        If LocalTextBox.CanRedo Then
            LocalTextBox.Redo()
        End If

        e.Handled = True
    End Sub

    Private Sub MenuEdicionCutCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        LocalTextBox.Cut()

        e.Handled = True
    End Sub


    Private Sub MenuEdicionCopyCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        LocalTextBox.Copy()

        e.Handled = True
    End Sub

    Private Sub MenuEdicionCopyAllCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' The whole text stays selected after copying.
        LocalTextBox.SelectAll()
        LocalTextBox.Copy()

        e.Handled = True
    End Sub

    Private Sub MenuEdicionSelectAllCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        LocalTextBox.SelectAll()

        e.Handled = True
    End Sub

    Private Sub MenuEdicionQuitarSeleccionCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' Collapses the selection at SelectionStart, which leaves the caret where the selection
        ' began.
        LocalTextBox.SelectionLength = 0

        e.Handled = True
    End Sub

    Private Sub MenuEdicionPasteCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        LocalTextBox.Paste()

        e.Handled = True
    End Sub

    Private Sub MenuEdicionDeleteCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' Writing an empty SelectedText deletes the selection; the command is enabled only when
        ' something is selected.
        LocalTextBox.SelectedText = String.Empty

        e.Handled = True
    End Sub

    Private Sub MenuEdicionBuscarEnGoogleCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        Try
            Dim TextoABuscar As String = LocalTextBox.SelectedText
            TextoABuscar = TextoABuscar.Trim
            ' Escaped before spaces are turned into '+'. For example, "a b&c" becomes "a%20b%26c",
            ' and the next line turns that into "a+b%26c", so '&' cannot break the query string.
            TextoABuscar = Uri.EscapeDataString(TextoABuscar)
            TextoABuscar = TextoABuscar.Replace("%20", "+")
            Dim url As String = String.Format("https://www.bing.com/search?q={0}&form=NPCTXT", TextoABuscar)
            ' Opens the URL with its shell handler, normally the default browser. Any failure is
            ' caught below and shown as a message.
            Process.Start(url, Nothing)

        Catch ex As Exception
            Dim texto As String
            Using output As New StringWriter
                output.WriteLine("ERROR EN: >{0}>{1}>{2}", System.Reflection.MethodInfo.GetCurrentMethod.Module.Name, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name)
                output.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                output.WriteLine("DESCRIPCION  : ")
                output.WriteLine("El proceso de búsqueda en BING ha fallado.")
                output.WriteLine("Error no previsto.")
                output.WriteLine("Mensaje de error del sistema:")
                output.WriteLine("[{0}]", ex.Message)
                output.WriteLine("/Eof")
                output.Flush()
                texto = output.ToString
            End Using
            MessageBox.Show(texto, "Error", MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
        End Try
        e.Handled = True
    End Sub


#Region "METODOS PARA EL MENÚ DE BUSQUEDA"
    Private WithEvents ObjVentanaBuscar As WindowMenuEdicionBuscarDialog
    Private campoPalabraQueSeBusca As String
    Private campoPosicionInicioPalabra As Integer = -1

    ''' <summary>
    ''' In VB a Nothing Boolean? passes neither the If nor the ElseIf test below, so the final
    ''' branch applies and the comparison becomes InvariantCulture, which is case-sensitive.
    ''' </summary>
    Private campoCoincidirMayusculasYMinusculas As Boolean? = Nothing
    Private campoComparacionTipo As StringComparison

    Private campoDireccionDeBusqueda As WindowMenuEdicionBuscarDialog.DireccionDeBusquedaEnum

    ''' <summary>
    ''' Control de botones que tienen que ocurrir en el contexto de la 
    ''' ejecución de la ventana de buscar
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ObjVentanaBuscar_ZButtonBuscarSiguientePulsado(sender As Object, e As EventArgs) Handles ObjVentanaBuscar.ZButtonBuscarSiguientePulsado
        AccionBuscarSiguiente()
    End Sub

    Private Sub ObjVentanaBuscar_ZButtonReemplazarPulsado(sender As Object, e As EventArgs) Handles ObjVentanaBuscar.ZButtonReemplazarPulsado
        AccionEdicionReplace()
    End Sub

    Private Sub ObjVentanaBuscar_ZButtonReemplazarTodoPulsado(sender As Object, e As EventArgs) Handles ObjVentanaBuscar.ZButtonReemplazarTodoPulsado
        AccionEdicionReemplazarTodo()
    End Sub

    Private Sub ObjVentanaBuscar_ZButtonCancelarPulsado(sender As Object, e As EventArgs) Handles ObjVentanaBuscar.ZButtonCancelarPulsado
        ' Setting the field to Nothing makes the next Find build a new dialog. It also disables
        ' find next, find previous, replace and replace all, which all require the dialog.
        ObjVentanaBuscar.Close()
        ObjVentanaBuscar = Nothing

    End Sub

    Private Sub ObjVentanaBuscar_Closed(sender As Object, e As EventArgs) Handles ObjVentanaBuscar.Closed
        ObjVentanaBuscar = Nothing
    End Sub

    ''' <summary>
    ''' Acción que activa la ventana de mostrar. Si la ventana está activada
    ''' usará esa misma. Lo único, si se está usando el contenido est copiado del
    ''' texto seleccionado.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MenuEdicionFindCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' An open dialog is reused as it is. The search text is seeded only when the dialog is
        ' created.
        If ObjVentanaBuscar Is Nothing Then
            ' Inicializamos el objeto 
            ObjVentanaBuscar = New WindowMenuEdicionBuscarDialog()

            ' With no earlier search word, the current selection seeds the dialog. Otherwise the
            ' last word searched is restored.
            If String.IsNullOrWhiteSpace(campoPalabraQueSeBusca) Then
                ObjVentanaBuscar.ZTextoABuscar = LocalTextBox.SelectedText
                ' Seteamos el valor que se va a usar en las futuras búsquedas
                campoPalabraQueSeBusca = ObjVentanaBuscar.ZTextoABuscar
            Else
                ObjVentanaBuscar.TextBoxBuscar.Text = campoPalabraQueSeBusca
            End If

        End If

        If Not Me.Parent Is Nothing Then
            ObjVentanaBuscar.WindowStartupLocation = WindowStartupLocation.Manual
        End If

        ' Show is modeless, so searches are driven by the dialog's button events while this window
        ' stays usable.
        ObjVentanaBuscar.Show()

        e.Handled = True
    End Sub


    Private Sub MenuEdicionBuscarSiguienteCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        AccionBuscarSiguiente()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' La búsqueda debe hacerse cuando se cumplen 3 condiciones:
    ''' 1.- Textbox tiene foco (se ha seleccionado)
    ''' 2.- Cuadro de diálogo 
    ''' 3.- No está vacío
    ''' </summary>
    Private Sub AccionBuscarSiguiente()

        If ObjVentanaBuscar Is Nothing Then
            Return
        End If

        LocalTextBox.Focus()
        ' The search word is trimmed, so leading and trailing spaces never take part in a search.
        ' The trimmed word is what the next Find restores.
        campoPalabraQueSeBusca = ObjVentanaBuscar.ZTextoABuscar.Trim


        'Comparar el usuario  ha decidido comparar entre mayúsculas y minusculas
        campoCoincidirMayusculasYMinusculas = ObjVentanaBuscar.ZCoincidirMayusculasYMinusculas
        If campoCoincidirMayusculasYMinusculas Then
            campoComparacionTipo = StringComparison.CurrentCulture
        ElseIf Not campoCoincidirMayusculasYMinusculas Then
            campoComparacionTipo = StringComparison.CurrentCultureIgnoreCase
        Else
            campoComparacionTipo = StringComparison.InvariantCulture
        End If

        'Dirección en la que se van a realizar las búsquedas
        campoDireccionDeBusqueda = ObjVentanaBuscar.ZDireccionDeBusqueda
        ' Next and previous hand off to each other only for the opposite direction: Arriba goes to
        ' AccionBuscarAnterior, which returns here only for Abajo. The two cannot loop.
        If campoDireccionDeBusqueda = WindowMenuEdicionBuscarDialog.DireccionDeBusquedaEnum.Arriba Then

            ' Si la dirección de búsqueda es hacia arriba se usa la funcionalidad de
            ' búsqueda anterior
            AccionBuscarAnterior()
            Return
        End If


        ' Si estamos de por encima el texto no se lo saltamos
        If campoPosicionInicioPalabra + 1 >= LocalTextBox.Text.Length Then
            campoPosicionInicioPalabra = -1
        End If

        ' The search starts one character past the cursor, which keeps the previous match from
        ' being found again. The cursor is shared with find previous.
        campoPosicionInicioPalabra = LocalTextBox.Text.IndexOf(campoPalabraQueSeBusca, campoPosicionInicioPalabra + 1, campoComparacionTipo)

        ' Si no hay texto buscado
        If campoPosicionInicioPalabra = -1 Then
            MessageBox.Show(String.Format("No se encontró [{0}] ", campoPalabraQueSeBusca), "Buscar", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.None)
            ' After a miss the cursor goes back to -1, so the next search starts at index 0.
            campoPosicionInicioPalabra = -1

        Else
            ' The cursor stays at the start of the match and is also the starting point for find
            ' previous.
            LocalTextBox.SelectionStart = campoPosicionInicioPalabra
            LocalTextBox.SelectionLength = campoPalabraQueSeBusca.Length

        End If

    End Sub


    Private Sub MenuEdicionBuscarSiguienteCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = AuxiliarSeEjecutaBuscarSiguiente()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Dialog open and search text not empty. Find previous uses the same rule, and replace builds
    ''' on it.
    ''' </summary>
    Private Function AuxiliarSeEjecutaBuscarSiguiente() As Boolean
        Dim sePuedeEjecutar As Boolean = True

        If ObjVentanaBuscar Is Nothing Then
            sePuedeEjecutar = False
        ElseIf ObjVentanaBuscar.ZTextoABuscar Is Nothing Then
            sePuedeEjecutar = False
        ElseIf ObjVentanaBuscar.ZTextoABuscar.Length = 0 Then
            sePuedeEjecutar = False
        End If

        Return sePuedeEjecutar
    End Function

#Region "MENÚ BUSCAR AMTERIOR"

    Private Sub MenuEdicionBuscarAnteriorCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        AccionBuscarAnterior()
        e.Handled = True
    End Sub

    Private Sub AccionBuscarAnterior()
        If ObjVentanaBuscar Is Nothing Then
            Return
        End If

        LocalTextBox.Focus()
        campoPalabraQueSeBusca = ObjVentanaBuscar.ZTextoABuscar.Trim

        'Comparar el usuario  ha decidido comparar entre mayúsculas y minusculas
        campoCoincidirMayusculasYMinusculas = ObjVentanaBuscar.ZCoincidirMayusculasYMinusculas
        If campoCoincidirMayusculasYMinusculas Then
            campoComparacionTipo = StringComparison.CurrentCulture
        ElseIf Not campoCoincidirMayusculasYMinusculas Then
            campoComparacionTipo = StringComparison.CurrentCultureIgnoreCase
        Else
            campoComparacionTipo = StringComparison.InvariantCulture
        End If

        'Dirección en la que se van a realizar las búsquedas
        campoDireccionDeBusqueda = ObjVentanaBuscar.ZDireccionDeBusqueda
        If campoDireccionDeBusqueda = WindowMenuEdicionBuscarDialog.DireccionDeBusquedaEnum.Abajo Then
            AccionBuscarSiguiente()
            Return
        End If

        ' A cursor of 0 or below has no match before it, and one past the end of the text has no
        ' text there, so in both cases the search starts from the last character.
        If campoPosicionInicioPalabra <= 0 OrElse campoPosicionInicioPalabra > LocalTextBox.Text.Length Then
            campoPosicionInicioPalabra = LocalTextBox.Text.Length
        End If
        ' Searches backward and only matches lying within the first cursor characters. For
        ' example, with the cursor at 5, only indices 0 to 4 are scanned, so the current match is
        ' skipped.
        campoPosicionInicioPalabra = LocalTextBox.Text.LastIndexOf(campoPalabraQueSeBusca, campoPosicionInicioPalabra - 1, campoComparacionTipo)

        ' Si no hay texto buscado
        If campoPosicionInicioPalabra = -1 Then
            MessageBox.Show(String.Format("No se encontró [{0}] ", campoPalabraQueSeBusca), "Buscar", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.None)
            ' After a miss the cursor wraps past the last index, and the next backward search starts
            ' from the last character.
            campoPosicionInicioPalabra = LocalTextBox.Text.Length

        Else
            LocalTextBox.SelectionStart = campoPosicionInicioPalabra
            LocalTextBox.SelectionLength = campoPalabraQueSeBusca.Length

        End If


        Me.Focus()

    End Sub

    Private Sub MenuEdicionBuscarAnteriorCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = AuxiliarSeEjecutaBuscarSiguiente()
        e.Handled = True
    End Sub

#End Region

    Private Sub MenuEdicionReplaceCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        AccionEdicionReplace()
        e.Handled = True
    End Sub

    Private Sub AccionEdicionReplace()
        If ObjVentanaBuscar Is Nothing Then
            Return
        End If


        ' Overwrites whatever is selected, or inserts at the caret, without checking that it
        ' equals the search text. Normally the selection is the last match found.
        LocalTextBox.SelectedText = ObjVentanaBuscar.ZTextoAReemplazar
        LocalTextBox.Focus()
    End Sub

    Private Sub MenuEdicionReplaceCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = AuxiliarSeEjecutaReemplazar()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Replace needs everything find next needs plus non-empty replacement text. The dialog buttons
    ''' call the actions directly and do not go through this check.
    ''' </summary>
    Private Function AuxiliarSeEjecutaReemplazar() As Boolean
        Dim sePuedeEjecutar As Boolean = AuxiliarSeEjecutaBuscarSiguiente()

        If sePuedeEjecutar Then

            If ObjVentanaBuscar.ZTextoAReemplazar Is Nothing Then
                sePuedeEjecutar = False
            ElseIf ObjVentanaBuscar.ZTextoAReemplazar.Length = 0 Then
                sePuedeEjecutar = False
            End If
        End If
        Return sePuedeEjecutar
    End Function


    Private Sub MenuEdicionReemplazarTodoCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        AccionEdicionReemplazarTodo()

        e.Handled = True
    End Sub


    Private Sub AccionEdicionReemplazarTodo()
        If ObjVentanaBuscar Is Nothing Then
            ' Nada que hacer.
            Return
        End If

        ' Replace all uses the untrimmed dialog text and, like the find actions, honours the case
        ' option.
        If ObjVentanaBuscar.ZCoincidirMayusculasYMinusculas = False Then
            LocalTextBox.Text = If(Microsoft.VisualBasic.Strings.Replace(LocalTextBox.Text, ObjVentanaBuscar.TextBoxBuscar.Text, ObjVentanaBuscar.TextBoxReemplazar.Text, 1, -1, Microsoft.VisualBasic.CompareMethod.Text), String.Empty)
        Else
            LocalTextBox.Text = LocalTextBox.Text.Replace(ObjVentanaBuscar.TextBoxBuscar.Text, ObjVentanaBuscar.TextBoxReemplazar.Text)
        End If
        ' Earlier selection offsets no longer match the rewritten text, so the selection is
        ' collapsed.
        LocalTextBox.SelectionLength = 0
        LocalTextBox.Focus()

    End Sub

    Private Sub MenuEdicionReemplazarTodoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = AuxiliarSeEjecutaReemplazar()
        e.Handled = True
    End Sub

#End Region

    ''' <summary>
    ''' Herramientas
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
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

    Private Sub MenuHerramientasContarPalabrasCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        WpfMenuMisHerramientas.AccionMenuHerramientasContarPalabras(LocalTextBox.Text)
        e.Handled = True
    End Sub
#End Region


#Region "USUARIO ARRASTRA UN RECURSO DETERMINADO AL TEXTBOX"

    ''' <summary>
    ''' Controla el tema del Draggeo
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="args"></param>
    Private Sub EventoPreviewDragOver(sender As Object, args As DragEventArgs)

        ' Handling the preview keeps the TextBox's built-in drag logic from running, which would
        ' otherwise refuse file drops.
        args.Effects = If(String.IsNullOrWhiteSpace(GetFicheroArrastrado(args)), DragDropEffects.None, DragDropEffects.Copy)
        args.Handled = True

    End Sub

    Private Sub EventoPreviewDragEnter(sender As Object, args As DragEventArgs)

        ' The copy cursor is shown only when a single file path or plain text can be taken from
        ' the drag.
        Dim localNombreFichero = GetFicheroArrastrado(args)

        If Not String.IsNullOrWhiteSpace(localNombreFichero) Then
            args.Effects = DragDropEffects.Copy
        Else
            args.Effects = DragDropEffects.None
        End If

        args.Handled = True
    End Sub
    ''' <summary>
    ''' Evento que capta el arrastre y lo situa dentro de la ventana
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="args"></param>
    Private Sub EventoPreviewDrop(sender As Object, args As DragEventArgs)
        Dim localNombreFichero = GetFicheroArrastrado(args)
        If Not String.IsNullOrWhiteSpace(localNombreFichero) Then
            ' The whole content is replaced by the path or dragged text rather than inserted at
            ' the drop point. Handled stops the TextBox from inserting it as well.
            LocalTextBox.Text = localNombreFichero

        End If
        args.Handled = True
    End Sub

    ''' <summary>
    ''' Extrae el registro que ha sido arrastrado
    ''' </summary>
    ''' <param name="args"></param>
    Private Function GetFicheroArrastrado(args As DragEventArgs) As String
        ' Recuperar el fichero arrastrado
        Dim nombreFicheroAOutlook As String = String.Empty

        If args.Data.GetDataPresent(DataFormats.FileDrop, True) Then
            ' Cojo el recurso de aquí. Toma ummmm.
            Dim opNombresFicheros As String() = TryCast(args.Data.GetData(DataFormats.FileDrop, True), String())
            ' Only a drop of exactly one file is taken. Several files yield no path here and fall
            ' through to the text check.
            If opNombresFicheros.Length = 1 Then
                nombreFicheroAOutlook = opNombresFicheros(0)
            End If

        End If


        ' Plain text is accepted as a fallback, so any dragged text ends up in the box as if it
        ' were a path.
        If String.IsNullOrWhiteSpace(nombreFicheroAOutlook) Then
            If args.Data.GetDataPresent(DataFormats.Text, True) Then
                ' Cojo el recurso de aquí. Toma ummmm.
                nombreFicheroAOutlook = TryCast(args.Data.GetData(DataFormats.Text, True), String)

            End If
        End If
        Return nombreFicheroAOutlook
    End Function

#End Region


End Class
