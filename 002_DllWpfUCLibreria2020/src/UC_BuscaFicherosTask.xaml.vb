' Hosts a folder picker, a progress bar and an information text box, and runs a file search over
' the chosen folder on a worker thread while reporting progress back to the UI. Three commands
' drive it: Ejecutar copies the current search options, builds a new searcher with a fresh
' cancellation token and awaits it; Cancelar cancels that token; Opciones edits the options in a
' modal dialog. Events from the inner folder control, and the end or cancellation of a search, are
' re-raised as bubbling routed events so the containing window can react. A set of flags decides
' which commands are enabled, and a contraction state shrinks or restores the control's height.
' The options, the folder, the remembered height and the contraction state can be saved to and
' loaded from an INI file.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Dll_Wpf_UC_Libreria_2020.Util

Partial Public Class UC_BuscaFicherosTask

    'Estas propiedades nos dan acceso a las banderas del control
    Private ReadOnly ObjOpcionesDeBusqueda As New Util.Ficheros.Busquedas.OpcionesDeBusquedaVO()
    ''' <summary>
    ''' Holds the last answer of the Ejecutar CanExecute check. The Cancelar and Opciones checks
    ''' reuse this value instead of computing their own, so they follow whatever that check last
    ''' decided.
    ''' </summary>
    Private semaforoEjecutar As Boolean = False
    ''' <summary>
    ''' Holds the last answer of the Cancelar CanExecute check. It keeps its previous value while
    ''' the text box is not yet assigned.
    ''' </summary>
    Private semaforoCancelar As Boolean = False
    ''' <summary>
    ''' True from the moment Ejecutar runs until the search finishes, is cancelled or a new folder
    ''' is browsed. While it is True the Ejecutar command is disabled, which keeps a second search
    ''' from starting on top of the first.
    ''' </summary>
    Private AccionEjecurtarEnPorceso As Boolean = False
    ''' <summary>
    ''' Full height of the control, remembered the first time it is shrunk so that expanding can
    ''' restore it. Zero means nothing is remembered yet; a value can also come from the INI file.
    ''' </summary>
    Private memoryHeight As Double
    Private memoryWidth As Double
    ''' <summary>
    ''' Current step of the contraction cycle. The ZMostrarEstadoContraccion setter only applies a
    ''' layout and does not store it, so this field must be updated first, as the expand command
    ''' does.
    ''' </summary>
    Private campoEstadoContraccion As EstadoContraccionE = EstadoContraccionE.None

    'Si llamamos a util.numeros.PorcentajeRealizado() desde este proyecto tenemos que poner a importar el proyecto Utilidades 
    'o copiar el fichero al proyecto de la libreria WPF
    Private ReadOnly Progress As New Progress(Of Dll_Wpf_UC_Libreria_2020.Util.Numeros.PorcentajeRealizadoEventArgs)(
    Sub(percentaje)
        ' Progress(Of T) posts this callback to the context it was created on, which is the UI
        ' thread because fields are initialised in the constructor. The worker can therefore
        ' report progress while the bar and the text box are updated on their own thread.
        ProgressBarEjecutado.Value = Convert.ToDouble(percentaje.ProcentajeRealizado)
        TextBoxInformes.Text = percentaje.TiempoRestanteParaAcabarToString
    End Sub)

    ''' <summary>
    ''' This is only the initial source. Every run replaces it with a new one, because the previous
    ''' source is disposed when its search ends and cannot be reused.
    ''' </summary>
    Private SourceCancellationToken As New System.Threading.CancellationTokenSource()
    ''' <summary>
    ''' Copy of the token handed to the searcher; it is refreshed together with the source on each
    ''' run.
    ''' </summary>
    Private TokenCancellation As System.Threading.CancellationToken = SourceCancellationToken.Token

    ''' <summary>
    ''' Nothing until the first search, then replaced by a new searcher on each run, so the result
    ''' properties below always reflect the latest search.
    ''' </summary>
    Private objBuscadorFicheros As Util.Ficheros.Busquedas.BuscarFicherosCqsTask


#Region "LogicaEventosRoutedEvents"
    'Vigila desde el formulario si hay actividad por parte del usuario para iniciar el proceso
    Public Shadows Custom Event ZTaskCompletado As RoutedEventHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
        AddHandler(ByVal value As RoutedEventHandler)
            ' Handlers are kept in WPF's routed event store rather than in a delegate field, which
            ' is why the RaiseEvent block is empty. The event is fired through OnTaskCompletado.
            Me.AddHandler(ZTaskCompletadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZTaskCompletadoEventArgs, value)
        End RemoveHandler
    End Event
    ''' <summary>
    ''' Registered once for the type with bubbling routing, so any ancestor element, not only direct
    ''' subscribers, can handle it.
    ''' </summary>
    Private Shared ReadOnly ZTaskCompletadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZTaskCompletado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_BuscaFicherosTask))
    ''' <summary>
    ''' Raised only at the end of AccionButtonEjecutar, after the token source is disposed and the
    ''' command states are refreshed.
    ''' </summary>
    Protected Sub OnTaskCompletado()
        Dim args As RoutedEventArgs = New RoutedEventArgs(ZTaskCompletadoEventArgs)
        Me.RaiseEvent(args)
    End Sub


    'Vigila desde el formulario si hay actividad por parte del usuario para cancelar el proceso
    Public Shadows Custom Event ZTaskBotonCancelarPulsado As RoutedEventHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZTaskBotonCancelarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZTaskBotonCancelarPulsadoEventArgs, value)
        End RemoveHandler
    End Event
    Private Shared ReadOnly ZTaskBotonCancelarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZTaskBotonCancelarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_BuscaFicherosTask))
    ''' <summary>
    ''' Raised by AccionButtonCancelar after the token has been asked to cancel, even when no search
    ''' is running.
    ''' </summary>
    Protected Sub OnTaskBotonCancelarPulsado()
        Dim args As RoutedEventArgs = New RoutedEventArgs(ZTaskBotonCancelarPulsadoEventArgs)
        Me.RaiseEvent(args)
    End Sub


    'Se ha modificado el directorio de entrada donde se van a buscar los ficheros
    'Vigila desde el formulario si hay actividad por parte del usuario para cancelar el proceso
    Public Shadows Custom Event ZTextDirectorioChanged As RoutedEventHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZTextDirectorioChangedEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZTextDirectorioChangedEventArgs, value)
        End RemoveHandler
    End Event
    Private Shared ReadOnly ZTextDirectorioChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZTextDirectorioChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_BuscaFicherosTask))
    Protected Sub OnZTextDirectorioChanged()
        Dim args As RoutedEventArgs = New RoutedEventArgs(ZTextDirectorioChangedEventArgs)
        Me.RaiseEvent(args)
    End Sub

    ''' <summary>
    ''' Turns the inner folder control's text change into this control's own ZTextDirectorioChanged.
    ''' Marking the original event handled stops it from also bubbling past this control, so the
    ''' window sees a single event.
    ''' </summary>
    Private Sub ControlOpenFolder_ZTextChanged(sender As Object, e As TextChangedEventArgs) Handles ControlOpenFolder.ZTextChanged
        OnZTextDirectorioChanged()
        e.Handled = True
    End Sub

