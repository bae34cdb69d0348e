' Shows a modal folder picker: a tree rooted at one computer node lists every drive, and each
' drive or folder reads its subfolders only when first expanded. A placeholder child stands for
' unread contents, and the expand handler swaps it for the real subfolders. Picking a node stores
' its path in a single field, mirrors it into the result text box and raises PropertyChanged;
' setting the path from code first walks the tree to select the matching node. The window's
' position, size, topmost flag and state are read from an INI file on initialization and written
' back on closing. An option can create a new subfolder under the selected node.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Windows
'Importo la libreria de arboles
Imports System.Windows.Controls
Imports System.Windows.Input

Imports Dll_Wpf_UC_Libreria_2020.Util.Ini
Imports Dll_Wpf_UC_Libreria_2020.Util.Directorios

Partial Public Class WindowOpenFolderDialog
    Implements INotifyPropertyChanged

#Region "Declaracion_de_variables_Con_Valor_Inicial"
    ''' <summary>
    ''' Top node of the tree; it gets no Tag, so selecting it matches neither type test in the
    ''' selection handler and the stored path keeps its previous value.
    ''' </summary>
    Private TRVNodoRaiz As TreeViewItem = New TreeViewItem()
    ''' <summary>
    ''' Placeholder child marking a node whose subfolders have not been read yet; it is always
    ''' compared by reference with Is, never by header.
    ''' </summary>
    Private ReadOnly CampoNodoNothing As Object = Nothing
    ''' <summary>
    ''' Holds the selected path in normalized form; only ZSetSelectedItem writes it, which keeps the
    ''' text box and change notification in step with it.
    ''' </summary>
    Private campoSelectedItem As String = String.Empty

#End Region

#Region "EVENTO_INICIALIZACION_DE_VENTANA_PRINCIPAL" ' MainWindow_Initialized
    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

        Me.TRVNodoRaiz.Header = "Este equipo"
        ' The top node must be the tree's first item, because AuxBuscar takes Items(0) as the node
        ' whose children are the drives.
        Me.TRVArbolDirectoriosDisco.Items.Add(Me.TRVNodoRaiz)

        Dim arrUnidades As DriveInfo() = DriveInfo.GetDrives() ' obtenemos saber las unidades

        Dim driveIdx As DriveInfo
        For Each driveIdx In arrUnidades
            ' Each drive node gets the placeholder child from CreateTreeItem, so it shows an
            ' expander without touching the drive, which may not be ready.
            Me.TRVNodoRaiz.Items.Add(CreateTreeItem(driveIdx))
        Next

        ' Expanded at start so the drive list is visible without a click.
        Me.TRVNodoRaiz.IsExpanded = True
        ' Going through the property setters rather than the controls keeps the label collapsed
        ' and the menu check in step with the button.
        Me.ZDescription = String.Empty
        Me.ZShowNewFolderButton = True
    End Sub
#End Region

