' Extends the WPF TextBox with a context menu of file, editing and tool commands that is rebuilt
' on every opening, spelling suggestions, a find-and-replace flow driven by a non-modal dialog,
' and helpers that append log-style lines. Most menu click handlers forward to a public Z-prefixed
' method, so callers can run the same action without the menu. File actions go through one helper
' object created with the control, and tool actions go through shared methods of
' WpfMenuMisHerramientas. Find and replace keep their state in the campo fields and in the single
' ObjVentanaBuscar dialog. ZMenuEdicion09BuscarExecute must open that dialog before any search or
' replace method does anything. ZText mirrors Text through a dependency property and raises the
' ZValueChanged routed event when it is set in code.
Imports System.IO
Imports Dll_Wpf_UC_Libreria_2020.Util.Menus
Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Documents
Imports System.Windows.Input

''' <summary>
''' IMyTextBox is served by ZText and by the Z properties and methods of the last region.
''' IMyTextBoxWriteLine is served by ZWriteEntryInfo, ZWriteEntryWarning, ZWriteEntryError and
''' ZClearErrror, which colour the background and add prefixed lines.
''' </summary>
Public Class MyTextBox
    Inherits TextBox
    Implements IMyTextBox
    Implements IMyTextBoxWriteLine


    ''' <summary>
    ''' Holds only the most recently created separator. Every separator slot gets a fresh instance
    ''' because a WPF element can belong to only one parent, so one object cannot fill two places in
    ''' the menu.
    ''' </summary>
    Private Separador As Separator

    ''' <summary>
    ''' The command and key bindings for Nuevo are added only once, on the first menu build.
    ''' </summary>
    Private bindingsArchivoNuevoAñadidos As Boolean

    ''' <summary>
    ''' Created once, with the control itself as argument, and never replaced. The file reference
    ''' and the pending-save flag it keeps therefore survive the menu rebuilds that replace every
    ''' MenuItem field.
    ''' </summary>
    Private WithEvents ObjMenuArchivo As New Util.IO.Wpf_TextBox_MenuArchivo(Me)
    ''' <summary>
    ''' The MenuItem fields are WithEvents. Each time an InicializaMenu method assigns a new
    ''' instance, VB detaches the Handles methods from the old item and attaches them to the new
    ''' one, which keeps the Click handlers working after every rebuild.
    ''' </summary>
    Private WithEvents MenuArchivo As New MenuItem
    Private WithEvents MenuArchivo01Nuevo As New MenuItem
    Private WithEvents MenuArchivo02Open As New MenuItem
    Private WithEvents MenuArchivo03Insertar As New MenuItem
    Private WithEvents MenuArchivo04Save As New MenuItem
    Private WithEvents MenuArchivo05SaveAs As New MenuItem
    Private WithEvents MenuArchivo06OpenSoap As New MenuItem
    Private WithEvents MenuArchivo07SaveSoap As New MenuItem
    Private WithEvents MenuArchivo08Imprimir As New MenuItem
    Private WithEvents MenuArchivo09SendEmail As New MenuItem


    Private WithEvents MenuEdicion As New MenuItem
    Private WithEvents MenuEdicion01Deshacer As New MenuItem
    Private WithEvents MenuEdicion02Rehacer As New MenuItem
    Private WithEvents MenuEdicion03Cortar As New MenuItem
    Private WithEvents MenuEdicion04Copiar As New MenuItem
    Private WithEvents MenuEdicion05CopiarTodo As New MenuItem
    Private WithEvents MenuEdicion06Pegar As New MenuItem
    Private WithEvents MenuEdicion07Eliminar As New MenuItem

    Private WithEvents MenuEdicion08BuscarEnBing As New MenuItem

    'Esta linea la ponemos porque queremos que las 4 ventanas comparten la primera
    '(Si no, tenemos 4 ventanas abiertas a la vez)
    Private WithEvents ObjVentanaBuscar As WindowMenuEdicionBuscarDialog
    Private WithEvents MenuEdicion09Buscar As New MenuItem

    Private WithEvents MenuEdicion10BuscarSiguiente As New MenuItem
    Private WithEvents MenuEdicion11BuscarAnterior As New MenuItem
    Private WithEvents MenuEdicion12Reemplazar As New MenuItem
    Private WithEvents MenuEdicion13ReemplazarTodo As New MenuItem

    Private WithEvents MenuEdicion14SeleccionarTodo As New MenuItem
    Private WithEvents MenuEdicion15QuitarLaSeleccion As New MenuItem

    Private WithEvents MenuHerramientas As New MenuItem
    Private WithEvents MenuHerramientas01ContarPalabras As New MenuItem
    Private WithEvents MenuHerramientas02Calculadora As New MenuItem
    Private WithEvents MenuHerramientas03Notepad As New MenuItem
    Private WithEvents MenuHerramientas04Navegador As New MenuItem


    ''' <summary>
    ''' Puts the case option into its third, undecided state before the menu is built, then installs
    ''' the context menu and turns spell checking on.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        campoCoincidirMayusculasYMinusculas = Nothing
        InicializaComponente()
    End Sub

    Private Sub InicializaComponente()

        ' The menu built here is replaced again each time the menu opens, in
        ' MyTextBox_ContextMenuOpening.
        ContextMenu = GetContextMenu()
        ' Spelling errors found by the checker are what the menu-opening handler turns into
        ' suggestion entries.
        SpellCheck.IsEnabled = True
    End Sub

    ''' <summary>
    ''' Rebuilds the three submenus with new MenuItem instances and wraps them in a new ContextMenu.
    ''' Archivo, Edición and Herramientas are added in that order, so they are items 0 to 2 until
    ''' spelling entries are inserted above them.
    ''' </summary>
    Private Function GetContextMenu() As ContextMenu
        InicializaMenuArchivo()
        InicializaMenuEdicion()
        InicializaMenuHerramientas()

        Dim menuContextual As New ContextMenu
        menuContextual.Items.Add(Me.MenuArchivo)
        menuContextual.Items.Add(Me.MenuEdicion)
        menuContextual.Items.Add(Me.MenuHerramientas)
        Return menuContextual

    End Function

    ''' <summary>
    ''' Replaces the whole menu before each opening so that spelling entries added the previous time
    ''' do not pile up. When the caret sits on a misspelled word, it then puts the suggestions, a
    ''' separator, Ignore All and another separator above the three submenus.
    ''' </summary>
    Private Sub MyTextBox_ContextMenuOpening(sender As Object, e As ContextMenuEventArgs) Handles Me.ContextMenuOpening


        Me.ContextMenu = GetContextMenu()

        Dim position As Integer = Me.CaretIndex
        Dim insertIndex As Integer = 0
        ' The error is looked up at the caret index. Nothing means there is no error at that spot,
        ' and the plain three-submenu menu is kept.
        Dim errorOrtografico As SpellingError = Me.GetSpellingError(position)

        If errorOrtografico Is Nothing Then
            Return
        ElseIf errorOrtografico IsNot Nothing Then
            ' insertIndex tracks where the next entry goes. With two suggestions they take slots 0
            ' and 1, the separator takes 2, Ignore All takes 3 and the closing separator takes 4,
            ' so Archivo moves from slot 0 to slot 5.
            For Each suggestedString As String In errorOrtografico.Suggestions
                ' CorrectSpellingError, with the suggestion as its parameter, replaces the
                ' misspelled word. CommandTarget ties the command to this TextBox rather than to
                ' whatever element has focus.
                Dim item As New MenuItem() With {.Header = suggestedString, .FontWeight = FontWeights.Bold, .Command = EditingCommands.CorrectSpellingError, .CommandParameter = suggestedString, .CommandTarget = Me}
                Me.ContextMenu.Items.Insert(insertIndex, item)
                insertIndex += 1
            Next

            Dim separadorMenu As New Separator()
            Me.ContextMenu.Items.Insert(insertIndex, separadorMenu)
            insertIndex += 1

            Dim ignoreAllMenuItem As New MenuItem() With {.Header = "Ignore All", .Command = EditingCommands.IgnoreSpellingError, .CommandTarget = Me}
            Me.ContextMenu.Items.Insert(insertIndex, ignoreAllMenuItem)
            insertIndex += 1

            separadorMenu = New Separator()
            Me.ContextMenu.Items.Insert(insertIndex, separadorMenu)
        End If
    End Sub


    ''' <summary>
    ''' Always True, so ApplicationCommands.New, and with it Ctrl+U and the Nuevo item, is never
    ''' disabled.
    ''' </summary>
    Private Function EjecutarSiempreCanExecute() As Boolean
        Return True
    End Function