#End Region 'De Eventos.RoutedEvents


#Region "LogicaEventosRoutedEventsDesdeControlOpenFolder"
    'Trasladamos al interior del control la gestión de los eventos del Control carpetas
    'Vigila desde el formulario si hay actividad por parte del usuario para cancelar el proceso
    Public Shadows Custom Event ZBotonBorrarPulsado As RoutedEventHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonBorrarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonBorrarPulsadoEventArgs, value)
        End RemoveHandler
    End Event
    Private Shared ReadOnly ZBotonBorrarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonBorrarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_BuscaFicherosTask))
    Protected Sub OnZBotonBorrarPulsado()
        Dim args As RoutedEventArgs = New RoutedEventArgs(ZBotonBorrarPulsadoEventArgs)
        Me.RaiseEvent(args)
    End Sub

    ''' <summary>
    ''' Same relay pattern for the inner clear button: re-raise as this control's event and stop the
    ''' original.
    ''' </summary>
    Private Sub ControlOpenFolder_ZBotonBorrarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlOpenFolder.ZBotonBorrarPulsado
        OnZBotonBorrarPulsado()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Browsing for a new folder clears the running flag, so Ejecutar becomes available for the new
    ''' folder, and the window is told that the folder changed.
    ''' </summary>
    Private Sub ControlOpenFolder_ZBotonExaminarDiscoPulsado(sender As Object, e As RoutedEventArgs) Handles ControlOpenFolder.ZBotonExaminarDiscoPulsado
        AccionEjecurtarEnPorceso = False
        OnZTextDirectorioChanged()
        e.Handled = True
    End Sub


    ''' <summary>
    ''' Lets the window open the folder dialog of the inner control without reaching into it.
    ''' </summary>
    Public Sub ZOpenBusquedaFicherosDialog()
        ControlOpenFolder.ZOpenBusquedaFicherosDialog()
    End Sub
#End Region 'Logica de eventos lanzados desde el control carpetas UC_OpenFolder2021


#Region "Accesibles"
    'Este directorio inicial es el que se usa para las búsquedas
    Public Property ZDirectorioInicialString As String
        Set(value As String)
            ' The search folder is held only in the inner folder control; this class keeps no copy
            ' of it.
            ControlOpenFolder.ZText = value
        End Set
        Get
            Return ControlOpenFolder.ZText
        End Get
    End Property

    Public Property ZOpcionesDeBusqueda As Util.Ficheros.Busquedas.OpcionesDeBusquedaVO
        Set(value As Util.Ficheros.Busquedas.OpcionesDeBusquedaVO)
            ' An empty options object is reset before it is copied, so the control never takes on
            ' an empty set of options. The values are copied into the existing field instead of
            ' replacing it.
            If value.IsEmpty Then
                value.Reset()
            End If
            ObjOpcionesDeBusqueda.FromVO(value)
        End Set
        Get
            Return ObjOpcionesDeBusqueda
        End Get
    End Property

    'Es usado para listar en la ventana las ocurrencias encontradas 
    Public ReadOnly Property ZColeccionObservableFicherosEncontradosFI As ObjectModel.ObservableCollection(Of System.IO.FileInfo)
        Get
            ' Before any search, a new empty collection is returned so bindings never receive
            ' Nothing. It is a different object from the one a later search fills, so consumers
            ' should read the property again after ZTaskCompletado.
            If objBuscadorFicheros Is Nothing Then
                Return New ObjectModel.ObservableCollection(Of System.IO.FileInfo)
            Else
                Return objBuscadorFicheros.ColeccionFicherosObservableFI
            End If
        End Get
    End Property

    Public ReadOnly Property ZListaFicherosOfFileInfo As List(Of System.IO.FileInfo)
        Get
            ' Same rule as the collection above: an empty list until a search has run.
            If objBuscadorFicheros Is Nothing Then
                Return New List(Of System.IO.FileInfo)
            End If
            Return objBuscadorFicheros.ListaFicherosOfFileInfo
        End Get
    End Property


    'Con propósitos de evaluación, devuelve la lista de ficheros encontrada en formato texto
    Public ReadOnly Property ZListaDeFicherosEnFormatoTexto As String
        Get
            ' Returns an empty string when no search has run yet or the last search found nothing.
            If objBuscadorFicheros Is Nothing Then
                Return String.Empty
            Else
                If (objBuscadorFicheros.ListaFicherosOfFileInfo.Count = 0) Then
                    Return String.Empty
                End If
            End If

            ' Each file's full path goes on its own line with a trailing line break. For two files
            ' the result is two paths, each ending in Environment.NewLine.
            Using writerStr As System.IO.StringWriter = New System.IO.StringWriter()
                For Each unFichero As System.IO.FileInfo In objBuscadorFicheros.ListaFicherosOfFileInfo
                    writerStr.WriteLine(unFichero.FullName)
                Next
                writerStr.Flush()
                Return writerStr.ToString

            End Using

        End Get
    End Property

    'Es usado para listar en la ventana las ocurrencias encontradas 
    Public ReadOnly Property ZColeccionObservableDirectoriosEncontradosDI As ObjectModel.ObservableCollection(Of System.IO.DirectoryInfo)
        Get
            ' Directories come from the searcher's inner directory search object; an empty
            ' collection is returned before the first run.
            If objBuscadorFicheros Is Nothing Then
                Return New ObjectModel.ObservableCollection(Of System.IO.DirectoryInfo)
            Else
                Return objBuscadorFicheros.ObjBuscaDirectorios.ColeccionDirectoriosObservableDI
            End If
        End Get
    End Property

    ''' <summary>
    ''' Exposes the current searcher itself, which is Nothing before the first search.
    ''' </summary>
    Public ReadOnly Property ZAccesoAlBuscadorDeFicheros As Util.Ficheros.Busquedas.BuscarFicherosCqsTask
        Get
            Return objBuscadorFicheros
        End Get
    End Property

