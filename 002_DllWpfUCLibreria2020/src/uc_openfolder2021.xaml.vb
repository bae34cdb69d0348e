Imports System.ComponentModel
Imports Dll_Wpf_UC_Libreria_2020.Util
Imports Dll_Wpf_UC_Libreria_2020.Util.Directorios
Imports System.IO
Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Input
Imports System.Media

''' <summary>
''' UC condialogo para buscar ficheros en el disco.
''' 
''' Requisitos:
''' 
''' Se incluyen los ficheros de recursos para las imagenes del toolbar.
'''  UC_TextBox2020\08_resources\ImagenesBarraTools
''' 
''' Operacion:
''' Click derecho del raton mostrara un menu con las opciones
''' Arrastrar un fichero hasta el APP ,puede que el APP responda o no al
''' ...evento DragDrop. La responsabilidad de "capturar" el evento DropDrag es
''' ...del codigo del APP.
''' 
''' Este UC tiene un menu CONTEXT_MENU que "distintos vendor" app pueden querer
''' ...modificar.
''' 
''' Describirsi el control del APP es propenso o no, a un CONTEXT_MENU.
''' 
''' </summary>
<Serializable>
Public Class UC_OpenFolder2021
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' InitializeComponent creates TextBoxDirectorio and the command bindings. Until it runs
    ''' the field is Nothing, which the Nothing checks elsewhere allow for.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub TextBoxDirectorio_MouseLeave(sender As Object, e As MouseEventArgs)
        If Me.TextBoxDirectorio Is Nothing Then
            Exit Sub
        End If

        If Me.TextBoxDirectorio.Text.Length() = 0 Then
            Exit Sub
        End If

        ' The caret goes before the last character, not after it. For "C:\dir" (6 characters)
        ' SelectionStart becomes 5. The empty check above is required because the TextBox
        ' rejects a start of -1.
        Me.TextBoxDirectorio.SelectionStart = Me.TextBoxDirectorio.Text.Length() - 1
        Me.TextBoxDirectorio.SelectionLength = 0
    End Sub


#Region "INTERFAZ EXTERNA. PUBLICACION DE EVENTOS Y PROPIEDADES."

    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_OpenFolder2021))
    ''' <summary>
    ''' The RaiseEvent accessor is empty, so a VB RaiseEvent statement on this event does
    ''' nothing. Raise it through OnValueChanged, which goes through the routed event system.
    ''' </summary>
    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(UC_OpenFolder2021.ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(UC_OpenFolder2021.ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event
    Protected Sub OnValueChanged()
        MyBase.RaiseEvent(New RoutedEventArgs(UC_OpenFolder2021.ZValueChangedEventArgs))
    End Sub


    Public Event ZTextChanged As EventHandler(Of TextChangedEventArgs)
    ''' <summary>
    ''' Marking the bubbling TextChanged event handled stops it from reaching ancestors.
    ''' Containers see the change through ZTextChanged and ZValueChanged instead.
    ''' </summary>
    Protected Sub OnZTextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)

        'Se dispara el evento del UsrControl: ValueChanged
        OnValueChanged()

        'Se "publica" el cambio en el componente "contenido"
        RaiseEvent ZTextChanged(sender, e)

        'Se marca el evento como resuelto 
        e.Handled = True
    End Sub
    ''' <summary>
    ''' OnZTextChanged raises ZValueChanged, so each change of the text reaches ZValueChanged
    ''' subscribers once.
    ''' </summary>
    Private Sub TextBoxDirectorio_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs) Handles TextBoxDirectorio.TextChanged
        'Se "publica" el cambio en UsrControls que deben enterarse del evento.
        OnZTextChanged(sender, e)

        'Se marca el evento como resuelto 
        e.Handled = True
    End Sub


    <NonSerialized>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Sub OnPropertyChanged(ByVal e As PropertyChangedEventArgs)
        ' Nothing is refused with an exception, unlike a blank name in the overload below,
        ' which is ignored.
        If e Is Nothing Then
            Throw New ArgumentException("No se admiten valores Nothing")
        End If
        Me.OnPropertyChanged(e.PropertyName)
    End Sub

    Protected Sub OnPropertyChanged(<System.Runtime.CompilerServices.CallerMemberName> Optional ByVal nombreDeLaPropiedadChanged As String = Nothing)
        ' A blank name would mean "all properties changed" to WPF bindings; here it is dropped
        ' instead of raised.
        If String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanged) Then
            Exit Sub
        End If

        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(nombreDeLaPropiedadChanged))
    End Sub


    'ZBotonBorrarPulsado
    Private Shared ReadOnly ZBotonBorrarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonBorrarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_OpenFolder2021))
    ''' <summary>
    ''' As with ZValueChanged, a RaiseEvent statement does nothing here; use
    ''' OnZBotonBorrarPulsado.
    ''' </summary>
    Public Custom Event ZBotonBorrarPulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(UC_OpenFolder2021.ZBotonBorrarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(UC_OpenFolder2021.ZBotonBorrarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event
    Protected Sub OnZBotonBorrarPulsado()
        MyBase.RaiseEvent(New RoutedEventArgs(UC_OpenFolder2021.ZBotonBorrarPulsadoEventArgs))
    End Sub


    'ZBotonExaminarDiscoPulsado
    Private Shared ReadOnly ZBotonExaminarDiscoPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonExaminarDiscoPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_OpenFolder2021))
    ''' <summary>
    ''' As with ZValueChanged, a RaiseEvent statement does nothing here; use
    ''' OnZBotonExaminarDiscoPulsado.
    ''' </summary>
    Public Custom Event ZBotonExaminarDiscoPulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(UC_OpenFolder2021.ZBotonExaminarDiscoPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(UC_OpenFolder2021.ZBotonExaminarDiscoPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event
    Protected Sub OnZBotonExaminarDiscoPulsado()
        MyBase.RaiseEvent(New RoutedEventArgs(UC_OpenFolder2021.ZBotonExaminarDiscoPulsadoEventArgs))
    End Sub

#End Region


#Region "CONTEXT MENU"

    ''' <summary>
    ''' Returns True only for a non-empty selection; a bare caret does not count.
    ''' </summary>
    Private Function Auxiliar_HayAlgunTextoSeleccionado() As Boolean
        If Me.TextBoxDirectorio Is Nothing Then
            Return False
        End If

        If Me.TextBoxDirectorio.SelectionLength > 0 Then
            Return True
        End If

        '---
        Return False
    End Function


    Private Sub OpcionMenuTieneQueHaberTextoSeleccionadoCmd_CanExecute(ByVal sender As Object, ByVal e As CanExecuteRoutedEventArgs)
        'Se valida si puede ejecutarse el comando.
        e.CanExecute = Auxiliar_HayAlgunTextoSeleccionado()
        e.Handled = True
    End Sub
    Private Sub OpcionMenuNoPuedeHaberTextoSeleccionadoCmd_CanExecute(ByVal sender As Object, e As CanExecuteRoutedEventArgs)
        'Se valida si puede ejecutarse el comando.
        e.CanExecute = Not Auxiliar_HayAlgunTextoSeleccionado()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Paste and Delete stay enabled even when the box is empty. Since the X button uses
    ''' Delete, it is never disabled.
    ''' </summary>
    Private Sub OpcionMenuSiempreSeEjecutaCmd_CanExecute(ByVal sender As Object, ByVal e As CanExecuteRoutedEventArgs)
        'Se valida si puede ejecutarse el comando.
        e.CanExecute = True
        e.Handled = True
    End Sub


    Private Sub OpcionMenuDebeHaberAlgunTextoEnElTextBox_CanExecute(ByVal sender As Object, ByVal e As CanExecuteRoutedEventArgs)
        'Se valida si puede ejecutarse el comando: debe haber algun texto en el TextBox
        If Me.TextBoxDirectorio Is Nothing Then
            e.CanExecute = False
        Else
            If Me.TextBoxDirectorio.Text.Length > 0 Then
                e.CanExecute = True
            Else
                e.CanExecute = False
            End If
        End If
        e.Handled = True
    End Sub


    Private Sub MenuEdicionUndoCmd_Executed(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        'Se hace el proceso "deshacer" al componenete
        If Me.TextBoxDirectorio.CanUndo Then
            Me.TextBoxDirectorio.Undo()
        End If

        e.Handled = True
    End Sub
    Private Sub MenuEdicionRedoCmd_Executed(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        'Se hace el proceso "redo" al componenete
        If Me.TextBoxDirectorio.CanRedo Then
            Me.TextBoxDirectorio.Redo()
        End If

        e.Handled = True
    End Sub

    Private Sub MenuEdicionUndoCmd_CanExecute(ByVal sender As Object, ByVal e As CanExecuteRoutedEventArgs)
        'Se hace el proceso "deshacer" a la Cmp
        e.CanExecute = Me.TextBoxDirectorio.CanUndo()
        e.Handled = True
    End Sub
    Private Sub MenuEdicionRedoCmd_CanExecute(ByVal sender As Object, ByVal e As CanExecuteRoutedEventArgs)
        'Se hace el proceso "redo" a la Cmp.
        e.CanExecute = Me.TextBoxDirectorio.CanRedo()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionCutCmd_Executed(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        Me.TextBoxDirectorio.Cut()
        e.Handled = True
    End Sub
    Private Sub MenuEdicionCopyCmd_Executed(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        Me.TextBoxDirectorio.Copy()
        e.Handled = True
    End Sub
    Private Sub MenuEdicionCopyAllCmd_Executed(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        Me.TextBoxDirectorio.SelectAll()
        Me.TextBoxDirectorio.Copy()
        ' Copy works on the selection, so SelectAll must come first. Clearing the length
        ' afterwards leaves the caret at the start with nothing selected, so the beep is the
        ' only sign that the copy happened.
        Me.TextBoxDirectorio.SelectionLength = 0

        '---
        Dim audio As New Microsoft.VisualBasic.Devices.Audio
        audio.PlaySystemSound(SystemSounds.Beep)

        e.Handled = True
    End Sub

    Private Sub MenuEdicionSelectAllCmd_Executed(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        Me.TextBoxDirectorio.SelectAll()
        e.Handled = True
    End Sub
    Private Sub MenuEdicionQuitarSeleccionCmd_Executed(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        Me.TextBoxDirectorio.SelectionLength = 0
        e.Handled = True
    End Sub


    Private Sub MenuEdicionPasteCmd_Executed(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        Me.TextBoxDirectorio.Paste()
        e.Handled = True
    End Sub
    Private Sub MenuEdicionDeleteCmd_Executed(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        ' The ZText setter raises events only when the text actually changes.
        ' ZBotonBorrarPulsado and ZValueChanged are therefore raised here explicitly, and they
        ' fire even when the box was already empty. This command also backs the X button.
        Me.ZText = String.Empty
        Me.OnZBotonBorrarPulsado()
        Me.OnValueChanged()

        e.Handled = True
    End Sub


    Private Sub MenuEdicionBuscarEnGoogleCmd_Executed(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        Dim strConsultaBing As String

        ' Any failure, including starting the browser, ends in the message box below rather
        ' than propagating.
        Try
            ' CanExecute guarantees a non-empty selection here. For example, " my docs "
            ' becomes "my+docs", giving q=my+docs in the URL.
            strConsultaBing = Me.TextBoxDirectorio.SelectedText

            'Se quitan espacios externos
            strConsultaBing = strConsultaBing.Trim()

            'Se arreglan los espacios intermedios.
            ' ....Ej: mydocument+limit+10
            strConsultaBing = System.Net.WebUtility.UrlEncode(strConsultaBing)

            'Se agranda la query segun el patron adecuado del buscador.
            Dim stQuery As String = String.Format("https://www.bing.com/search?q={0}&form=NPCTXT", strConsultaBing)


            'Se invoca al browser por defecto, y que cargue la dir.WEB solicitada con 
            '.....las opciones de busqueda.
            System.Diagnostics.Process.Start(stQuery, Nothing)

        Catch ex As System.Exception
            Dim errDescripcion As String = "Error"
            Dim errMsg As String
            Dim botones As MessageBoxButton
            Dim icono As MessageBoxImage
            Dim resultadoPorDefecto As MessageBoxResult
            Dim opciones As MessageBoxOptions
            Dim resultado As MessageBoxResult

            'Se compone el error
            Using errtxtWriter As New System.IO.StringWriter()
                errtxtWriter.WriteLine("ERROR EN: >{0}>{1}>{2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                errtxtWriter.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime())
                errtxtWriter.WriteLine("DESCRIPCION  : ")
                errtxtWriter.WriteLine("El proceso de búsqueda en BING ha fallado.")
                errtxtWriter.WriteLine("Error no previsto.")
                errtxtWriter.WriteLine("Mensaje de error del sistema:")
                errtxtWriter.WriteLine("[{0}]", ex.Message)
                errtxtWriter.WriteLine("/Eof")
                errtxtWriter.Flush()
                errMsg = errtxtWriter.ToString()
            End Using

            'Se muestra el error
            botones = MessageBoxButton.OK
            icono = MessageBoxImage.Hand
            resultadoPorDefecto = MessageBoxResult.OK
            opciones = MessageBoxOptions.None
            resultado = MessageBox.Show(errMsg, errDescripcion, botones, icono, resultadoPorDefecto, opciones)
        End Try


        e.Handled = True
    End Sub


    ''' <summary>
    ''' This takes the same path as the "..." button, including raising
    ''' ZBotonExaminarDiscoPulsado.
    ''' </summary>
    Public Sub ZOpenBusquedaFicherosDialog()
        'Se proporciona una interface publica alternativa, a la accion principal
        Me.AccionMenuArchivoOpen()
    End Sub
    ''' <summary>
    ''' The binding is on the UserControl, so ApplicationCommands.Open and its Ctrl+O gesture
    ''' act while focus is anywhere inside the control.
    ''' </summary>
    Private Sub MenuArchivoOpenCmd_Executed(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        'Se carga un nuevo fichero
        Me.AccionMenuArchivoOpen()
        e.Handled = True
    End Sub
    Private Sub AccionMenuArchivoOpen()
        'Se carga un nuevo fichero

        Dim dialogoSeleccionFichero As New WindowOpenFolderDialog()
        ' An empty box leaves the dialog's starting path unchanged.
        If Me.TextBoxDirectorio.Text.Length > 0 Then
            dialogoSeleccionFichero.ZSelectedPath = Me.TextBoxDirectorio.Text
        End If

        If dialogoSeleccionFichero.ShowDialog() = True Then
            ' When ShowDialog returns False or Nothing, the text is left untouched.
            ' ZBotonExaminarDiscoPulsado below is raised either way.
            Me.ZText = dialogoSeleccionFichero.ZText
        End If

        'Se le notifica a terceros componentes
        Me.OnZBotonExaminarDiscoPulsado()
    End Sub
    Private Sub MenuArchivoOpenCmd_CanExecute(ByVal sender As Object, ByVal e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub


#End Region

#Region "DRAG&DROP de un direcotorio(Texto con path filesystem)"

    Private Sub EhPreviewDragOverDirectorio(ByVal sender As Object, ByVal args As DragEventArgs)
        'El usuario arrastra un directorio hasta el area donde pudiera soltarse

        'Se valida que es un Path_Directorio(cadena) arrastrado en el evento Drag&Drop
        If Not String.IsNullOrWhiteSpace(Me.GetDirectorioArrastrado(args)) Then
            args.Effects = DragDropEffects.Copy
        Else
            args.Effects = DragDropEffects.None
        End If

        ' Marking the preview event handled keeps the TextBox's own drop handling from
        ' running. Dragged text is therefore never inserted as typed text, and only
        ' EhPreviewDropDirectorio decides the content.
        args.Handled = True
    End Sub

    Private Sub EhPreviewDragEnter(ByVal sender As Object, ByVal args As DragEventArgs)
        'El usuario desea arrastrar un Path_Directorio(cadena).
        'Se valida que es un Path_Directorio(cadena) arrastrado en el evento Drag&Drop
        If Not String.IsNullOrWhiteSpace(Me.GetDirectorioArrastrado(args)) Then
            args.Effects = DragDropEffects.Copy
        Else
            args.Effects = DragDropEffects.None
        End If

        args.Handled = True
    End Sub

    Private Sub EhPreviewDropDirectorio(ByVal sender As Object, ByVal args As DragEventArgs)
        'El area de sender está recibiendo un Path_Directorio(cadena). 
        'Se valida que es un DIRECTORIO_CADENA arrastrado en D&D
        Dim directorioArrastrado As String = GetDirectorioArrastrado(args)
        If Not String.IsNullOrWhiteSpace(directorioArrastrado) Then
            Me.ZText = directorioArrastrado
        End If
        ' The drop is consumed even when it is rejected, so an invalid path leaves the text
        ' unchanged.
        args.Handled = True
    End Sub
    Private Function GetDirectorioArrastrado(ByVal args As DragEventArgs) As String
        Dim directorioArrastrado As String = String.Empty

        'Se valida: Primero el DropData_DirectorioEsquema_Formato()_Windows.Explorer.
        'No se valida si la cadena tiene el patron de direcotorio.
        If args.Data.GetDataPresent(DataFormats.FileDrop, True) Then
            Dim items As String() = TryCast(args.Data.GetData(DataFormats.FileDrop, True), String())
            ' Only a single dropped item is taken. With two or more files the code falls
            ' through and tries the Text format instead.
            If items.Length = 1 Then
                directorioArrastrado = items(0)
            End If
        End If

        'Se valida: Despues se intenta capturar una cadena.
        'No se valida si la cadena tiene el patron de direcotorio.
        If String.IsNullOrWhiteSpace(directorioArrastrado) Then
            If args.Data.GetDataPresent(DataFormats.Text, True) Then
                directorioArrastrado = TryCast(args.Data.GetData(DataFormats.Text, True), String)
            End If
        End If

        'Se valida si el Path_Directorio o Path_Fichero_String guarda correspondencia
        '....con algun elemento del filesystem
        Dim directorioValidado As String
        directorioValidado = Nothing
        ' This function also runs from DragEnter and DragOver, so it raises no events; on a
        ' drop, ZValueChanged comes from the change of the text.
        ' Text that is no valid path is rejected like a path that does not exist.
        If Not String.IsNullOrWhiteSpace(directorioArrastrado) Then
            Try
                Dim diFilesystem As New DirectoryInfo(directorioArrastrado)
                diFilesystem.Refresh()

                ' A folder is tested first, so an existing directory is kept as it is. Only when
                ' no folder exists is the path tried as a file and replaced by its parent folder.
                If diFilesystem.Exists Then
                    ' FullName turns a relative path into an absolute one, resolved against the
                    ' process's current directory. For example, "docs" becomes that directory plus
                    ' "\docs".
                    directorioValidado = diFilesystem.FullName
                Else
                    Dim fiFilesystem As New FileInfo(directorioArrastrado)
                    fiFilesystem.Refresh()
                    If fiFilesystem.Exists Then
                        directorioValidado = fiFilesystem.DirectoryName
                    End If
                End If
            Catch ex As ArgumentException
            Catch ex As NotSupportedException
            Catch ex As PathTooLongException
            End Try

            '....Si se ha recuperado la ruta de un FICHERO, se devuelve su DIRECTORIO:
            '....un fichero con ruta <<c:\mydir\fichero.txt>> devolvera <<c:\mydir>>.
        End If

        ' Returns Nothing when neither a folder nor a file exists. Callers treat that as a
        ' rejection: the effect is DragDropEffects.None and the drop is ignored.
        Return directorioValidado
    End Function
#End Region

#Region "Metodos de interface del UC"
    Public Property ZText As String
        Get
            Return Me.TextBoxDirectorio.Text
        End Get
        Set(value As String)
            ' Assignments made before InitializeComponent has created the TextBox are dropped
            ' silently.
            If Me.TextBoxDirectorio Is Nothing Then
                Exit Property
            End If

            ' PropertyChanged("ZText") comes only from this setter. Typing in the box raises
            ' ZTextChanged and ZValueChanged but not PropertyChanged. Assigning the current
            ' value raises nothing.
            If Not String.Equals(Me.TextBoxDirectorio.Text, value) Then
                Me.TextBoxDirectorio.Text = value
                Me.OnPropertyChanged("ZText")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This bypasses the ZText setter, so neither PropertyChanged nor ZBotonBorrarPulsado is
    ''' raised. Only the TextChanged chain runs, and only if the box held text.
    ''' </summary>
    Public Sub ZClear()
        Me.TextBoxDirectorio.Text = String.Empty
    End Sub


    Public Function ZValidate() As ValidationResult
        'Se lanza la Validadcion en el ambito del UControl
        If Me.TextBoxDirectorio Is Nothing Then
            ' With no TextBox the result is an invalid ValidationResult rather than an
            ' exception.
            Return New ValidationResult(False, "El control (TextBoxDirectorio) tiene un valor NULL")
        End If

        Using vr As New Util.Directorios.ValidationRule.StringConvertToDirectoryInfoValidationRule
            Dim validacion As ValidationResult = vr.Validate(Me.TextBoxDirectorio.Text, System.Globalization.CultureInfo.CurrentCulture)
            Return validacion
        End Using
    End Function

    ''' <summary>
    ''' Validation runs afresh on every read; nothing is cached.
    ''' </summary>
    Public ReadOnly Property ZIsValid As Boolean
        Get
            Return ZValidate().IsValid
        End Get
    End Property



#End Region


End Class