#Region "Menu 01 ARCHIVO"

    ''' <summary>
    ''' Replaces every Archivo MenuItem field with a new instance before filling it. GetContextMenu
    ''' runs on every opening, and an item already placed in an earlier menu cannot be added to a
    ''' new one.
    ''' </summary>
    Private Sub InicializaMenuArchivo()

        MenuArchivo = New MenuItem
        MenuArchivo01Nuevo = New MenuItem
        MenuArchivo02Open = New MenuItem
        MenuArchivo03Insertar = New MenuItem
        MenuArchivo04Save = New MenuItem
        MenuArchivo05SaveAs = New MenuItem
        MenuArchivo06OpenSoap = New MenuItem
        MenuArchivo07SaveSoap = New MenuItem
        MenuArchivo08Imprimir = New MenuItem
        MenuArchivo09SendEmail = New MenuItem

        MenuArchivo.Header = "Archivo"
        MenuArchivo.Name = "MenuArchivo"
        MenuArchivo.Icon = ""

        ' The command and key bindings belong to the TextBox itself, not to the menu, so they
        ' outlive every rebuild, and adding them again on each rebuild would stack duplicate
        ' bindings. Ctrl+U raises ApplicationCommands.New, which runs MenuArchivo01NuevoExecuted
        ' while the TextBox has focus.
        If Not bindingsArchivoNuevoAñadidos Then
            Dim cb As New CommandBinding(ApplicationCommands.[New], AddressOf MenuArchivo01NuevoExecuted, AddressOf MenuArchivo01NuevoCanExecute)
            Dim KeyG As New KeyGesture(Key.U, ModifierKeys.Control, "Ctrl+U")
            Dim kb As New KeyBinding(ApplicationCommands.[New], KeyG)
            Me.InputBindings.Add(kb)
            Me.CommandBindings.Add(cb)
            bindingsArchivoNuevoAñadidos = True
        End If

        MenuArchivo01Nuevo.Name = "MenuArchivoNuevo"
        MenuArchivo01Nuevo.Header = "_Nuevo"
        MenuArchivo01Nuevo.ToolTip = "Borrar el contenido del TextBox. No se borra ningún fichero"
        ' InputGestureText only sets the label shown beside the item; the Ctrl+U binding above is
        ' what makes the key work. The gesture labels on the other items in this class bind no
        ' key.
        MenuArchivo01Nuevo.InputGestureText = "Ctrl+U"
        MenuArchivo01Nuevo.Visibility = System.Windows.Visibility.Visible
        MenuArchivo01Nuevo.Icon = IconosMenuArchivo.IconoArchivoNuevo()
        ' Giving the item the command makes its enabled state follow MenuArchivo01NuevoCanExecute.
        MenuArchivo01Nuevo.Command = ApplicationCommands.[New]

        MenuArchivo.Items.Add(MenuArchivo01Nuevo)


        MenuArchivo02Open.Name = "MenuArchivoNuevo"
        MenuArchivo02Open.Header = "Open"
        MenuArchivo02Open.ToolTip = "Leer un documento del disco, y cargarlo en el TextBox"
        MenuArchivo02Open.InputGestureText = "Ctrl+A"
        MenuArchivo02Open.Visibility = System.Windows.Visibility.Visible
        MenuArchivo02Open.Icon = IconosMenuArchivo.IconoArchivoOpen()
        MenuArchivo.Items.Add(MenuArchivo02Open)

        MenuArchivo03Insertar.Name = "MenuArchivoInsertar"
        MenuArchivo03Insertar.Header = "Insertar un texto"
        MenuArchivo03Insertar.ToolTip = "Insertar un documento de texto (leyéndolo del disco) en la posición del cursor."
        MenuArchivo03Insertar.Visibility = System.Windows.Visibility.Visible
        MenuArchivo03Insertar.Icon = IconosMenuArchivo.IconoArchivoInsertarTexto()
        MenuArchivo.Items.Add(MenuArchivo03Insertar)

        Separador = New Separator
        MenuArchivo.Items.Add(Separador)


        MenuArchivo04Save.Name = "MenuArchivoSave"
        MenuArchivo04Save.Header = "Save"
        MenuArchivo04Save.ToolTip = "Guardar un documento del disco"
        MenuArchivo04Save.InputGestureText = "Ctrl+G"
        MenuArchivo04Save.Visibility = System.Windows.Visibility.Visible
        MenuArchivo04Save.Icon = IconosMenuArchivo.IconoArchivoSave()
        MenuArchivo.Items.Add(MenuArchivo04Save)


        MenuArchivo05SaveAs.Name = "MenuArchivoSaveAs"
        MenuArchivo05SaveAs.Header = "Save As"
        MenuArchivo05SaveAs.ToolTip = "Guardar un documento del disco"
        MenuArchivo05SaveAs.InputGestureText = "Ctrl+Shift+S"
        MenuArchivo05SaveAs.Visibility = System.Windows.Visibility.Visible
        MenuArchivo05SaveAs.Icon = IconosMenuArchivo.IconoArchivoSaveAs()
        MenuArchivo.Items.Add(MenuArchivo05SaveAs)

        Separador = New Separator
        MenuArchivo.Items.Add(Separador)


        MenuArchivo06OpenSoap.Name = "MenuArchivoOpenSoap"
        MenuArchivo06OpenSoap.Header = "Open Soap"
        MenuArchivo06OpenSoap.ToolTip = "Leer un documento del disco en formato Soap"
        MenuArchivo06OpenSoap.Visibility = System.Windows.Visibility.Visible
        ' A disabled item raises no Click, so the beep handlers below run only if IsEnabled is
        ' later set to True.
        MenuArchivo06OpenSoap.IsEnabled = False
        MenuArchivo06OpenSoap.Icon = IconosMenuArchivo.IconoArchivoOpenSoap()
        MenuArchivo.Items.Add(MenuArchivo06OpenSoap)

        MenuArchivo07SaveSoap.Name = "MenuArchivoSaveSoap"
        MenuArchivo07SaveSoap.Header = "Save Soap"
        MenuArchivo07SaveSoap.ToolTip = "Guardar un documento del disco en formato Soap"
        MenuArchivo07SaveSoap.Visibility = System.Windows.Visibility.Visible
        MenuArchivo07SaveSoap.IsEnabled = False
        MenuArchivo07SaveSoap.Icon = IconosMenuArchivo.IconoArchivoSaveSoap()
        MenuArchivo.Items.Add(MenuArchivo07SaveSoap)

        Separador = New Separator
        MenuArchivo.Items.Add(Separador)

        MenuArchivo08Imprimir.Name = "MenuArchivoImprimir"
        MenuArchivo08Imprimir.Header = "Imprimir"
        MenuArchivo08Imprimir.ToolTip = "Imprimir este documento  usando un cuadro de dialogo de impresión"
        MenuArchivo08Imprimir.InputGestureText = "Ctrl+P"
        MenuArchivo08Imprimir.Visibility = System.Windows.Visibility.Visible
        MenuArchivo08Imprimir.Icon = IconosMenuArchivo.IconoArchivoImprimir
        MenuArchivo.Items.Add(MenuArchivo08Imprimir)

        MenuArchivo09SendEmail.Name = "MenuArchivoSendEmail"
        MenuArchivo09SendEmail.Header = "Send mail"
        MenuArchivo09SendEmail.ToolTip = "Enviar este documento en un mensaje de correo electrónico"
        MenuArchivo09SendEmail.Visibility = System.Windows.Visibility.Visible
        MenuArchivo09SendEmail.Icon = IconosMenuArchivo.IconoArchivoSendMail
        MenuArchivo.Items.Add(MenuArchivo09SendEmail)
    End Sub

    ''' <summary>
    ''' The click handlers mark the event handled so that it stops bubbling up to the parent menu
    ''' items and the window.
    ''' </summary>
    Private Sub MenuArchivo01Nuevo_Click(sender As Object, e As RoutedEventArgs) Handles MenuArchivo01Nuevo.Click
        Me.ZMenuArchivo01NuevoExecute()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Runs when ApplicationCommands.New reaches this control's command binding, for example
    ''' through Ctrl+U. It calls the same method as the menu click.
    ''' </summary>
    Private Sub MenuArchivo01NuevoExecuted(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Me.ZMenuArchivo01NuevoExecute()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Reports the command as available through EjecutarSiempreCanExecute and marks the query
    ''' handled, so no outer binding answers it.
    ''' </summary>
    Private Sub MenuArchivo01NuevoCanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = EjecutarSiempreCanExecute()
        e.Handled = True
    End Sub

    Private Sub MenuArchivo02Open_Click(sender As Object, e As RoutedEventArgs) Handles MenuArchivo02Open.Click
        Me.ZMenuArchivo02OpenExecute()
        e.Handled = True
    End Sub

    Private Sub MenuArchivo03Insertar_Click(sender As Object, e As RoutedEventArgs) Handles MenuArchivo03Insertar.Click
        Me.ZMenuArchivo03InsertarExecute()
        e.Handled = True
    End Sub

    Private Sub MenuArchivo04Save_Click(sender As Object, e As RoutedEventArgs) Handles MenuArchivo04Save.Click
        Me.ZMenuArchivo04SaveExecute()
        e.Handled = True
    End Sub

    Private Sub MenuArchivo05SaveAs_Click(sender As Object, e As RoutedEventArgs) Handles MenuArchivo05SaveAs.Click
        Me.ZMenuArchivo05SaveAsExecute()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Plays the system beep through the Visual Basic audio helper and does nothing else.
    ''' </summary>
    Private Sub MenuArchivo06OpenSoap_Click(sender As Object, e As RoutedEventArgs) Handles MenuArchivo06OpenSoap.Click
        Dim wavPlayer As New Microsoft.VisualBasic.Devices.Audio
        wavPlayer.PlaySystemSound(System.Media.SystemSounds.Beep)
        e.Handled = True
    End Sub

    Private Sub MenuArchivo07SaveSoap_Click(sender As Object, e As RoutedEventArgs) Handles MenuArchivo07SaveSoap.Click
        Dim wavPlayer As New Microsoft.VisualBasic.Devices.Audio
        wavPlayer.PlaySystemSound(System.Media.SystemSounds.Beep)
        e.Handled = True
    End Sub

    Private Sub MenuArchivo08Imprimir_Click(sender As Object, e As RoutedEventArgs) Handles MenuArchivo08Imprimir.Click
        Me.ZMenuArchivo08ImprimirExecute()
        e.Handled = True
    End Sub

    Private Sub MenuArchivo09SendEmail_Click(sender As Object, e As RoutedEventArgs) Handles MenuArchivo09SendEmail.Click
        Me.ZMenuArchivo09SendEmailExecute()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Passes the file reference straight through to ObjMenuArchivo; the getter answers Nothing
    ''' when that object is missing.
    ''' </summary>
    Public Property ZMenuArchivo00NombreFicheroFileInfo() As System.IO.FileInfo
        Get
            If ObjMenuArchivo Is Nothing Then
                Return Nothing
            Else
                Return ObjMenuArchivo.NombreFicheroFileInfo
            End If
        End Get
        Set(value As System.IO.FileInfo)
            ObjMenuArchivo.NombreFicheroFileInfo = value
        End Set
    End Property

    ''' <summary>
    ''' False when ObjMenuArchivo is missing, otherwise its PendienteDeGrabar flag.
    ''' </summary>
    Public ReadOnly Property ZMenuArchivo00HayTextoPendienteDeGrabar() As Boolean
        Get
            If ObjMenuArchivo Is Nothing Then
                Return False
            Else
                Return ObjMenuArchivo.PendienteDeGrabar
            End If
        End Get
    End Property

    ''' <summary>
    ''' These public Execute methods let outside code run each file action without the menu. Each
    ''' one forwards to the ObjMenuArchivo method with the matching name.
    ''' </summary>
    Public Sub ZMenuArchivo01NuevoExecute()
        ObjMenuArchivo.FileNew()
    End Sub

    Public Sub ZMenuArchivo02OpenExecute()
        ObjMenuArchivo.FileOpen()
    End Sub

    Public Sub ZMenuArchivo03InsertarExecute()
        Me.ObjMenuArchivo.FileInsertarFichero()
    End Sub

    Public Sub ZMenuArchivo04SaveExecute()
        Me.ObjMenuArchivo.FileSave()
    End Sub

    Public Sub ZMenuArchivo05SaveAsExecute()
        ObjMenuArchivo.FileSaveAs()
    End Sub

    Public Sub ZMenuArchivo08ImprimirExecute()
        ObjMenuArchivo.FilePrint()
    End Sub

    Public Sub ZMenuArchivo09SendEmailExecute()
        ObjMenuArchivo.FileSendEmail()
    End Sub
#End Region

#Region "Menu 02 EDICION"

    ''' <summary>
    ''' Follows the same rebuild pattern as the Archivo menu. The undo, redo, cut, copy and paste
    ''' entries call the TextBox's own methods, while the search and replace entries work through
    ''' the ObjVentanaBuscar dialog.
    ''' </summary>
    Private Sub InicializaMenuEdicion()

        MenuEdicion = New MenuItem
        MenuEdicion01Deshacer = New MenuItem
        MenuEdicion02Rehacer = New MenuItem
        MenuEdicion03Cortar = New MenuItem
        MenuEdicion04Copiar = New MenuItem
        MenuEdicion05CopiarTodo = New MenuItem
        MenuEdicion06Pegar = New MenuItem
        MenuEdicion07Eliminar = New MenuItem
        MenuEdicion08BuscarEnBing = New MenuItem
        MenuEdicion09Buscar = New MenuItem
        MenuEdicion10BuscarSiguiente = New MenuItem
        MenuEdicion11BuscarAnterior = New MenuItem
        MenuEdicion12Reemplazar = New MenuItem
        MenuEdicion13ReemplazarTodo = New MenuItem
        MenuEdicion14SeleccionarTodo = New MenuItem
        MenuEdicion15QuitarLaSeleccion = New MenuItem

        MenuEdicion.Header = "Edición"
        MenuEdicion.Name = "MenuEdicion"
        MenuEdicion.Icon = ""

        MenuEdicion01Deshacer.Name = "MenuEdicionDeshacer"
        MenuEdicion01Deshacer.Header = "Deshacer"
        MenuEdicion01Deshacer.ToolTip = "Deshace la ultima operación realizada"
        MenuEdicion01Deshacer.InputGestureText = "Ctrl+Z"
        MenuEdicion01Deshacer.Visibility = System.Windows.Visibility.Visible
        MenuEdicion01Deshacer.Icon = IconosMenuEdicion.IconoEdicionDeshacer
        MenuEdicion.Items.Add(MenuEdicion01Deshacer)

        MenuEdicion02Rehacer.Name = "MenuEdicionRehacer"
        MenuEdicion02Rehacer.Header = "Rehacer"
        MenuEdicion02Rehacer.ToolTip = "Rehace la ultima operación (deshecha)"
        MenuEdicion02Rehacer.InputGestureText = "Ctrl+Y"
        MenuEdicion02Rehacer.Visibility = System.Windows.Visibility.Visible
        MenuEdicion02Rehacer.Icon = IconosMenuEdicion.IconoEdicionRehacer
        MenuEdicion.Items.Add(MenuEdicion02Rehacer)

        Separador = New Separator
        MenuEdicion.Items.Add(Separador)

        MenuEdicion03Cortar.Name = "MenuEdicionCortar"
        MenuEdicion03Cortar.Header = "Cortar"
        MenuEdicion03Cortar.ToolTip = "Corta un texto seleccionado (lo quita del texto) y lo copia en el portapapeles"
        MenuEdicion03Cortar.InputGestureText = "Ctrl+X"
        MenuEdicion03Cortar.Visibility = System.Windows.Visibility.Visible
        MenuEdicion03Cortar.Icon = IconosMenuEdicion.IconoEdicionCortar
        MenuEdicion.Items.Add(MenuEdicion03Cortar)

        MenuEdicion04Copiar.Name = "MenuEdicionCopiar"
        MenuEdicion04Copiar.Header = "Copiar"
        MenuEdicion04Copiar.ToolTip = "Copia un texto seleccionado en el portapapeles [Ctrl + Ins]"
        MenuEdicion04Copiar.InputGestureText = "Ctrl+C"
        MenuEdicion04Copiar.Visibility = System.Windows.Visibility.Visible
        MenuEdicion04Copiar.Icon = IconosMenuEdicion.IconoEdicionCopiar
        MenuEdicion.Items.Add(MenuEdicion04Copiar)

        MenuEdicion05CopiarTodo.Name = "MenuEdicionCopiarTodo"
        MenuEdicion05CopiarTodo.Header = "Copiar todo"
        MenuEdicion05CopiarTodo.ToolTip = "Copia todo el texto del TextBox en el portapapeles"
        MenuEdicion05CopiarTodo.InputGestureText = "Ctrl+Shift+C"
        MenuEdicion05CopiarTodo.Visibility = System.Windows.Visibility.Visible
        MenuEdicion05CopiarTodo.Icon = IconosMenuEdicion.IconoEdicionCopiarTodo
        MenuEdicion.Items.Add(MenuEdicion05CopiarTodo)

        MenuEdicion06Pegar.Name = "MenuEdicionPegar"
        MenuEdicion06Pegar.Header = "Pegar"
        MenuEdicion06Pegar.InputGestureText = "Ctrl+V"
        MenuEdicion06Pegar.ToolTip = "Pega (Inserta) un texto que esta en el portapapeles en la posición del cursor [Shift + Ins]"
        MenuEdicion06Pegar.Visibility = System.Windows.Visibility.Visible
        MenuEdicion06Pegar.Icon = IconosMenuEdicion.IconoEdicionPegar
        MenuEdicion.Items.Add(MenuEdicion06Pegar)

        Separador = New Separator
        MenuEdicion.Items.Add(Separador)

        MenuEdicion07Eliminar.Name = "MenuEdicionEliminar"
        MenuEdicion07Eliminar.Header = "Eliminar"
        MenuEdicion07Eliminar.ToolTip = "Borra el texto seleccionado"
        MenuEdicion07Eliminar.InputGestureText = "Supr"
        MenuEdicion07Eliminar.Visibility = System.Windows.Visibility.Visible
        MenuEdicion07Eliminar.Icon = IconosMenuEdicion.IconoEdicionEliminar
        MenuEdicion.Items.Add(MenuEdicion07Eliminar)

        Separador = New Separator
        MenuEdicion.Items.Add(Separador)

        MenuEdicion08BuscarEnBing.Name = "MenuEdicionBuscarEnBing"
        MenuEdicion08BuscarEnBing.Header = "Búsqueda con Bing"
        MenuEdicion08BuscarEnBing.ToolTip = "Busca el texto seleccionado en Bing y abre una ventana para ver el resultado"
        ' Ctrl+F here and the other gesture texts in this menu are labels only. Keys such as
        ' Ctrl+Z, Ctrl+X, Ctrl+C and Ctrl+V work because the TextBox handles them itself.
        MenuEdicion08BuscarEnBing.InputGestureText = "Ctrl+F"
        MenuEdicion08BuscarEnBing.Icon = IconosMenuEdicion.IconoEdicionBuscarEnGoogle
        MenuEdicion08BuscarEnBing.Visibility = System.Windows.Visibility.Visible
        MenuEdicion.Items.Add(MenuEdicion08BuscarEnBing)

        MenuEdicion09Buscar.Name = "MenuEdicionBuscar"
        MenuEdicion09Buscar.Header = "Buscar (en el texto)"
        MenuEdicion09Buscar.ToolTip = "Despliega un cuadro de texto con las opciones de buscar"
        MenuEdicion09Buscar.InputGestureText = "Ctrl+B"
        MenuEdicion09Buscar.Icon = IconosMenuEdicion.IconoEdicionBuscar
        MenuEdicion09Buscar.Visibility = System.Windows.Visibility.Visible
        MenuEdicion.Items.Add(MenuEdicion09Buscar)

        Separador = New Separator
        MenuEdicion.Items.Add(Separador)

        MenuEdicion10BuscarSiguiente.Name = "MenuEdicionBuscarSiguiente"
        MenuEdicion10BuscarSiguiente.Header = "Buscar siguiente"
        MenuEdicion10BuscarSiguiente.ToolTip = "Busca la siguiente ocurrencia del texto"
        MenuEdicion10BuscarSiguiente.InputGestureText = "F3"
        MenuEdicion10BuscarSiguiente.Icon = IconosMenuEdicion.IconoEdicionBuscarSiguiente
        MenuEdicion10BuscarSiguiente.Visibility = System.Windows.Visibility.Visible
        MenuEdicion.Items.Add(MenuEdicion10BuscarSiguiente)

        MenuEdicion11BuscarAnterior.Name = "MenuEdicionBuscarAnterior"
        MenuEdicion11BuscarAnterior.Header = "Buscar anterior"
        MenuEdicion11BuscarAnterior.ToolTip = "Busca la anterior ocurrencia del texto"
        MenuEdicion11BuscarAnterior.InputGestureText = "Shift+F3"
        MenuEdicion11BuscarAnterior.Icon = IconosMenuEdicion.IconoEdicionBuscarAnterior
        MenuEdicion11BuscarAnterior.Visibility = System.Windows.Visibility.Visible
        MenuEdicion.Items.Add(MenuEdicion11BuscarAnterior)

        MenuEdicion12Reemplazar.Name = "MenuEdicionReemplazar"
        MenuEdicion12Reemplazar.Header = "Reemplazar"
        MenuEdicion12Reemplazar.ToolTip = "Reemplaza la palabra vieja por la nueva una única vez."
        MenuEdicion12Reemplazar.InputGestureText = "Ctrl+R"
        MenuEdicion12Reemplazar.Icon = IconosMenuEdicion.IconoEdicionBuscarRemplazar
        MenuEdicion12Reemplazar.Visibility = System.Windows.Visibility.Visible
        MenuEdicion.Items.Add(MenuEdicion12Reemplazar)

        MenuEdicion13ReemplazarTodo.Name = "MenuEdicionReemplazarTodo"
        MenuEdicion13ReemplazarTodo.Header = "Reemplazar todo"
        MenuEdicion13ReemplazarTodo.ToolTip = "Reemplaza la palabra vieja por la nueva en TODO el texto."
        MenuEdicion13ReemplazarTodo.InputGestureText = "Ctrl+Shift+H"
        MenuEdicion13ReemplazarTodo.Icon = IconosMenuEdicion.IconoEdicionBuscarRemplazarTodo
        MenuEdicion13ReemplazarTodo.Visibility = System.Windows.Visibility.Visible
        MenuEdicion.Items.Add(MenuEdicion13ReemplazarTodo)

        Separador = New Separator
        MenuEdicion.Items.Add(Separador)

        MenuEdicion14SeleccionarTodo.Name = "MenuEdicionSeleccionarTodo"
        MenuEdicion14SeleccionarTodo.Header = "Seleccionar todo"
        MenuEdicion14SeleccionarTodo.ToolTip = "Selecciona todo el texto del cuadro de texto. (No borra nada)"
        MenuEdicion14SeleccionarTodo.InputGestureText = "Ctrl+E"
        MenuEdicion14SeleccionarTodo.Icon = IconosMenuEdicion.IconoEdicionSeleccionarTodo
        MenuEdicion14SeleccionarTodo.Visibility = System.Windows.Visibility.Visible
        MenuEdicion.Items.Add(MenuEdicion14SeleccionarTodo)

        MenuEdicion15QuitarLaSeleccion.Name = "MenuEdicionQuitarLaSeleccion"
        MenuEdicion15QuitarLaSeleccion.Header = "No seleccionar nada"
        MenuEdicion15QuitarLaSeleccion.ToolTip = "Quita toda la selección del texto del cuadro de texto. (No borra nada)"
        MenuEdicion15QuitarLaSeleccion.InputGestureText = "Ctrl+Shift+E"
        MenuEdicion15QuitarLaSeleccion.Icon = IconosMenuEdicion.IconoEdicionNoSeleccionarNada
        MenuEdicion15QuitarLaSeleccion.Visibility = System.Windows.Visibility.Visible
        MenuEdicion.Items.Add(MenuEdicion15QuitarLaSeleccion)
    End Sub

    Private Sub MenuEdicion01Deshacer_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion01Deshacer.Click
        Me.ZMenuEdicion01DeshacerExecute()
        e.Handled = True
    End Sub

    Private Sub MenuEdicion02Rehacer_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion02Rehacer.Click
        Me.ZMenuEdicion02RehacerExecute()
        e.Handled = True
    End Sub

    Private Sub MenuEdicion03Cortar_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion03Cortar.Click
        Me.ZMenuEdicion03CortarExecute()
        e.Handled = True
    End Sub

    Private Sub MenuEdicion04Copiar_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion04Copiar.Click
        Me.ZMenuEdicion04CopiarExecute()
        e.Handled = True
    End Sub

    Private Sub MenuEdicion05CopiarTodo_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion05CopiarTodo.Click
        Me.ZMenuEdicion05CopiarTodoExecute()
        e.Handled = True
    End Sub

    Private Sub MenuEdicion06Pegar_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion06Pegar.Click
        Me.ZMenuEdicion06PegarExecute()
        e.Handled = True
    End Sub

    Private Sub MenuEdicion07Eliminar_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion07Eliminar.Click
        Me.ZMenuEdicion07EliminarExecute()
        e.Handled = True
    End Sub

    Private Sub MenuEdicion08BuscarEnBing_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion08BuscarEnBing.Click
        Me.ZMenuEdicion08BuscarEnBingExecute()
        e.Handled = True
    End Sub

    Private Sub MenuEdicion14SeleccionarTodo_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion14SeleccionarTodo.Click
        Me.ZMenuEdicion14SeleccionarTodoExecute()
        e.Handled = True
    End Sub

    Private Sub MenuEdicion15QuitarLaSeleccion_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion15QuitarLaSeleccion.Click
        Me.ZMenuEdicion15QuitarLaSeleccionExecute()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The dialog's own buttons reach these handlers. Its search button always enters the forward
    ''' method, which hands over to the backward one when the dialog's direction is Arriba.
    ''' </summary>
    Private Sub ObjVentanaBuscar_ZButtonBuscarSiguientePulsado(sender As Object, e As EventArgs) Handles ObjVentanaBuscar.ZButtonBuscarSiguientePulsado
        ZMenuEdicion10BuscarSiguienteExecute()
    End Sub

    Private Sub ObjVentanaBuscar_ZButtonReemplazarPulsado(sender As Object, e As EventArgs) Handles ObjVentanaBuscar.ZButtonReemplazarPulsado
        ZMenuEdicion12ReemplazarUnoExecute()
    End Sub

    Private Sub ObjVentanaBuscar_ZButtonReemplazarTodoPulsado(sender As Object, e As EventArgs) Handles ObjVentanaBuscar.ZButtonReemplazarTodoPulsado
        ZMenuEdicion13ReemplazarTodoExecute()
    End Sub

    ''' <summary>
    ''' Closing the window also fires Closed, and that handler sets the field to Nothing as well.
    ''' Either way, the next Buscar call creates a fresh dialog.
    ''' </summary>
    Private Sub ObjVentanaBuscar_ZButtonCancelarPulsado(sender As Object, e As EventArgs) Handles ObjVentanaBuscar.ZButtonCancelarPulsado
        ObjVentanaBuscar.Close()
        ObjVentanaBuscar = Nothing
    End Sub

    ''' <summary>
    ''' Runs however the dialog is closed, including through the window's own close button, so a
    ''' closed dialog is never reused. Setting the WithEvents field to Nothing also detaches these
    ''' handlers from it.
    ''' </summary>
    Private Sub ObjVentanaBuscar_Closed(sender As Object, e As EventArgs) Handles ObjVentanaBuscar.Closed
        ObjVentanaBuscar = Nothing
    End Sub

    Private Sub MenuEdicion09Buscar_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion09Buscar.Click
        Me.ZMenuEdicion09BuscarExecute()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Search state shared by the forward and backward searches and by later openings of the
    ''' dialog. This field holds the last searched word, which is seeded into a new dialog.
    ''' </summary>
    Dim campoPalabraQueSeBusca As String
    ''' <summary>
    ''' Start of the last match, or -1 when there is none. The forward search starts one character
    ''' after it and the backward search one character before it, so the two directions continue
    ''' from the same point.
    ''' </summary>
    Dim campoPosicionInicioPalabra As Integer = -1
    ''' <summary>
    ''' Tri-state case option taken from the dialog: True, False or Nothing. The search methods map
    ''' each of these states to a different StringComparison.
    ''' </summary>
    Dim campoCoincidirMayusculasYMinusculas As System.Nullable(Of Boolean)
    Dim campoComparacionTipo As StringComparison
    Dim campoDireccionDeBusqueda As WindowMenuEdicionBuscarDialog.DireccionDeBusquedaEnum


    ''' <summary>
    ''' Creates the find dialog only when none exists. A dialog that is already open is just shown
    ''' again with its current text, so repeated calls never stack several windows.
    ''' </summary>
    Public Sub ZMenuEdicion09BuscarExecute()
        If ObjVentanaBuscar Is Nothing Then
            ObjVentanaBuscar = New WindowMenuEdicionBuscarDialog
            ' A new dialog is seeded with the last searched word when there is one, otherwise with
            ' the current selection, which then becomes the remembered word. Example: with nothing
            ' searched yet and 'casa' selected, the dialog opens with 'casa' and
            ' campoPalabraQueSeBusca becomes 'casa'.
            If String.IsNullOrWhiteSpace(campoPalabraQueSeBusca) Then
                ObjVentanaBuscar.ZTextoABuscar = Me.SelectedText
                campoPalabraQueSeBusca = ObjVentanaBuscar.ZTextoABuscar
            Else
                ObjVentanaBuscar.TextBoxBuscar.Text = campoPalabraQueSeBusca
            End If


        End If
        ' A Manual startup location makes the window open at its own Left and Top values rather
        ' than at a position that WPF computes.
        If Me.Parent IsNot Nothing Then
            ObjVentanaBuscar.WindowStartupLocation = WindowStartupLocation.Manual
        End If
        ' Show is non-modal, so the user can keep typing in the TextBox while the dialog stays
        ' open and fires its button events.
        ObjVentanaBuscar.Show()


    End Sub

    ''' <summary>
    ''' When the dialog is missing or its search text is empty, the handler leaves without marking
    ''' the event handled, so the click keeps bubbling.
    ''' </summary>
    Private Sub MenuEdicion10BuscarSiguiente_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion10BuscarSiguiente.Click
        If Not ZMenuEdicion13AuxiliarSeEjecutaBuscarSiguiente() Then Exit Sub

        Me.ZMenuEdicion10BuscarSiguienteExecute()
        e.Handled = True
    End Sub

    Private Sub MenuEdicion11BuscarAnterior_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion11BuscarAnterior.Click
        If Not ZMenuEdicion13AuxiliarSeEjecutaBuscarSiguiente() Then Exit Sub
        Me.ZMenuEdicion11BuscarAnteriorExecute()
        e.Handled = True
    End Sub

    Private Sub MenuEdicion12Reemplazar_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion12Reemplazar.Click
        Me.ZMenuEdicion12ReemplazarUnoExecute()
        e.Handled = True
    End Sub

    Private Sub MenuEdicion13ReemplazarTodo_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion13ReemplazarTodo.Click
        Me.ZMenuEdicion13ReemplazarTodoExecute()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Forward search. It reads the word, the case option and the direction fresh from the dialog
    ''' on every call, so changes made there apply to the next match without reopening the dialog.
    ''' The word is trimmed, so leading and trailing spaces typed in the dialog are not searched
    ''' for.
    ''' </summary>
    Public Sub ZMenuEdicion10BuscarSiguienteExecute()
        If ObjVentanaBuscar Is Nothing Then Return
        Me.Focus()
        campoPalabraQueSeBusca = ObjVentanaBuscar.ZTextoABuscar.Trim()
        campoCoincidirMayusculasYMinusculas = ObjVentanaBuscar.ZCoincidirMayusculasYMinusculas

        ' In VB, comparing a Nullable(Of Boolean) that holds Nothing with = yields Nothing, which
        ' If treats as false. An undecided option therefore falls through both tests to
        ' InvariantCulture.
        If campoCoincidirMayusculasYMinusculas = True Then
            campoComparacionTipo = StringComparison.CurrentCulture
        ElseIf campoCoincidirMayusculasYMinusculas = False Then
            campoComparacionTipo = StringComparison.CurrentCultureIgnoreCase
        Else
            campoComparacionTipo = StringComparison.InvariantCulture

        End If
        campoDireccionDeBusqueda = ObjVentanaBuscar.ZDireccionDeBusqueda

        ' With direction Arriba the backward method takes over. That method reads the same
        ' direction again, so it runs its own search instead of coming back here.
        If campoDireccionDeBusqueda = WindowMenuEdicionBuscarDialog.DireccionDeBusquedaEnum.Arriba Then
            ZMenuEdicion11BuscarAnteriorExecute()
            Exit Sub
        End If

        ' Wraps around at the end: once the next start would reach or pass the last character, the
        ' search restarts from the beginning. Example: with a text length of 7 and the last match
        ' at 6, 6 + 1 >= 7, so the position resets to -1 and the search restarts at index 0.
        If campoPosicionInicioPalabra + 1 >= Text.Length Then
            campoPosicionInicioPalabra = -1
        End If

        ' Example: searching 'abc abc' for 'abc' from -1 finds 0. The next call starts at 1 and
        ' finds 4, and the one after that starts at 5 and returns -1.
        campoPosicionInicioPalabra = Text.IndexOf(campoPalabraQueSeBusca, campoPosicionInicioPalabra + 1, campoComparacionTipo)

        ' A miss shows a message and resets the position to -1, so the following forward search
        ' starts again at index 0. The selection is left as it was.
        If campoPosicionInicioPalabra = -1 Then
            Dim textoError As String = "Buscar"
            Dim subText As String = String.Format("No se encontró [{0}] ", campoPalabraQueSeBusca)
            Dim d = MessageBox.Show(subText,
                  textoError,
                  MessageBoxButton.OK,
                  MessageBoxImage.Information,
                  MessageBoxResult.OK,
                  MessageBoxOptions.None)
            campoPosicionInicioPalabra = -1

        Else
            ' Selecting the match both shows it and prepares ZMenuEdicion12ReemplazarUnoExecute,
            ' which replaces whatever is selected.
            SelectionStart = campoPosicionInicioPalabra
            SelectionLength = campoPalabraQueSeBusca.Length
        End If
    End Sub

    ''' <summary>
    ''' Backward search, the mirror of the forward method. It reads the same dialog values and
    ''' shares campoPosicionInicioPalabra, so after a forward match at 4 a backward call starts its
    ''' search at index 3.
    ''' </summary>
    Public Sub ZMenuEdicion11BuscarAnteriorExecute()
        If ObjVentanaBuscar Is Nothing Then Return

        Me.Focus()
        campoPalabraQueSeBusca = ObjVentanaBuscar.ZTextoABuscar.Trim()
        campoCoincidirMayusculasYMinusculas = ObjVentanaBuscar.ZCoincidirMayusculasYMinusculas

        If campoCoincidirMayusculasYMinusculas = True Then
            campoComparacionTipo = StringComparison.CurrentCulture
        ElseIf campoCoincidirMayusculasYMinusculas = False Then
            campoComparacionTipo = StringComparison.CurrentCultureIgnoreCase
        Else
            campoComparacionTipo = StringComparison.InvariantCulture
        End If
        campoDireccionDeBusqueda = ObjVentanaBuscar.ZDireccionDeBusqueda

        ' With direction Abajo the forward method runs instead. That method also reads Abajo, so
        ' control does not come back here.
        If campoDireccionDeBusqueda = WindowMenuEdicionBuscarDialog.DireccionDeBusquedaEnum.Abajo Then
            ZMenuEdicion10BuscarSiguienteExecute()
            Exit Sub
        End If

        ' LastIndexOf searches backwards from the character before the previous match. When there
        ' is no previous match inside the text, the search starts from the last character.
        ' Example: with the last match at 5, the search starts at index 4 and moves towards the start.
        If campoPosicionInicioPalabra <= 0 OrElse campoPosicionInicioPalabra > Text.Length Then campoPosicionInicioPalabra = Text.Length
        campoPosicionInicioPalabra = Text.LastIndexOf(campoPalabraQueSeBusca, campoPosicionInicioPalabra - 1, campoComparacionTipo)

        If campoPosicionInicioPalabra = -1 Then
            Dim textoError As String = "Buscar"
            Dim subText As String = String.Format("No se encontró [{0}] ", campoPalabraQueSeBusca)
            Dim d = MessageBox.Show(subText,
                  textoError,
                  MessageBoxButton.OK,
                  MessageBoxImage.Information,
                  MessageBoxResult.OK,
                  MessageBoxOptions.None)
            ' When nothing is found, the next backward search resumes from the end of the text.
            ' The current selection is left as it was.
            campoPosicionInicioPalabra = Text.Length
        Else
            SelectionStart = campoPosicionInicioPalabra
            SelectionLength = campoPalabraQueSeBusca.Length
        End If
        Me.Focus()

    End Sub

    ''' <summary>
    ''' Replaces the current selection with the dialog's replacement text without searching, so it
    ''' depends on a previous find having selected a match. With nothing selected, setting
    ''' SelectedText inserts the text at the caret.
    ''' </summary>
    Public Sub ZMenuEdicion12ReemplazarUnoExecute()
        If ObjVentanaBuscar Is Nothing Then Return
        If Not ZMenuEdicion13AuxiliarSeEjecutaReemplazar() Then Exit Sub

        SelectedText = ObjVentanaBuscar.ZTextoAReemplazar

        Me.Focus()
    End Sub

    ''' <summary>
    ''' Replaces every occurrence in a single assignment to Text. It uses the dialog's raw text
    ''' boxes, so unlike the search methods it does not trim the find text.
    ''' </summary>
    Public Sub ZMenuEdicion13ReemplazarTodoExecute()

        If ObjVentanaBuscar Is Nothing Then Return

        If Not ZMenuEdicion13AuxiliarSeEjecutaReemplazar() Then Exit Sub

        If ObjVentanaBuscar.ZCoincidirMayusculasYMinusculas = False Then
            ' When the case option is False, Strings.Replace runs from position 1 with count -1
            ' (all occurrences) and CompareMethod.Text, which ignores case. Example: 'Casa casa'
            ' with 'casa' replaced by 'piso' gives 'piso piso'. The If operator turns a Nothing
            ' result into an empty string, so Text is never assigned Nothing.
            Text = If(Microsoft.VisualBasic.Strings.Replace(Text, ObjVentanaBuscar.TextBoxBuscar.Text, ObjVentanaBuscar.TextBoxReemplazar.Text, 1, -1, Microsoft.VisualBasic.CompareMethod.Text), String.Empty)
        Else
            ' Otherwise String.Replace compares ordinally and keeps case, so the same example
            ' gives 'Casa piso'.
            Text = Text.Replace(ObjVentanaBuscar.TextBoxBuscar.Text, ObjVentanaBuscar.TextBoxReemplazar.Text)
        End If
        ' The old selection offsets no longer fit the rewritten text, so the selection is
        ' collapsed.
        SelectionLength = 0
    End Sub

    ''' <summary>
    ''' True only when the dialog exists and its search text is neither Nothing nor empty. A search
    ''' text made only of spaces passes this check and is trimmed by the search methods afterwards.
    ''' </summary>
    Friend Function ZMenuEdicion13AuxiliarSeEjecutaBuscarSiguiente() As Boolean
        Dim valorBooleano As Boolean = True

        If ObjVentanaBuscar Is Nothing Then
            valorBooleano = False
        ElseIf ObjVentanaBuscar.ZTextoABuscar Is Nothing Then
            valorBooleano = False
        ElseIf ObjVentanaBuscar.ZTextoABuscar.Length = 0 Then
            valorBooleano = False
        End If
        Return valorBooleano
    End Function

    ''' <summary>
    ''' Adds a check that the replacement text is present. A replacement with an empty string, which
    ''' would delete the matches, is therefore refused by both replace actions.
    ''' </summary>
    Friend Function ZMenuEdicion13AuxiliarSeEjecutaReemplazar() As Boolean
        Dim valorBooleano As Boolean = ZMenuEdicion13AuxiliarSeEjecutaBuscarSiguiente()

        If valorBooleano Then
            If ObjVentanaBuscar.ZTextoAReemplazar Is Nothing Then
                valorBooleano = False
            ElseIf ObjVentanaBuscar.ZTextoAReemplazar.Length = 0 Then
                valorBooleano = False
            End If
        End If


        Return valorBooleano
    End Function

    ''' <summary>
    ''' CanUndo and CanRedo are checked first, so a call with nothing to undo or redo does nothing.
    ''' </summary>
    Public Sub ZMenuEdicion01DeshacerExecute()
        If Me.CanUndo Then Me.Undo()
    End Sub

    Public Sub ZMenuEdicion02RehacerExecute()
        If Me.CanRedo Then Me.Redo()
    End Sub

    Public Sub ZMenuEdicion03CortarExecute()
        Me.Cut()
    End Sub

    Public Sub ZMenuEdicion04CopiarExecute()
        Me.Copy()
    End Sub

    ''' <summary>
    ''' Selecting everything before Copy is what makes it copy the whole text, and the whole text
    ''' stays selected afterwards.
    ''' </summary>
    Public Sub ZMenuEdicion05CopiarTodoExecute()
        Me.SelectAll()
        Me.Copy()
    End Sub

    Public Sub ZMenuEdicion06PegarExecute()
        Me.Paste()
    End Sub

    ''' <summary>
    ''' Replacing the selection with an empty string deletes it; with no selection the text is
    ''' unchanged.
    ''' </summary>
    Public Sub ZMenuEdicion07EliminarExecute()
        SelectedText = String.Empty
    End Sub

    ''' <summary>
    ''' Starts a process with a Bing search address built from the trimmed, escaped selection. Any
    ''' exception is shown in a message box instead of propagating to the caller.
    ''' </summary>
    Public Sub ZMenuEdicion08BuscarEnBingExecute()

        Try
            Dim textoBuscado As String = SelectedText
            textoBuscado = textoBuscado.Trim()
            textoBuscado = Uri.EscapeDataString(textoBuscado)
            ' EscapeDataString writes a space as %20, and swapping that for + gives the usual
            ' query-string form. Example: ' hola mundo ' becomes 'hola mundo', then
            ' 'hola%20mundo', then 'hola+mundo'.
            textoBuscado = textoBuscado.Replace("%20", "+")
            Dim urlstring As String = String.Format("https://www.bing.com/search?q={0}&form=NPCTXT", textoBuscado)
            Process.Start(urlstring, Nothing)
        Catch ex As Exception
            Dim textoError As String = "Error"
            Dim subText As String
            Using sw As New StringWriter
                sw.WriteLine("ERROR EN: >{0}>{1}>{2}",
                             System.Reflection.MethodBase.GetCurrentMethod.Module.Name,
                             System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name,
                             System.Reflection.MethodBase.GetCurrentMethod.Name)
                sw.WriteLine(" Fecha (UTC) : {0}",
                             Now.ToUniversalTime)
                sw.WriteLine("DESCRIPCION  : ")
                sw.WriteLine("El proceso de búsqueda en BING ha fallado.")
                sw.WriteLine("Error no previsto.")
                sw.WriteLine("Mensaje de error del sistema:")
                sw.WriteLine("[{0}]",
                             ex.Message)
                sw.WriteLine("/Eof")
                sw.Flush()
                subText = sw.ToString()
            End Using
            Dim d = MessageBox.Show(subText,
                  textoError,
                  MessageBoxButton.OK,
                  MessageBoxImage.Error,
                  MessageBoxResult.OK,
                  MessageBoxOptions.None)
        End Try

    End Sub

    Public Sub ZMenuEdicion14SeleccionarTodoExecute()
        Me.SelectAll()
    End Sub

    Public Sub ZMenuEdicion15QuitarLaSeleccionExecute()
        ' Setting the length to zero keeps the caret at the selection start and only removes the
        ' highlight.
        SelectionLength = 0
    End Sub

#End Region

#Region "Menu 03 HERRAMIENTAS"

    ''' <summary>
    ''' Follows the same rebuild pattern. Each tool item forwards to a shared method of
    ''' WpfMenuMisHerramientas, and only the word count receives the control's text.
    ''' </summary>
    Private Sub InicializaMenuHerramientas()
        MenuHerramientas = New MenuItem
        MenuHerramientas01ContarPalabras = New MenuItem
        MenuHerramientas02Calculadora = New MenuItem
        MenuHerramientas03Notepad = New MenuItem
        MenuHerramientas04Navegador = New MenuItem

        MenuHerramientas.Header = "Herramientas"
        MenuHerramientas.Name = "MenuHerramientas"
        MenuHerramientas.Icon = ""

        MenuHerramientas01ContarPalabras.Name = "MenuHerramientasContarPalabras"
        MenuHerramientas01ContarPalabras.Header = "Contar palabras"
        MenuHerramientas01ContarPalabras.ToolTip = "Lanza una ventana donde se muestran las estadísticas del texto del control"
        MenuHerramientas01ContarPalabras.Visibility = System.Windows.Visibility.Visible
        MenuHerramientas.Items.Add(MenuHerramientas01ContarPalabras)

        Separador = New Separator
        MenuHerramientas.Items.Add(Separador)

        MenuHerramientas02Calculadora.Name = "MenuHerramientasCalculadora"
        MenuHerramientas02Calculadora.Header = "Calculadora"
        MenuHerramientas02Calculadora.ToolTip = "Muestra la calculadora de Windows"
        MenuHerramientas02Calculadora.Icon = IconosMenuHerramientas.IconoHerramientasCalculadora
        MenuHerramientas02Calculadora.Visibility = System.Windows.Visibility.Visible
        MenuHerramientas.Items.Add(MenuHerramientas02Calculadora)

        MenuHerramientas03Notepad.Name = "MenuHerramientasNotepad"
        MenuHerramientas03Notepad.Header = "Block de notas"
        MenuHerramientas03Notepad.ToolTip = "Muestra el block de notas de Windows"
        MenuHerramientas03Notepad.Icon = IconosMenuHerramientas.IconoHerramientasNotePad
        MenuHerramientas03Notepad.Visibility = System.Windows.Visibility.Visible
        MenuHerramientas.Items.Add(MenuHerramientas03Notepad)

        MenuHerramientas04Navegador.Name = "MenuHerramientasNavegador"
        MenuHerramientas04Navegador.Header = "Navegador"
        MenuHerramientas04Navegador.ToolTip = "Abre una ventana vacía del navegador por defecto del sistema"
        MenuHerramientas04Navegador.Icon = IconosMenuHerramientas.IconoHerramientasNavegador
        MenuHerramientas04Navegador.Visibility = System.Windows.Visibility.Visible
        MenuHerramientas.Items.Add(MenuHerramientas04Navegador)

    End Sub

    Private Sub MenuHerramientas01ContarPalabras_Click(sender As Object, e As RoutedEventArgs) Handles MenuHerramientas01ContarPalabras.Click
        Me.ZMenuHerramientas01ContarPalabrasExecute()
        e.Handled = True
    End Sub

    Private Sub MenuHerramientas02Calculadora_Click(sender As Object, e As RoutedEventArgs) Handles MenuHerramientas02Calculadora.Click
        Me.ZMenuHerramientas02CalculadoraExecute()
        e.Handled = True
    End Sub

    Private Sub MenuHerramientas03Notepad_Click(sender As Object, e As RoutedEventArgs) Handles MenuHerramientas03Notepad.Click
        Me.ZMenuHerramientas03NotepadExecute()
        e.Handled = True
    End Sub

    Private Sub MenuHerramientas04Navegador_Click(sender As Object, e As RoutedEventArgs) Handles MenuHerramientas04Navegador.Click
        Me.ZMenuHerramientas04NavegadorExecute()
        e.Handled = True
    End Sub

    Public Sub ZMenuHerramientas01ContarPalabrasExecute()
        WpfMenuMisHerramientas.AccionMenuHerramientasContarPalabras(Text)
    End Sub

    Public Sub ZMenuHerramientas02CalculadoraExecute()
        WpfMenuMisHerramientas.AccionMenuHerramientasCalculadora()
    End Sub

    Public Sub ZMenuHerramientas03NotepadExecute()
        WpfMenuMisHerramientas.AccionMenuHerramientasBlokDeNotas()
    End Sub

    Public Sub ZMenuHerramientas04NavegadorExecute()
        WpfMenuMisHerramientas.AccionMenuHerramientasNavegador()
    End Sub

#End Region


#Region "Control de Escritura de LINEAS"

    ''' <summary>
    ''' Appends a word-style fragment. It does nothing for Nothing, for empty text or when the box
    ''' is read-only; otherwise it adds one space first unless the text already ends with a space.
    ''' Example: 'Hola' plus 'mundo' gives 'Hola mundo', while an empty box gives ' mundo', because
    ''' empty text does not end with a space.
    ''' </summary>
    Public Sub ZWrite(paramTextoQueSeAñade As String)

        If Not String.IsNullOrEmpty(paramTextoQueSeAñade) Then

            If Me.IsReadOnly Then
                Return

            Else
                If Not Text.EndsWith(" ") Then
                    Me.AppendText(" ")
                End If
                Me.AppendText(paramTextoQueSeAñade)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the same checks as ZWrite, but appends the fragment exactly as given, with no space
    ''' or line break added.
    ''' </summary>
    Public Sub ZAppendLine(paramTextoQueSeAñade As String)
        If Not String.IsNullOrEmpty(paramTextoQueSeAñade) Then

            If Me.IsReadOnly Then
                Return

            Else
                Me.AppendText(paramTextoQueSeAñade)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Puts the fragment on its own line and replaces the whole Text with the result, whereas
    ''' ZWrite appends to the existing text.
    ''' </summary>
    Public Sub ZWriteLine(paramTextoQueSeAñade As String)

        If Not String.IsNullOrEmpty(paramTextoQueSeAñade) Then

            If Me.IsReadOnly Then
                Return
            Else

                Dim nuevaInformacion As String

                Using sWriter As New StringWriter

                    ' Text that is empty or only whitespace is dropped, so the fragment becomes
                    ' the first line. Existing text gets exactly one line break before the
                    ' fragment: 'A' plus 'B' gives 'A' + NewLine + 'B', and 'A' + NewLine plus 'B'
                    ' gives the same result. No break follows the fragment; the next call adds it.
                    If Not String.IsNullOrWhiteSpace(Text) Then

                        If Text.EndsWith(Environment.NewLine) Then
                            sWriter.Write(Text)
                        Else
                            sWriter.WriteLine(Text)
                        End If
                    End If

                    sWriter.Write(paramTextoQueSeAñade)
                    sWriter.Flush()

                    nuevaInformacion = sWriter.ToString
                End Using

                Text = nuevaInformacion
            End If
        End If
    End Sub

    ''' <summary>
    ''' These three methods are the logging entry points. Each ignores blank text, sets a background
    ''' colour that stays until the next entry or ZClearErrror, and writes a prefixed line through
    ''' ZWriteLine. The colour changes even when the box is read-only, although ZWriteLine then
    ''' writes nothing.
    ''' </summary>
    Public Sub ZWriteEntryInfo(paramTextoQueSeAñade As String) Implements IMyTextBoxWriteLine.ZWriteEntryInfo

        If Not String.IsNullOrWhiteSpace(paramTextoQueSeAñade) Then

            Dim color As New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.WhiteSmoke)
            Background = color

            ' The prefixes '[Informe]', '[Warning]' and '[Error  ]' are all nine characters long,
            ' so entries of different kinds line up.
            paramTextoQueSeAñade = String.Format("[Informe] - {0}", paramTextoQueSeAñade)
            Me.ZWriteLine(paramTextoQueSeAñade)
        End If
    End Sub

    Public Sub ZWriteEntryWarning(paramTextoQueSeAñade As String) Implements IMyTextBoxWriteLine.ZWriteEntryWarning

        If Not String.IsNullOrWhiteSpace(paramTextoQueSeAñade) Then

            Dim color As New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Lavender)
            Me.Background = color

            paramTextoQueSeAñade = String.Format("[Warning] - {0}", paramTextoQueSeAñade)
            Me.ZWriteLine(paramTextoQueSeAñade)
        End If
    End Sub

    Public Sub ZWriteEntryError(paramTextoQueSeAñade As String) Implements IMyTextBoxWriteLine.ZWriteEntryError

        If Not String.IsNullOrWhiteSpace(paramTextoQueSeAñade) Then

            Dim color As New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Orange)
            Me.Background = color

            paramTextoQueSeAñade = String.Format("[Error  ] - {0}", paramTextoQueSeAñade)
            Me.ZWriteLine(paramTextoQueSeAñade)
        End If
    End Sub

    ''' <summary>
    ''' Resets the background to the same WhiteSmoke that info entries use and empties the text.
    ''' </summary>
    Public Sub ZClearErrror() Implements IMyTextBoxWriteLine.ZClearErrror
        Dim color As New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.WhiteSmoke)
        Background = color
        Clear()
    End Sub