#Region "PROPIEDADES_PUBLICAS"

    ''' <summary>
    ''' An empty or whitespace description collapses the label, so it takes no layout space.
    ''' </summary>
    Public Property ZDescription As String
        Get
            Return CType(Me.LabelDescripcion.Content, String)
        End Get
        Set(value As String)
            If (String.IsNullOrWhiteSpace(value)) Then
                Me.LabelDescripcion.Visibility = Visibility.Collapsed
            Else
                Me.LabelDescripcion.Visibility = Visibility.Visible
            End If
            Me.LabelDescripcion.Content = value
        End Set
    End Property

    ''' <summary>
    ''' Reads True only for Visible; the Unchecked handler uses Hidden and this setter uses
    ''' Collapsed, and both read back as False.
    ''' </summary>
    Public Property ZShowNewFolderButton As Boolean
        Get

            If (Me.ButtonNuevaCarpeta.Visibility = Visibility.Visible) Then
                Return True

            End If

            Return False
        End Get
        Set(value As Boolean)
            If (value = False) Then
                Me.MenuOpcionesMostrarBotonAñadirCarpeta.IsChecked = False
                Me.ButtonNuevaCarpeta.Visibility = Visibility.Collapsed
            Else
                Me.ButtonNuevaCarpeta.Visibility = Visibility.Visible
                Me.MenuOpcionesMostrarBotonAñadirCarpeta.IsChecked = True

            End If
        End Set
    End Property


    ''' <summary>
    ''' Public access to the private selection property: assigning a path also selects and expands
    ''' the matching tree node.
    ''' </summary>
    Public Property ZSelectedPath As String
        Get
            Return Me.ZSelectedItem
        End Get
        Set(value As String)

            Me.ZSelectedItem = value
        End Set
    End Property


#End Region


#Region "EVENTO_INICIALIZACION_DE_VENTANA_PRINCIPAL" ' MainWindow_Initialized
    ''' <summary>
    ''' Runs when the window is initialized, before it is first shown, so restored size and state
    ''' apply from the start.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized 'Loaded OJO Si no se hace esto NO funciona en la inicialización de la ventana
        LeerDatosVentanaDeIni()
    End Sub

    Private Sub MainWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        GuardarDatosVentanaEnIni()
    End Sub


    Private Sub LeerDatosVentanaDeIni()
        Try
            ' File name comes from the module without extension and the section from the declaring
            ' type, so every instance of this dialog shares one INI section.
            Dim fileName As String = System.IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim section As String = MethodBase.GetCurrentMethod().DeclaringType.Name

            Using ficheroIni As IniFile = New IniFile(fileName)

                Dim tmpDouble As Double = ficheroIni.GetDouble(section, NameOf(Me.Left), 0)
                ' A stored Left of 0 or less, including the 0 default for a missing key, skips
                ' restoring position and size, so the designed size is kept on first use.
                If (tmpDouble > 0) Then

                    ' When the dialog is centered on its owner, only the size is restored and the
                    ' owner-centered placement wins.
                    If Me.WindowStartupLocation <> WindowStartupLocation.CenterOwner Then
                        Me.Left = ficheroIni.GetDouble(section, NameOf(Me.Left), 0)
                        Me.Top = ficheroIni.GetDouble(section, NameOf(Me.Top), 0)
                    End If

                    Me.Width = ficheroIni.GetDouble(section, NameOf(Me.Width), 0)
                    Me.Height = ficheroIni.GetDouble(section, NameOf(Me.Height), 0)

                End If

                Me.Topmost = ficheroIni.GetBoolean(section, NameOf(Me.Topmost), False)
                ' The state is stored as its integer value; a restored Minimized state is turned
                ' into Normal so the dialog never opens minimized.
                Me.WindowState = DirectCast(ficheroIni.GetInt32(section, NameOf(Me.WindowState), 0), WindowState)
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal
            End Using
        Catch ex As Exception
            Using sw As StringWriter = New StringWriter
                sw.WriteLine("---")
                sw.WriteLine("Ocurrió durante el proceso de Lectura de datos de 'INI' ")
                sw.WriteLine(ex.Message)
                sw.WriteLine(" /Eof")
                sw.Flush()
                ' The original exception is kept as inner exception and its message is framed by
                ' marker lines in the new message.
                Throw New Exception(sw.ToString, ex)
            End Using
        End Try
    End Sub

    Private Sub GuardarDatosVentanaEnIni()
        Try
            Dim fileName As String = System.IO.Path.GetFileNameWithoutExtension(Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim section As String = Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using ficheroIni As IniFile = New IniFile(fileName)
                ' When maximized, RestoreBounds holds the normal-size rectangle, so reopening
                ' restores that rectangle instead of the maximized bounds.
                If (Me.WindowState = WindowState.Normal) Then
                    ficheroIni.WriteValue(section, NameOf(Me.Left), Me.Left)
                    ficheroIni.WriteValue(section, NameOf(Me.Top), Me.Top)
                    ficheroIni.WriteValue(section, NameOf(Me.Width), Me.Width)
                    ficheroIni.WriteValue(section, NameOf(Me.Height), Me.Height)
                Else
                    ficheroIni.WriteValue(section, NameOf(Me.Left), Me.RestoreBounds.Left)
                    ficheroIni.WriteValue(section, NameOf(Me.Top), Me.RestoreBounds.Top)
                    ficheroIni.WriteValue(section, NameOf(Me.Width), Me.RestoreBounds.Width)
                    ficheroIni.WriteValue(section, NameOf(Me.Height), Me.RestoreBounds.Height)
                End If

                ficheroIni.WriteValue(section, NameOf(Me.Topmost), Me.Topmost)
                ficheroIni.WriteValue(section, NameOf(Me.WindowState), CInt(Me.WindowState))

                ' Flushed explicitly before the Using block disposes the file.
                ficheroIni.Flush()
            End Using
        Catch ex As Exception
            Using sw As StringWriter = New StringWriter
                sw.WriteLine("---")
                sw.WriteLine("Ocurrió durante el proceso de escritura de datos de 'INI' ")
                sw.WriteLine(ex.Message)
                sw.WriteLine(" /Eof")
                sw.Flush()
                Throw New Exception(sw.ToString, ex)
            End Using
        End Try
    End Sub


#End Region


#Region "CLICK_EN_LOS_BOTONES_Y_LOS_METODOS_QUE_LO_ACOMPAñAN"

    Private Sub BotonAceptarCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Call AccionBotonAceptar()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Accept, cancel, new-folder and menu commands are always enabled; any checks happen in the
    ''' action methods.
    ''' </summary>
    Private Sub BotonAceptarCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    Private Sub BotonCancelarCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Call AccionBotonCancelar()
        e.Handled = True
    End Sub

    Private Sub BotonCancelarCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub


    Private Sub BotonCrearNuevaCarpetaCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Call AccionBotonCrearNuevaCarpeta()
        e.Handled = True
    End Sub

    Private Sub BotonCrearNuevaCarpetaCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    Private Sub MenuCrearNuevaCarpetaVisibleCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Only the check state is flipped here; the button's visibility changes in the Checked and
        ' Unchecked handlers.
        Me.MenuOpcionesMostrarBotonAñadirCarpeta.IsChecked = Not Me.MenuOpcionesMostrarBotonAñadirCarpeta.IsChecked
        e.Handled = True

    End Sub


    Private Sub MenuCrearNuevaCarpetaVisibleCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    Private Sub MenuAyudaContenidosCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim nuevaVentanaAyudaContenidos As WindowOpenFolderDialogAyudaAcercaDe = New WindowOpenFolderDialogAyudaAcercaDe With {
                .Owner = Me,
                .WindowStartupLocation = WindowStartupLocation.CenterOwner}

        ' Shown modally with this window as owner; Close after ShowDialog returns releases the
        ' help window.
        nuevaVentanaAyudaContenidos.ShowDialog()
        nuevaVentanaAyudaContenidos.Close()
        e.Handled = True
    End Sub

    Private Sub MenuOpcionesMostrarBotonAñadirCarpeta_Checked(sender As Object, e As RoutedEventArgs)
        Me.ButtonNuevaCarpeta.Visibility = Visibility.Visible
        e.Handled = True

    End Sub

    Private Sub MenuOpcionesMostrarBotonAñadirCarpeta_Unchecked(sender As Object, e As RoutedEventArgs)
        ' Hidden keeps the button's layout space, unlike the Collapsed used by
        ' ZShowNewFolderButton.
        Me.ButtonNuevaCarpeta.Visibility = Visibility.Hidden
        e.Handled = True
    End Sub


    Private Sub AccionBotonAceptar()
        ' Setting DialogResult in WPF is valid only for a window opened with ShowDialog; it
        ' becomes the ShowDialog return value for the caller.
        Me.DialogResult = True
        Me.Close()
    End Sub

    Private Sub AccionBotonCancelar()
        Me.DialogResult = False
        Me.Close()
    End Sub

#End Region

#Region "METODOS_PUBLICOS"

    ''' <summary>
    ''' Returns an empty string when the text box is empty; otherwise the text is passed through the
    ''' same helper the selection setters use, so both hold the same form.
    ''' </summary>
    Public ReadOnly Property ZText As String
        Get
            Dim resultado As String = String.Empty
            If (TextBoxResultado IsNot Nothing) Then
                If (TextBoxResultado.Text.Length > 0) Then

                    resultado = TextBoxResultado.Text
                    resultado = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(resultado)

                End If

            End If
            Return resultado

        End Get
    End Property


#End Region

#Region "EVENTO_CrearNuevaCarpeta"

    Private Sub AccionBotonCrearNuevaCarpeta()
        Dim textBoxResultadoText As String = TextBoxResultado.Text
        ' Creating a folder needs both a selected tree node, which receives the new child, and a
        ' non-empty stored path, which is the parent folder on disk.
        Dim nodoTreeviewSelectedItem As System.Windows.Controls.TreeViewItem = CType(Me.TRVArbolDirectoriosDisco.SelectedItem, TreeViewItem)
        If (nodoTreeviewSelectedItem Is Nothing) Then Return

        Dim cadenaSelectedPath As String = Me.ZSelectedItem

        If (String.IsNullOrWhiteSpace(cadenaSelectedPath)) Then Return

        'Se genera la nueva carpeta y se añade al árbol
        Dim nuevaCarpetas As WindowAddNewFolderDialog = New WindowAddNewFolderDialog With {.ZCarpetaPadre = cadenaSelectedPath}
        Try
            Dim resultadoDialogo As Boolean? = nuevaCarpetas.ShowDialog()
            If (resultadoDialogo = True) Then
                Dim nombreNuevaCarpeta As String = nuevaCarpetas.ZNuevaCarpetaHija
                Dim rutaNuevaCarpeta As String = UtilDirectorios.RutaCombine(cadenaSelectedPath, nombreNuevaCarpeta)
                Dim nuevaCarpeta As DirectoryInfo = New DirectoryInfo(rutaNuevaCarpeta)
                ' A folder that already exists raises an exception here, so creation only happens
                ' for a new path.
                If (nuevaCarpeta.Exists) Then Throw New NotImplementedException("CONTROL PARANOICO. Ojito, La nueva ruta ya existe en el disco. [GenerarNuevaCarpetaValida] NO, NO funciona bien ")

                If nuevaCarpeta.Exists = False Then
                    nuevaCarpeta.Create()
                    ' Refresh reloads the attributes after Create so the following line works on
                    ' the folder as it now is on disk.
                    nuevaCarpeta.Refresh()
                    nuevaCarpeta.Attributes = nuevaCarpeta.Attributes Or FileAttributes.Directory
                End If

                'Añade la nueva carpeta a la vista del arbol de las carpetas
                Call AddTreeItem(nodoTreeviewSelectedItem, nuevaCarpeta)
            End If
        Catch
            Throw
        Finally
            ' The child dialog is closed whether creation succeeded, was cancelled or threw; the
            ' Catch only rethrows the same exception.
            nuevaCarpetas.Close()
        End Try

    End Sub

#End Region


#Region "RELACION_CON_EL_BINDING_VIA_INotifyPropertyChanged"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' A Nothing argument throws instead of being raised with an empty name.
    ''' </summary>
    Protected Sub OnPropertyChanged(e As PropertyChangedEventArgs)
        If e Is Nothing Then
            Throw New ArgumentException("No se admiten valores Nothing")
        End If

        OnPropertyChanged(e.PropertyName)
    End Sub

    Protected Sub OnPropertyChanged(<CallerMemberName> Optional nombreDeLaPropiedadChanged As String = Nothing)

        ' Whitespace or missing names raise nothing; with CallerMemberName the name defaults to
        ' the calling member.
        If (String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanged) = False) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(nombreDeLaPropiedadChanged))
        End If

    End Sub

#End Region


    ''' <summary>
    ''' Selects the tree node for a full path: it finds the drive node first, then descends one
    ''' folder segment at a time, expanding and selecting each match.
    ''' </summary>
    Private Sub AuxBuscar(paramCadenaRutaCompleta As String)

        'hacer un split para conseguir los nodos por separado
        Dim rutaEnumerableNodos As Dll_Wpf_UC_Libreria_2020.Util.Enumerable.RutaToCarpetasEnumerable = New Dll_Wpf_UC_Libreria_2020.Util.Enumerable.RutaToCarpetasEnumerable(paramCadenaRutaCompleta)
        Dim iRutaEnumerableNodos As Collections.IEnumerator = rutaEnumerableNodos.GetEnumerator()

        ' Reset puts the enumerator before its first segment so the first MoveNext below yields
        ' the first folder.
        iRutaEnumerableNodos.Reset()

        Dim text As String
        Dim trvItemEncontradoDiscoRaizanterior As System.Windows.Controls.TreeViewItem
        Dim trvItemEncontradoDiscoRaiz As System.Windows.Controls.TreeViewItem
        Dim itemTrvPrimerHijo As System.Windows.Controls.TreeViewItem


        '
        ' Buscamos la Raiz de disco en la que estamos.
        '

        trvItemEncontradoDiscoRaizanterior = CType(Me.TRVArbolDirectoriosDisco.Items(0), TreeViewItem)
        trvItemEncontradoDiscoRaizanterior.IsExpanded = True
        trvItemEncontradoDiscoRaiz = Nothing
        Dim encontrado As Boolean = False
        Dim unidadEnElDisco As String = rutaEnumerableNodos.GetPathRoot
        For Each trvItemEncontradoDiscoRaizAux In trvItemEncontradoDiscoRaizanterior.Items

            trvItemEncontradoDiscoRaiz = CType(trvItemEncontradoDiscoRaizAux, TreeViewItem)
            text = CType(trvItemEncontradoDiscoRaiz.Header, String)

            ' Drive headers come from the DriveInfo text, and the comparison ignores case by
            ' upper-casing both sides.
            If (String.Equals(unidadEnElDisco.ToUpper, text.ToUpper)) Then
                trvItemEncontradoDiscoRaiz.IsExpanded = True
                trvItemEncontradoDiscoRaiz.IsSelected = True
                encontrado = True
                Exit For
            End If

        Next


        If (encontrado = True) Then
            Dim trvItemBuscanto As System.Windows.Controls.TreeViewItem = trvItemEncontradoDiscoRaiz
            Dim proxSubCarpeta As String

            ' Each segment is compared, ignoring case, with the headers of the current node's
            ' children; a match becomes the node searched for the next segment.
            While (iRutaEnumerableNodos.MoveNext)
                proxSubCarpeta = CType(iRutaEnumerableNodos.Current, String)
                encontrado = False
                'tenemos que tratar la carpeta

                For Each trvItemNodoActual As TreeViewItem In trvItemBuscanto.Items
                    ' The unread-contents placeholder is Nothing, so a node whose children have
                    ' not been loaded yields no match for its segment.
                    If (trvItemNodoActual IsNot Nothing) Then
                        Dim nombreNodoTrv As String = CType(trvItemNodoActual.Header, String).ToUpper
                        If (String.Equals(proxSubCarpeta.ToUpper, nombreNodoTrv.ToUpper)) Then
                            trvItemBuscanto.IsExpanded = True
                            trvItemNodoActual.IsExpanded = True
                            trvItemNodoActual.IsSelected = True
                            encontrado = True
                            trvItemBuscanto = trvItemNodoActual
                            Exit For
                        End If
                    End If
                Next
                ' The first segment with no matching child ends the walk, and the reset below then
                ' runs.
                If (encontrado = False) Then Exit While
            End While

        End If
        ' When the drive or any segment is not found, the top-level node is collapsed and
        ' deselected.
        If (encontrado = False) Then
            For Each trvItemPrimerHijoAux In Me.TRVArbolDirectoriosDisco.Items
                itemTrvPrimerHijo = CType(trvItemPrimerHijoAux, TreeViewItem)
                itemTrvPrimerHijo.IsExpanded = False
                itemTrvPrimerHijo.IsSelected = False
            Next
        End If

    End Sub

#Region "SELECTEDITEM:SUPRESION_DE_BUCLE"

    ''' <summary>
    ''' Setting a path normalizes it, searches the tree and stores it; an unchanged path skips the
    ''' search, which stops selection changes from running the search again.
    ''' </summary>
    Private Property ZSelectedItem As String
        Get
            Return campoSelectedItem
        End Get
        Set(value As String)

            If (String.IsNullOrWhiteSpace(value) = False) Then
                value = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(value)

                If (String.Equals(Me.campoSelectedItem, value) = False) Then

                    ' Selection changes raised during the search go to ZSetSelectedItem, not this
                    ' setter, so this setter is not re-entered.
                    Call AuxBuscar(value)
                    '
                    'OJO los campos para el selecteditem son '/xxx/' Ojo con esto
                    '
                    Me.ZSetSelectedItem = value

                End If
            End If
        End Set
    End Property


    Private WriteOnly Property ZSetSelectedItem As String
        Set(value As String)

            ' Empty or whitespace values are ignored, so the stored path and text box keep their
            ' last value.
            If (String.IsNullOrWhiteSpace(value) = False) Then
                value = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(value)
                If (String.Equals(Me.campoSelectedItem, value) = False) Then

                    Me.campoSelectedItem = value

                    Me.TextBoxResultado.Text = value
                    ' Notification names ZSelectedItem and is raised only when the normalized
                    ' value actually changed.
                    OnPropertyChanged(NameOf(Me.ZSelectedItem))

                End If
            End If
        End Set
    End Property


#End Region


#Region "AÑADIR_NODOS_AL_TREEVIEW_METODOS_PRIVADOS"

    ''' <summary>
    ''' Adds a folder or drive under a parent node; hidden folders are skipped and never shown.
    ''' </summary>
    Private Sub AddTreeItem(padre As TreeViewItem, nodoHijo As Object)


        If (TypeOf nodoHijo Is DirectoryInfo) Then

            Dim nodoNvoDirectoryInfo As DirectoryInfo
            Dim itemHijo As TreeViewItem

            nodoNvoDirectoryInfo = CType(nodoHijo, DirectoryInfo)
            If ((nodoNvoDirectoryInfo.Attributes And FileAttributes.Hidden) = FileAttributes.Hidden) Then ' Directorios hidden no
                Return
            End If
            itemHijo = Me.CreateTreeItem(nodoNvoDirectoryInfo)

            ' A node that still holds the placeholder has not read its subfolders yet; the new
            ' folder is read with them on first expansion, so it is not added here.
            If (padre.Items.Count = 1 AndAlso padre.Items(0) Is CampoNodoNothing) Then
                Return
            End If

            Dim resultado As Integer = padre.Items.Add(itemHijo)
        Else
            'Es un Directorio DriveInfo
            If (TypeOf nodoHijo Is DriveInfo) Then

                Dim itemHijo As TreeViewItem = Me.CreateTreeItem(nodoHijo)

                ' A drive added under a node still holding the placeholder replaces it, so the
                ' placeholder is not left beside real children.
                If (padre.Items.Count = 1 AndAlso padre.Items(0) Is CampoNodoNothing) Then
                    padre.Items.Clear()
                End If

                Dim resultado As Integer = padre.Items.Add(Me.CreateTreeItem(nodoHijo))
            End If

        End If
    End Sub

    ''' <summary>
    ''' Folders show their Name and other objects their ToString text; the Tag keeps the source
    ''' object for the selection and expand handlers.
    ''' </summary>
    Private Function CreateTreeItem(paramDirectorio As Object) As TreeViewItem
        Dim nuevoTreeViewItem As TreeViewItem = New TreeViewItem()
        If (TypeOf paramDirectorio Is DirectoryInfo) Then
            Dim instanciaDirectoryInfo As DirectoryInfo = CType(paramDirectorio, DirectoryInfo)
            nuevoTreeViewItem.Header = instanciaDirectoryInfo.Name
        Else
            nuevoTreeViewItem.Header = paramDirectorio.ToString
        End If

        nuevoTreeViewItem.Tag = paramDirectorio
        nuevoTreeViewItem.Items.Clear()
        ' The placeholder child gives the node an expander before its contents are read.
        nuevoTreeViewItem.Items.Add(Me.CampoNodoNothing)
        Return nuevoTreeViewItem
    End Function

    Private Sub TRVArbolDirectoriosDisco_SelectedItemChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object))

        'OJO: Se debe de manejar cuando se seleccione un item del treevies. 
        'Esto se debe de hacer con un treeviewItem_selected
        Try
            Dim arbolTRV As TreeView = CType(sender, TreeView)
            ' A TreeView holding TreeViewItem objects directly returns that item as SelectedItem,
            ' so the cast yields the node itself.
            Dim selectedItem As TreeViewItem = DirectCast(arbolTRV.SelectedItem, TreeViewItem)
            Me.ZSetSelectedItem = String.Empty

            If selectedItem Is Nothing Then
                Return
            End If

            If (TypeOf selectedItem.Tag Is DirectoryInfo) Then

                Dim cmd_dirInfo As DirectoryInfo = CType(selectedItem.Tag, DirectoryInfo)
                ' Folder nodes store the full path; drive nodes store the drive name.
                Me.ZSetSelectedItem = cmd_dirInfo.FullName
                Return
            End If

            If (TypeOf selectedItem.Tag Is DriveInfo) Then
                Dim cmd_driveInfo As DriveInfo = CType(selectedItem.Tag, DriveInfo)
                Me.ZSetSelectedItem = cmd_driveInfo.Name
                Return
            End If

        Catch ex As Exception
            Me.ZSetSelectedItem = String.Empty
        End Try
    End Sub

    Private Sub TRVItem_Expanded(sender As Object, e As RoutedEventArgs)


        ' The Expanded event bubbles, so e.Source identifies which node actually expanded.
        Dim item As TreeViewItem = TryCast(e.Source, TreeViewItem)
        ' Only a node holding just the placeholder is read, so each node lists its subfolders
        ' once; later expansions keep the existing children.
        If (item.Items.Count = 1 AndAlso item.Items(0) Is CampoNodoNothing) Then 'The item is expanding

            item.Items.Clear()

            Dim dir As DirectoryInfo = Nothing

            If (TypeOf item.Tag Is DriveInfo) Then

                dir = CType(item.Tag, DriveInfo).RootDirectory

            End If

            If (TypeOf item.Tag Is DirectoryInfo) Then
                dir = CType(item.Tag, DirectoryInfo)
            End If

            ' Errors while listing, such as a drive not ready or access denied, leave the node
            ' empty; the placeholder is already gone, so it is not read again.
            Try

                For Each subdir As DirectoryInfo In dir.GetDirectories()
                    Call Me.AddTreeItem(item, subdir)
                Next

            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub TRVItem_Collapsed(sender As Object, e As RoutedEventArgs)

        Dim item As TreeViewItem
        Dim colapseBoolean As Boolean
        Dim di As DirectoryInfo

    End Sub


#End Region


End Class