#End Region 'Accesibles


#Region "Codigo de Respaldo"
    ''' <summary>
    ''' Any property change in the folder control rewrites the whole information text. It shows
    ''' either a warning for an empty folder or the selected folder with instructions.
    ''' </summary>
    Private Sub ControlOpenFolder_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles ControlOpenFolder.PropertyChanged
        If String.IsNullOrWhiteSpace(ZDirectorioInicialString) Then
            TextBoxInformes.Text = String.Format("¡¡ Problema !! No hay ningún directorio seleccionado")
        Else
            Using writerLog As System.IO.StringWriter = New System.IO.StringWriter()
                writerLog.WriteLine("Seleccionado el directorio [{0}]", ZDirectorioInicialString)
                writerLog.WriteLine("Pulsa el botón [Ejecutar] para comenzar el proceso de búsqueda de ficheros")
                writerLog.WriteLine("Pulsa el botón [Opciones] para seleccionar los criterios de búsqueda de ficheros")
                writerLog.Flush()
                TextBoxInformes.Text = writerLog.ToString()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Gives direct access to the information text; a later progress report or search result
    ''' overwrites whatever is set here.
    ''' </summary>
    Public Property ZAccesoTextBoxInformacionText As String
        Set(value As String)
            TextBoxInformes.Text = value
        End Set
        Get
            Return TextBoxInformes.Text
        End Get
    End Property

    ''' <summary>
    ''' Setting this replaces the field that the progress callback writes to, so later progress goes
    ''' to the new bar. It does not move the bar in the visual tree.
    ''' </summary>
    Public Property ZAccesoProgressBar As ProgressBar
        Set(value As ProgressBar)
            ProgressBarEjecutado = value
        End Set
        Get
            Return ProgressBarEjecutado
        End Get
    End Property

    Public Property ZAccesoProgressBarValue As Double
        Set(value As Double)
            ProgressBarEjecutado.Value = value
        End Set
        Get
            Return ProgressBarEjecutado.Value
        End Get
    End Property

    Private Sub ZRotarEstadoContraccion()
        Dim NuevoEstado As EstadoContraccionE
        Select Case campoEstadoContraccion
            Case EstadoContraccionE.TodoVisible
                NuevoEstado = EstadoContraccionE.OcultoElTexto
            Case EstadoContraccionE.OcultoElTexto
                NuevoEstado = EstadoContraccionE.OcultoTextoMasPorcentaje
            Case EstadoContraccionE.OcultoTextoMasPorcentaje
                NuevoEstado = EstadoContraccionE.TodoVisible
            Case Else
                NuevoEstado = EstadoContraccionE.OcultoElTexto
        End Select

        campoEstadoContraccion = NuevoEstado
    End Sub

    Public Property ZMostrarEstadoContraccion As EstadoContraccionE
        Set(value As EstadoContraccionE)
            Select Case value
                Case EstadoContraccionE.OcultoElTexto
                    'Hacemos las visibilidades visibles
                    TextBoxInformes.Visibility = Visibility.Visible
                    GridProgressBarConPorcentaje.Visibility = Visibility.Visible
                    ' The full size is remembered only once, before the first shrink, so later
                    ' shrinks do not overwrite it with an already reduced height.
                    If memoryHeight = 0 Then
                        memoryHeight = Me.RenderSize.Height
                        memoryWidth = Me.RenderSize.Width
                    End If
                    TextBoxInformes.Visibility = Visibility.Collapsed
                    Me.Height = 90
                Case EstadoContraccionE.OcultoTextoMasPorcentaje
                    ZExpandirContraer = Visibility.Collapsed
                Case Else
                    ZExpandirContraer = Visibility.Visible
            End Select

        End Set
        Get
            Return campoEstadoContraccion
        End Get
    End Property

    ''' <summary>
    ''' The getter reports only the text box visibility, so it reads Collapsed both in the
    ''' OcultoElTexto layout and in the fully collapsed one.
    ''' </summary>
    Public Property ZExpandirContraer As Visibility
        Set(value As Visibility)
            If value = Visibility.Visible Then
                'Hacemos las visibilidades visibles
                TextBoxInformes.Visibility = Visibility.Visible
                GridProgressBarConPorcentaje.Visibility = Visibility.Visible
                If memoryHeight = 0 Then
                    memoryHeight = Me.RenderSize.Height
                End If
                ' A remembered height of zero leaves Height untouched, so the control keeps
                ' whatever size the layout gives it.
                If memoryHeight > 0 Then Me.Height = memoryHeight
            Else
                'Hacemos las visibilidades visibles
                TextBoxInformes.Visibility = Visibility.Visible
                GridProgressBarConPorcentaje.Visibility = Visibility.Visible
                If memoryHeight = 0 Then
                    memoryHeight = Me.RenderSize.Height
                End If
                TextBoxInformes.Visibility = Visibility.Collapsed
                GridProgressBarConPorcentaje.Visibility = Visibility.Collapsed
                ' Fixed reduced height used when both the text and the progress are collapsed; 90
                ' is used instead when only the text is hidden.
                Me.Height = 70

            End If
        End Set
        Get
            Return TextBoxInformes.Visibility
        End Get
    End Property

    ''' <summary>
    ''' A two-way toggle based on the text box alone. It does not change campoEstadoContraccion, so
    ''' the next press of the expand command continues the cycle from its stored step.
    ''' </summary>
    Public Sub ZExpandirContraerTextoInformacion()
        If TextBoxInformes.Visibility = Visibility.Visible Then
            ZExpandirContraer = Visibility.Collapsed
        Else
            ZExpandirContraer = Visibility.Visible
        End If

    End Sub


    ''' <summary>
    ''' The state is stepped first and then applied, because the setter reads only its argument and
    ''' does not store it.
    ''' </summary>
    Private Sub BotonExpandirCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        'SE HA PULSADO EXPANDIR O CONTRAER EL CUADRO INFORMATIVO 
        ZRotarEstadoContraccion()
        ZMostrarEstadoContraccion = campoEstadoContraccion
        e.Handled = True

    End Sub
    Private Sub BotonExpandirCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        'SE PREGUNTA SI SE PUEDE EXPANDIR O CONTRAER EL CUADRO INFORMATIVO 
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The flag is raised before the search starts, so CanExecute disables Ejecutar during the
    ''' await.
    ''' </summary>
    Private Sub BotonEjecutarCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        AccionEjecurtarEnPorceso = True
        AccionButtonEjecutar()
    End Sub

    Private Sub BotonEjecutarCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = EstadoBotonEjecutarCanExecute()
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Returns True only when the text box exists, a folder is set and no search is running; with
    ''' no text box it exits with the default False. The result is also stored in semaforoEjecutar
    ''' for the other two checks.
    ''' </summary>
    Private Function EstadoBotonEjecutarCanExecute() As Boolean
        semaforoEjecutar = False
        If TextBoxInformes Is Nothing Then Exit Function
        If Not String.IsNullOrWhiteSpace(ControlOpenFolder.ZText) Then
            If AccionEjecurtarEnPorceso = True Then
                semaforoEjecutar = False
            Else
                semaforoEjecutar = True
            End If
        End If
        Return semaforoEjecutar
    End Function

    ''' <summary>
    ''' Cancels first, then clears the running flag so Ejecutar can be used again. The message is
    ''' written here, and the awaited search may add its own text when it returns Canceled.
    ''' </summary>
    Private Sub BotonCancelarCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        AccionButtonCancelar()
        AccionEjecurtarEnPorceso = False

        TextBoxInformes.Text = "Cancelado por el usuario"
    End Sub
    ''' <summary>
    ''' Cancelar is enabled when a folder is set and Ejecutar was last judged disabled, that is,
    ''' while a search runs. For example, a folder set with the running flag True gives
    ''' semaforoEjecutar False, and so Cancelar True.
    ''' </summary>
    Private Sub BotonCancelarCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        If TextBoxInformes IsNot Nothing Then
            If String.IsNullOrWhiteSpace(ControlOpenFolder.ZText) Then
                semaforoCancelar = False
            Else
                semaforoCancelar = Not semaforoEjecutar
            End If
        End If
        e.CanExecute = semaforoCancelar
        e.Handled = True
    End Sub


    Private Sub BotonOpcionesCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        'Creamos un objeto opcionesbusquedaVO y le asignamos las propiedades que tuviera ahora Opciones de búsqueda para que nadie pueda cambiar los valores por debajo
        Dim UnObjControlOpcionesVO = Util.Ficheros.Busquedas.OpcionesDeBusquedaVO.CreateNew()
        UnObjControlOpcionesVO.FromVO(ZOpcionesDeBusqueda)

        ' The dialog works on a copy, so cancelling or closing it leaves the control's options
        ' untouched.
        Dim ventanaOpcionesDeBusquedaDialog As New VentanaOpcionesDeBusquedaDialog
        ventanaOpcionesDeBusquedaDialog.FromVO(UnObjControlOpcionesVO)
        Dim DialogoElegidoEjecutadoOk As Boolean? = ventanaOpcionesDeBusquedaDialog.ShowDialog
        ' Only a True result copies the dialog's values back; False and Nothing both skip the If.
        ' The result is cloned again before being copied into the field, so the field shares no
        ' object with the dialog.
        If DialogoElegidoEjecutadoOk Then
            Dim NuevoClon = Util.Ficheros.Busquedas.OpcionesDeBusquedaVO.CreateNew()
            NuevoClon.FromVO(ventanaOpcionesDeBusquedaDialog.ToVO)
            ObjOpcionesDeBusqueda.FromVO(NuevoClon)
        End If
    End Sub

    ''' <summary>
    ''' Options can be edited only while Ejecutar is enabled, that is, not during a search.
    ''' </summary>
    Private Sub BotonOpcionesCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = semaforoEjecutar
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Calling Cancel on a source that was already disposed at the end of a search throws
    ''' ObjectDisposedException. That exception is ignored, so a late press still raises the cancel
    ''' event.
    ''' </summary>
    Private Sub AccionButtonCancelar()
        Try
            SourceCancellationToken.Cancel()
        Catch ex As ObjectDisposedException
        End Try
        OnTaskBotonCancelarPulsado()
    End Sub

    ''' <summary>
    ''' Async Sub lets the command handler start the search without waiting. The code after the
    ''' Await resumes on the UI thread, which is what allows it to write to the text box.
    ''' </summary>
    Private Async Sub AccionButtonEjecutar()
        ' Creates a new token source for each run, since the previous one was disposed when its
        ' search ended.
        SourceCancellationToken = New System.Threading.CancellationTokenSource()
        TokenCancellation = SourceCancellationToken.Token
        TextBoxInformes.Text = "[Búsqueda de ficheros] Iniciando el proceso....  Espera"
        If String.IsNullOrWhiteSpace(ZDirectorioInicialString) Then
            TextBoxInformes.Text = "No hay directorio inicial. No se puede buscar nada"
            Exit Sub
        End If

        Dim DirectorioInicialDI As New System.IO.DirectoryInfo(ZDirectorioInicialString)
        ' The searcher receives its own copy of the options, so editing the options during or
        ' after a run does not change the search in progress.
        Dim UnObjOpcionesVO As Util.Ficheros.Busquedas.OpcionesDeBusquedaVO = Util.Ficheros.Busquedas.OpcionesDeBusquedaVO.CreateNew()
        UnObjOpcionesVO.FromVO(ZOpcionesDeBusqueda)

        objBuscadorFicheros = New Util.Ficheros.Busquedas.BuscarFicherosCqsTask(UnObjOpcionesVO, DirectorioInicialDI, Progress, TokenCancellation) With {
            .SeEscribeElLog = True
        }

        ' ExecuteTrabajo runs on a thread-pool thread so the UI stays responsive. Progress reaches
        ' the window only through the Progress object passed to the searcher's constructor.
        Dim ColeccionFicherosEncontrados As ObjectModel.ObservableCollection(Of System.IO.FileInfo) = Await System.Threading.Tasks.Task.Run(
            Function()
                objBuscadorFicheros.ExecuteTrabajo()
                Return objBuscadorFicheros.ColeccionFicherosObservableFI
            End Function)

        ' The outcome is read from the status the searcher records, not from the Task.Run task.
        Select Case objBuscadorFicheros.TaskStatus
            Case TaskStatus.RanToCompletion
                TextBoxInformes.Text = "¡¡ Hecho!!"
                ' A completed search with no files adds the searched folder and a warning below
                ' the done message.
                If objBuscadorFicheros.ListaFicherosOfFileInfo.Count = 0 Then
                    TextBoxInformes.Text &= Environment.NewLine
                    TextBoxInformes.Text &= "¡¡ ATENCIÓN !! Directorio " & objBuscadorFicheros.DirectorioInicialDeBusquedaDI.FullName
                    TextBoxInformes.Text &= Environment.NewLine
                    TextBoxInformes.Text &= "¡¡ ATENCIÓN !! No se ha encontrado ningún fichero en ese directorio."
                End If
            Case TaskStatus.Faulted
                TextBoxInformes.Text = "Error no controlado"
            Case TaskStatus.Canceled
                TextBoxInformes.Text &= "Cancelado por el usuario"
                TextBoxInformes.Text &= Environment.NewLine
            ' Any other status means the searcher did not set a final status, so a report with the
            ' location and the searcher's ToInforme text is built and thrown. Because this is an
            ' Async Sub, the exception is raised on the UI synchronization context, and the lines
            ' after the Select are not reached.
            Case Else
                Dim MensajeError As String
                Using writerStr As System.IO.StringWriter = New System.IO.StringWriter(CultureInfo.CurrentCulture)
                    writerStr.WriteLine("----")
                    writerStr.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                    writerStr.WriteLine("Problema detectado: ")
                    writerStr.WriteLine("El proceso Task no actualiza correctamente la variable TaskStatus")
                    writerStr.WriteLine("Valor recibido: [{0}]", objBuscadorFicheros.TaskStatus)
                    writerStr.WriteLine("----------------")
                    writerStr.WriteLine(objBuscadorFicheros.ToInforme())
                    writerStr.WriteLine("/ Eof")
                    writerStr.Flush()
                    MensajeError = writerStr.ToString()
                End Using
                Throw New Exception(MensajeError)
        End Select

        ' Disposing here is why AccionButtonCancelar tolerates ObjectDisposedException and why
        ' each run creates a new source.
        SourceCancellationToken.Dispose()
        AccionEjecurtarEnPorceso = False
        ' Forces WPF to re-query every CanExecute now, so Ejecutar is re-enabled and Cancelar
        ' disabled without waiting for user input.
        CommandManager.InvalidateRequerySuggested()
        OnTaskCompletado()
    End Sub