#End Region

#Region "Implementa ValueChanged (SOLO EL TEXTO DE ES DEPENDENCIAPROPERTY)"


    ''' <summary>
    ''' Custom event backed by the routed event, so handlers attached in code or XAML receive it as
    ''' it bubbles. The RaiseEvent block is empty: raising the event with the VB RaiseEvent
    ''' statement does nothing, and OnValueChanged is the way to fire it.
    ''' </summary>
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
    ''' Called only from the ZText setter, so text typed by the user and direct changes to Text do
    ''' not raise the event.
    ''' </summary>
    Protected Sub OnValueChanged()
        Me.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub

    ''' <summary>
    ''' Registered once for the type as a bubbling event named ZValueChanged, with MyTextBox as its
    ''' owner.
    ''' </summary>
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = _
           EventManager.RegisterRoutedEvent("ZValueChanged", _
                     RoutingStrategy.Bubble, _
                     GetType(RoutedEventHandler), _
                     GetType(MyTextBox))

    Private Sub ControlLocalTextBox_TextChanged(sender As Object,
                                                e As System.Windows.Controls.TextChangedEventArgs) _
                                                Handles Me.TextChanged
    End Sub


    ''' <summary>
    ''' The default value is the fixed text given in the metadata, and the callback copies each new
    ''' value into Text. Changes to Text never flow back, so after the user types, ZText still
    ''' returns the last value set through it.
    ''' </summary>
    Public Shared ReadOnly ZTextProperty As DependencyProperty = _
          DependencyProperty.Register("ZText", _
            GetType(String), GetType(MyTextBox), _
            New PropertyMetadata("DependencyProperty - El TextBox", _
                  New PropertyChangedCallback(AddressOf OnZTextPropertyChanged)))

    ''' <summary>
    ''' The setter writes Text, stores the value (which may run OnZTextPropertyChanged and write
    ''' Text again), then raises ZValueChanged. Bindings and styles call SetValue directly and skip
    ''' this setter, so for them only the callback runs and no ZValueChanged is raised.
    ''' </summary>
    Public Property ZText() As String Implements IMyTextBox.ZText
        Get
            Return CStr(GetValue(ZTextProperty))
        End Get
        Set(ByVal value As String)
            Text = value
            SetValue(ZTextProperty, value)
            OnValueChanged()
        End Set
    End Property

    ''' <summary>
    ''' WPF calls this only when the stored value actually changes, so setting ZText to its current
    ''' value leaves Text alone at this point.
    ''' </summary>
    Private Shared Sub OnZTextPropertyChanged(target As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim myUserControl = TryCast(target, MyTextBox)
        myUserControl.Text = CStr(e.NewValue)
    End Sub

#End Region


#Region "PROPIEDADES DE UserControl (Usadas para Informes)"

    Public Property ZSpellCheck As Boolean Implements IMyTextBox.ZSpellCheck
        Get
            Return SpellCheck.IsEnabled
        End Get
        Set(value As Boolean)
            SpellCheck.IsEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' ZWrite, ZAppendLine and ZWriteLine check IsReadOnly and write nothing while it is True.
    ''' </summary>
    Public Property ZIsReadOnly As Boolean Implements IMyTextBox.ZIsReadOnly
        Get
            Return IsReadOnly
        End Get
        Set(value As Boolean)
            IsReadOnly = value
        End Set
    End Property

    Public Property ZBackground As System.Windows.Media.Brush Implements IMyTextBox.ZBackground
        Get
            Return Background
        End Get
        Set(value As System.Windows.Media.Brush)
            Background = value
        End Set
    End Property

    Public Property ZSelectedText As String Implements IMyTextBox.ZSelectedText
        Get
            Return SelectedText
        End Get
        Set(value As String)
            SelectedText = value
        End Set
    End Property

    Public Property ZSelectionStart As Integer Implements IMyTextBox.ZSelectionStart
        Get
            Return SelectionStart
        End Get
        Set(value As Integer)
            SelectionStart = value
        End Set
    End Property

    Public Property ZSelectionLength As Integer Implements IMyTextBox.ZSelectionLength
        Get
            Return SelectionLength
        End Get
        Set(value As Integer)
            SelectionLength = value
        End Set
    End Property

    'Envolver el Texto
    Public Property ZTextWrapping() As TextWrapping Implements IMyTextBox.ZTextWrapping
        Get
            Return TextWrapping
        End Get
        Set(ByVal value As TextWrapping)
            TextWrapping = value
        End Set
    End Property

    ''' <summary>
    ''' Places the caret after the last character and clears the selection.
    ''' </summary>
    Public Sub ZScrollToEnd() Implements IMyTextBox.ZScrollToEnd
        SelectionStart = Text.Length
        SelectionLength = 0
    End Sub

    Public Sub ZClear() Implements IMyTextBox.ZClear
        Clear()
    End Sub

    Public Sub ZCopyAll() Implements IMyTextBox.ZCopyAll
        Me.ZMenuEdicion05CopiarTodoExecute()
    End Sub

    Public Sub ZSelectAll() Implements IMyTextBox.ZSelectAll
        Me.ZMenuEdicion14SeleccionarTodoExecute()
    End Sub

#End Region

End Class