#End Region 'Gestion de Eventos


    'OJO: TENEMOS un método ESPEJO en el Window (VentanaWpfPadreUserControl)
    'OJO: Si cuelgas el objeto de la ventana padre (es decir, lo haces Shareable  VentanaPadre.ZShared..... )
    Public Sub LeerDatosDeIni()
        ' The INI file is named after this module without its extension, and the section after
        ' this class, so every instance of the control shares one section.
        Try
            Dim ficheroIni As String = System.IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim Seccion As String = MethodBase.GetCurrentMethod.DeclaringType.Name
            Using objetoIni = New Util.Ini.IniFile(ficheroIni)
                ObjOpcionesDeBusqueda.PermitirBusquedasRecursivasEnSubdirectorios = objetoIni.GetBoolean(Seccion, "PermitirBusquedasRecursivasEnSubdirectorios", False)
                ObjOpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades = objetoIni.GetBoolean(Seccion, "PermitirDirectoriosRaizDeUnidades", True)
                ObjOpcionesDeBusqueda.PermitirDirectoriosVacios = objetoIni.GetBoolean(Seccion, "PermitirDirectoriosVacios", True)
                ObjOpcionesDeBusqueda.PermitirDirectoriosReadOnly = objetoIni.GetBoolean(Seccion, "PermitirDirectoriosReadOnly", True)
                ObjOpcionesDeBusqueda.PermitirDirectoriosOcultos = objetoIni.GetBoolean(Seccion, "PermitirDirectoriosOcultos", False)
                ObjOpcionesDeBusqueda.PermitirDirectoriosQueNoExistenEnDisco = objetoIni.GetBoolean(Seccion, "PermitirDirectoriosQueNoExistenEnDisco", False)

                ObjOpcionesDeBusqueda.PermitirFicherosVacios = objetoIni.GetBoolean(Seccion, "PermitirFicherosVacios", True)
                ObjOpcionesDeBusqueda.PermitirFicherosReadOnly = objetoIni.GetBoolean(Seccion, "PermitirFicherosReadOnly", True)
                ObjOpcionesDeBusqueda.PermitirFicherosOcultos = objetoIni.GetBoolean(Seccion, "PermitirFicherosOcultos", False)
                ObjOpcionesDeBusqueda.PermitirFicherosQueNoExistenEnDisco = objetoIni.GetBoolean(Seccion, "PermitirFicherosQueNoExistenEnDisco", False)

                ' The size limits default to 0 when the keys are absent.
                ObjOpcionesDeBusqueda.TamañoMaximo = objetoIni.GetInt32(Seccion, "TamañoMaximo", 0)
                ObjOpcionesDeBusqueda.TamañoMinimo = objetoIni.GetInt32(Seccion, "TamañoMinimo", 0)

                ControlOpenFolder.ZText = objetoIni.GetString(Seccion, "ControlOpenFolderText", String.Empty)
                memoryHeight = objetoIni.GetDouble(Seccion, "MemoryHeight", 0)
                memoryWidth = objetoIni.GetDouble(Seccion, "memoryWidth", 0)
                Dim Valor As Integer = objetoIni.GetInt32(Seccion, "VisibilityExpandedCollapsed", 0)
                Valor = objetoIni.GetInt32(Seccion, "EstadoContraccion", 0)
                ' The stored integer maps to EstadoContraccionE by the enum's numeric values, and
                ' unknown numbers fall back to None. The state is then applied at once, so the
                ' loaded layout shows immediately.
                Select Case Valor
                    Case 0
                        campoEstadoContraccion = EstadoContraccionE.None
                    Case 1
                        campoEstadoContraccion = EstadoContraccionE.TodoVisible
                    Case 2
                        campoEstadoContraccion = EstadoContraccionE.OcultoElTexto
                    Case 3
                        campoEstadoContraccion = EstadoContraccionE.OcultoTextoMasPorcentaje
                    Case Else
                        campoEstadoContraccion = EstadoContraccionE.None
                End Select
                ZMostrarEstadoContraccion = campoEstadoContraccion
            End Using
        Catch ex As Exception
            ' Any failure while reading is rethrown as a new Exception with a framed message,
            ' keeping the original as InnerException.
            Using writerStr As System.IO.StringWriter = New System.IO.StringWriter()
                writerStr.WriteLine("---")
                writerStr.WriteLine("Ocurrió durante el proceso de Lectura de datos de 'INI' ")
                writerStr.WriteLine(ex.Message)
                writerStr.WriteLine(" /Eof")
                writerStr.Flush()
                Throw New Exception(writerStr.ToString, ex)
            End Using
        End Try

    End Sub

    Public Sub GuardarDatosEnIni()
        Try
            Dim ficheroIni As String = System.IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim Seccion As String = MethodBase.GetCurrentMethod.DeclaringType.Name
            Using objetoIni = New Util.Ini.IniFile(ficheroIni)
                objetoIni.WriteValue(Seccion, "PermitirBusquedasRecursivasEnSubdirectorios", ObjOpcionesDeBusqueda.PermitirBusquedasRecursivasEnSubdirectorios)
                objetoIni.WriteValue(Seccion, "PermitirDirectoriosRaizDeUnidades", ObjOpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades)
                objetoIni.WriteValue(Seccion, "PermitirDirectoriosVacios", ObjOpcionesDeBusqueda.PermitirDirectoriosVacios)
                objetoIni.WriteValue(Seccion, "PermitirDirectoriosReadOnly", ObjOpcionesDeBusqueda.PermitirDirectoriosReadOnly)
                objetoIni.WriteValue(Seccion, "PermitirDirectoriosOcultos", ObjOpcionesDeBusqueda.PermitirDirectoriosOcultos)
                objetoIni.WriteValue(Seccion, "PermitirDirectoriosQueNoExistenEnDisco", ObjOpcionesDeBusqueda.PermitirDirectoriosQueNoExistenEnDisco)


                objetoIni.WriteValue(Seccion, "PermitirFicherosVacios", ObjOpcionesDeBusqueda.PermitirFicherosVacios)
                objetoIni.WriteValue(Seccion, "PermitirFicherosReadOnly", ObjOpcionesDeBusqueda.PermitirFicherosReadOnly)
                objetoIni.WriteValue(Seccion, "PermitirFicherosOcultos", ObjOpcionesDeBusqueda.PermitirFicherosOcultos)
                objetoIni.WriteValue(Seccion, "PermitirFicherosQueNoExistenEnDisco", ObjOpcionesDeBusqueda.PermitirFicherosQueNoExistenEnDisco)

                objetoIni.WriteValue(Seccion, "TamañoMaximo", ObjOpcionesDeBusqueda.TamañoMaximo)
                objetoIni.WriteValue(Seccion, "TamañoMinimo", ObjOpcionesDeBusqueda.TamañoMinimo)

                objetoIni.WriteValue(Seccion, "ControlOpenFolderText", ControlOpenFolder.ZText)

                ' Visibility is stored both as a number (Visible 0, Hidden 1, Collapsed 2) and as
                ' its name, so the file can be read by a person.
                Dim Valor As Integer = 0
                Select Case TextBoxInformes.Visibility
                    Case Visibility.Visible
                        Valor = 0
                    Case Visibility.Hidden
                        Valor = 1
                    Case Visibility.Collapsed
                        Valor = 2
                End Select

                objetoIni.WriteValue(Seccion, "VisibilityExpandedCollapsed", Valor)
                objetoIni.WriteValue(Seccion, "VisibilityExpandedCollapsedInfo", TextBoxInformes.Visibility.ToString)
                objetoIni.WriteValue(Seccion, "MemoryHeight", memoryHeight)
                objetoIni.WriteValue(Seccion, "MemoryWidth", memoryWidth)

                ' Uses the same encoding that LeerDatosDeIni decodes, from None as 0 up to
                ' OcultoTextoMasPorcentaje as 3.
                Select Case campoEstadoContraccion
                    Case EstadoContraccionE.None
                        Valor = 0
                    Case EstadoContraccionE.TodoVisible
                        Valor = 1
                    Case EstadoContraccionE.OcultoElTexto
                        Valor = 2
                    Case EstadoContraccionE.OcultoTextoMasPorcentaje
                        Valor = 3
                End Select
                objetoIni.WriteValue(Seccion, "EstadoContraccion", Valor)
                objetoIni.WriteValue(Seccion, "EstadoContraccionInfo", campoEstadoContraccion.ToString)

                ' Flush writes the values out before the object is disposed at End Using.
                objetoIni.Flush()
            End Using
        Catch ex As Exception
            ' Write failures are wrapped the same way as read failures, keeping the original
            ' exception as InnerException.
            Using writerStr As System.IO.StringWriter = New System.IO.StringWriter()
                writerStr.WriteLine("---")
                writerStr.WriteLine("Ocurrió durante el proceso de escritura de datos de 'INI' ")
                writerStr.WriteLine(ex.Message)
                writerStr.WriteLine(" /Eof")
                writerStr.Flush()
                Throw New Exception(writerStr.ToString, ex)
            End Using
        End Try
    End Sub


    ''' <summary>
    ''' These numeric values are the ones written to and read from the EstadoContraccion key of the
    ''' INI file.
    ''' </summary>
    Public Enum EstadoContraccionE
        None = 0
        TodoVisible = 1
        OcultoElTexto = 2
        OcultoTextoMasPorcentaje = 3
    End Enum

End Class
