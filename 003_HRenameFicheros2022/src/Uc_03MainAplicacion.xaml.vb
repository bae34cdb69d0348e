' Drives a WPF user control that renames files in bulk. Choosing a folder loads its files on a
' worker thread into OriginalColeccion, a search text filters them into RenameColeccion items, a
' replace text builds each item's new name, a validation pass rejects duplicate or already
' existing names, and Aceptar runs the rename on a worker thread and then rebuilds both
' collections from the results. The workers report through one shared Progress instance into the
' report text box, and Cancelar cancels whichever cancellation source is current. The Validar and
' Aceptar commands depend on two private flags that each step clears and only the step before them
' sets, so the steps must run in order: load, search, replace, validate, rename. A flag shared by
' four handlers keeps the two scroll viewers and the two list views in step.
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input

Imports Dll_Wpf_UC_Libreria_2020.Util.Numeros
Imports Dll_Wpf_UC_Libreria_2020.Util.Interfaces
Imports Dll_Wpf_UC_Libreria_2020.Util.Lanzar

#Region "CONTROlES DE MENSAJES Y NOTIFICACIONES"

Partial Public Class Uc_03MainAplicacion

#Region "  ZEVENTOS ZCONTROLES DE MENSAJES Y NOTIFICACIONES"


#Region "Eventos Botones"

    ''' <summary>
    ''' Registered once for the type with bubble routing, so the user control or any ancestor can
    ''' handle Aceptar, either through AddHandler or in XAML.
    ''' </summary>
    Private Shared ReadOnly ZBotonAceptarPulsadoEventArgs As RoutedEvent =
EventManager.RegisterRoutedEvent("ZBotonAceptarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_03MainAplicacion))
    ''' <summary>
    ''' Handlers are kept by the routed event system rather than in a delegate field, so the event
    ''' is raised through OnBotonAceptarPulsado, which routes it upward from this control.
    ''' </summary>
    Public Custom Event ZBotonAceptarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonAceptarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonAceptarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event
    ''' <summary>
    ''' Called by BotonAceptarCmd_Executed right after the rename is started, not after the rename
    ''' ends.
    ''' </summary>
    Protected Sub OnBotonAceptarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonAceptarPulsadoEventArgs))
    End Sub

    ''' <summary>
    ''' Same pattern as Aceptar. It is raised by BotonCloseCmd_Executed.
    ''' </summary>
    Private Shared ReadOnly ZBotonCancelarPulsadoEventArgs As RoutedEvent =
EventManager.RegisterRoutedEvent("ZBotonCancelarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_03MainAplicacion))
    Public Custom Event ZBotonCancelarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonCancelarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonCancelarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event
    Protected Sub OnBotonCancelarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonCancelarPulsadoEventArgs))
    End Sub

#End Region


#End Region

#Region "  Zobras Objetos privados a los Layer"

    ''' <summary>
    ''' Every FileInfo found in the loaded folder. It is rebuilt on each load and after a rename. It
    ''' is the pool the search text filters and the set of existing paths that validation checks new
    ''' names against.
    ''' </summary>
    Public Property ColeccionOriginaFI As OriginalColeccion
    ''' <summary>
    ''' The RenameItem objects in use: all files after a load, or the filtered ones after a search.
    ''' Each load and each search assigns a new instance, so a list has to be rebound to follow it.
    ''' </summary>
    Public Property ColeccionFicherosSeleccionados As RenameColeccion

#End Region

#Region "Zpropiedades"

#End Region

    ''' <summary>
    ''' Copied into each load worker and rename worker when the worker is created, so changing it
    ''' later does not affect a worker already running.
    ''' </summary>
    Public Property SeEscribeElLog As Boolean = False
#Region "Botn Recarga Fichero del Directorio  BotonRecargaFicherosCmd"
    ''' <summary>
    ''' Created while the control is constructed, so Progress(Of T) posts each Report to the
    ''' synchronization context captured at that moment. The lambda therefore runs on that context
    ''' even when Report is called from a thread-pool task. The load, copy, rename and update steps
    ''' all share this instance.
    ''' </summary>
    Private ReadOnly Progress As New Progress(Of PorcentajeRealizadoEventArgs)(
        Sub(percentaje As PorcentajeRealizadoEventArgs)
            'System.threading xaml cambia ESTE valor de Dentro de la tarea 
            '  aqui se suscribe
            ' hay que pasar el valor desde la tarea al control sin saber Qe control es
            ControlTextBoxInformesDelProceso.ZActualizaDatos(percentaje)
            CType(ControlTextBoxInformesDelProceso, Control).Focus()

        End Sub)
    ''' <summary>
    ''' Replaced with a new source at the start of each load and each rename. Cancelar cancels
    ''' whichever source is current, while a worker keeps the token it was given when it was
    ''' created.
    ''' </summary>
    Private SourceCancellationToken As New CancellationTokenSource
    Private TokenCancelacion As CancellationToken = SourceCancellationToken.Token

    ''' <summary>
    ''' Holds the most recent load. AccionCargarFicherosOriginalesTask compares its own worker with
    ''' this field after the Await, to learn whether a newer load has replaced it.
    ''' ActualizarEnColeccionOriginalNombresCambiadosAsync also reads this load's file count.
    ''' </summary>
    Private ObjCargaFicherosDelDirectorio As CargaFicherosDelDirectorioCQSTask
    Private ObjCargadorRenameFicheros As RenameFicherosSeleccionadosTask

#Region "Propiedades necesrias ... para el botn Aceptar.."

    ''' <summary>
    ''' Enables Aceptar. Only a validation that finds no clash sets it True. It is cleared by
    ''' loading, searching, replacing, validating and starting a rename.
    ''' </summary>
    Private Property BotonCambioNombresCanEjecute As Boolean = False
    ''' <summary>
    ''' Enables Validar. It is set True only when AccionCargaFicherosConTextoCambiarPor reaches its
    ''' end with names built, and cleared when a replace or a validation starts.
    ''' </summary>
    Private Property BotonValidarNuevosNombresCanEjecute As Boolean = False
    ''' <summary>
    ''' Read by BotonCancelarCmd_CanExecute. It is True only while a load or a rename runs.
    ''' </summary>
    Private Property BotonCancelarCanEjecute As Boolean = False


#End Region

#Region "Eventos Controles Open Folder"

    'Tipo 0 Hay que estar el control XAML defibido como AUTO para que cargue automaticamnet todoso
    'Sino se hace asi Hay que cargale manualmente TODOS en el Open folder y volcar lso datos
    Private Sub ControlOpenFolder_ZTextChanged(sender As Object, e As TextChangedEventArgs) Handles ControlOpenFolder.ZTextChanged

        ' Every change of the folder text starts a new load. A load still running for the previous
        ' text is cancelled by the new load itself.
        AccionCargarFicherosOriginalesTask()
        e.Handled = True

    End Sub

#End Region

#End Region

#Region "Eventos Botn Refrescar datos cargar fichero del directorio"

    ''' <summary>
    ''' Reloads the folder already chosen, first clearing the search box, the replace box, both
    ''' lists and the report.
    ''' </summary>
    Private Sub BotonRecargaFicherosCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ControlTextBoxViejo.ZClear()
        ControlTextBoxNuevo.ZClear()

        ListViewListaFicherosOriginales.ItemsSource = Nothing
        ListViewListaFicherosConNombreConvertido.ItemsSource = Nothing

        ' ItemsSource must be Nothing before Items.Clear, because WPF throws
        ' InvalidOperationException when Items is changed while ItemsSource is set.
        ListViewListaFicherosOriginales.Items.Clear()
        ListViewListaFicherosConNombreConvertido.Items.Clear()

        ControlTextBoxInformesDelProceso.ZClear()

        ListViewListaFicherosOriginales.ItemsSource = Nothing
        ListViewListaFicherosConNombreConvertido.ItemsSource = Nothing
        ListViewListaFicherosConNombreConvertido.DataContext = Nothing
        AccionCargarFicherosOriginalesTask()
        e.Handled = True

    End Sub
    Private Sub BotonRecargaFicherosCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Enabled whenever the folder box holds non-blank text. Whether the folder really exists
        ' is found out only by the load.
        e.CanExecute = Not String.IsNullOrWhiteSpace(ControlOpenFolder.ZText)
        e.Handled = True
    End Sub


#Region "AccionCargarFicherosOriginalesTask"
    ''' <summary>
    ''' Loads the folder in three stages. On the UI thread it resets state and creates the worker
    ''' with a fresh token. On a thread-pool thread the worker's ExecuteTrabajo runs. Back on the UI
    ''' thread it reads the worker's TaskStatus and, on success, copies the files into the two
    ''' collections. As an Async Sub it returns to its caller at the Await, so callers cannot wait
    ''' for it. Two calls can overlap when the folder text changes during a load.
    ''' </summary>
    Private Async Sub AccionCargarFicherosOriginalesTask()
        ' This call's own load. A later call replaces the shared field, and this one then stops.
        Dim estaCarga As CargaFicherosDelDirectorioCQSTask = Nothing
        Try
            BotonCambioNombresCanEjecute = False
            ListViewListaFicherosOriginales.ItemsSource = Nothing
            ListViewListaFicherosConNombreConvertido.ItemsSource = Nothing

            ' A blank folder text ends the load here, with both lists already unbound. The Finally
            ' block then clears Cancelar only if no load object exists yet, because estaCarga is
            ' still Nothing.
            If String.IsNullOrWhiteSpace(ControlOpenFolder.ZText) Then
                ControlTextBoxInformesDelProceso.ZWriteEntryInfo(" Falta el directorio")
                Exit Sub
            End If

            ' Constructing a DirectoryInfo does not check that the folder exists. A path with
            ' invalid characters throws here and is handled by the Catch below.
            Dim directorioDI As New DirectoryInfo(ControlOpenFolder.ZText)
            ' New empty collections are made before the worker runs and are filled only on
            ' success. After a failed or cancelled load both are empty rather than still holding
            ' the previous folder's files.
            ColeccionOriginaFI = New OriginalColeccion
            ColeccionFicherosSeleccionados = New RenameColeccion
            ' A load still running for an earlier folder text is cancelled. A fresh source is made
            ' for each run, so a token cancelled in an earlier run does not cancel this one.
            If ObjCargaFicherosDelDirectorio IsNot Nothing AndAlso ObjCargaFicherosDelDirectorio.IsBusy Then SourceCancellationToken.Cancel()
            SourceCancellationToken = New CancellationTokenSource
            TokenCancelacion = SourceCancellationToken.Token
            BotonCancelarCanEjecute = True

            ControlTextBoxInformesDelProceso.ZWriteEntryInfo(" Iniciando el proceso....  Espera")
            ObjCargaFicherosDelDirectorio = New CargaFicherosDelDirectorioCQSTask(directorioDI) With {.Progress = Progress, .TokenCancelacion = TokenCancelacion, .SeEscribeElLog = Me.SeEscribeElLog}
            estaCarga = ObjCargaFicherosDelDirectorio

            ' The Await resumes on the UI thread, so the code after it may touch controls. The
            ' lambda returns the captured estaCarga rather than the field, so the identity check
            ' below compares this run's worker with whichever load is current now.
            Dim resultadoCarga As CargaFicherosDelDirectorioCQSTask = Await Task.Run(Function()
                                                                                         estaCarga.ExecuteTrabajo()
                                                                                         Return estaCarga
                                                                                     End Function)
            ' A later load has taken the shared fields and reports its own result.
            If resultadoCarga IsNot ObjCargaFicherosDelDirectorio Then Exit Sub

            ' TaskStatus is a property of the worker, not of the Task.Run task. Each branch turns
            ' the worker's outcome into a report message.
            Select Case ObjCargaFicherosDelDirectorio.TaskStatus
                Case TaskStatus.RanToCompletion
                    ControlTextBoxInformesDelProceso.ZWriteEntryInfo("[Busca ficheros] ¡¡ Hecho!!")
                    ControlTextBoxInformesDelProceso.ZPonerElCursorAlFinalDelTexto()
                    ' A completed read can still carry a failed validation. In that case its
                    ' ErrorContent text replaces the report, the lists stay unbound and the
                    ' collections stay empty.
                    If Not CType(ObjCargaFicherosDelDirectorio, ImplementacionValidationResult).IsValid Then
                        ControlTextBoxInformesDelProceso.ZTextoInformes = CType(ObjCargaFicherosDelDirectorio, ImplementacionValidationResult).ResultadoValidacion.ErrorContent.ToString
                    Else
                        ' The copy runs on a thread-pool thread while Wait blocks the UI thread
                        ' until it ends. Progress posts its callbacks, so the report updates queue
                        ' up and appear only after Wait returns. The list is bound only after the
                        ' copy, so it does not observe the additions made from the other thread.
                        Dim tareaCopia As Task = Task.Run(Sub() CargaFicherosLeidosEnColeccionFicherosSeleccionadosAsync(Progress))
                        tareaCopia.Wait()
                        ListViewListaFicherosOriginales.ItemsSource = Me.ColeccionFicherosSeleccionados
                        ListViewListaFicherosConNombreConvertido.ItemsSource = Nothing
                        ListViewListaFicherosConNombreConvertido.DataContext = Nothing
                        ' On success the report is cleared and then set to the ErrorContent text
                        ' of the worker's validation result.
                        ControlTextBoxInformesDelProceso.ZClear()
                        ControlTextBoxInformesDelProceso.ZTextoInformes = CType(ObjCargaFicherosDelDirectorio, ImplementacionValidationResult).ResultadoValidacion.ErrorContent.ToString
                        ControlTextBoxInformesDelProceso.ZPonerElCursorAlFinalDelTexto()
                    End If

                Case TaskStatus.Faulted
                    ' A faulted load that counted no files is treated as an empty folder and only
                    ' produces a warning. Any other fault passes the validation text to
                    ' WpfLanzarNotepad.MostarTextoToNotePad.
                    If Not (ObjCargaFicherosDelDirectorio.CountFicherosDirectorio > 0) Then
                        ControlTextBoxInformesDelProceso.ZWriteEntryWarning("No se ha encontrado ningún fichero en el directorio")
                        ControlTextBoxInformesDelProceso.ZPonerElCursorAlFinalDelTexto()
                    Else
                        ControlTextBoxInformesDelProceso.ZWriteEntryError("Error no controlado")
                        ControlTextBoxInformesDelProceso.ZPonerElCursorAlFinalDelTexto()
                        WpfLanzarNotepad.MostarTextoToNotePad(CType(ObjCargaFicherosDelDirectorio, ImplementacionValidationResult).ResultadoValidacion.ErrorContent.ToString)
                    End If

                Case TaskStatus.Canceled
                    ControlTextBoxInformesDelProceso.ZWriteEntryWarning("Cancelado por el usuario")
                    ControlTextBoxInformesDelProceso.ZPonerElCursorAlFinalDelTexto()

                ' Any other status, such as Created, Running or a waiting state, is treated as the
                ' worker not having updated TaskStatus. The message names the module, the type and
                ' the method, and it is thrown so that the Catch below shows it and logs it.
                Case Else
                    Dim mensajeError As String
                    Using sw As New StringWriter(CultureInfo.CurrentCulture)
                        sw.WriteLine("----")
                        sw.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                        sw.WriteLine("Problema detectado: ")
                        sw.WriteLine("El proceso Task no actualiza correctamente la variable TaskStatus")
                        sw.WriteLine("Valor recibido: [{0}]", ObjCargaFicherosDelDirectorio.TaskStatus)
                        sw.WriteLine("-------------")
                        sw.WriteLine("/ Eof")
                        sw.Flush()
                        mensajeError = sw.ToString
                    End Using
                    Throw New Exception(mensajeError)
            End Select

            ' Reached after every handled status except the thrown one. A superseded run has
            ' already left before this line.
            SourceCancellationToken.Dispose()

        Catch ex As Exception
            WpfLanzarNotepad.MostarTextoToNotePad(ex.Message)
            My.Application.WriteEntryError(ex.ToString)
        Finally
            ' Cancelar stays enabled while a later load still runs.
            If estaCarga Is ObjCargaFicherosDelDirectorio Then BotonCancelarCanEjecute = False
        End Try
    End Sub

    ''' <summary>
    ''' Si el proceso de Tarea y Await,,, en el proceso hay que coger el estado
    ''' </summary>
    Private Sub CargaFicherosLeidosEnColeccionFicherosSeleccionadosAsync(ByRef localProgress As IProgress(Of PorcentajeRealizadoEventArgs))

        ' Runs on a thread-pool thread, started by AccionCargarFicherosOriginalesTask. It reads
        ' the loaded files from the current load object and appends each one to
        ' ColeccionOriginaFI, and also, wrapped in a new RenameItem, to
        ' ColeccionFicherosSeleccionados, so both collections hold the same files in the same
        ' order. One progress object is created with 0, the file count and empty text, and
        ' ValorParcial rises by one per file, so for 40 files it ends at 40.
        Dim percent As New PorcentajeRealizadoEventArgs(0, ObjCargaFicherosDelDirectorio.ColeccionObservableFicherosDelDirectorioFI.Count, String.Empty)

        For Each fichero As FileInfo In ObjCargaFicherosDelDirectorio.ColeccionObservableFicherosDelDirectorioFI

            ' With no progress sink the counter stays at 0 and only the copying happens.
            If localProgress IsNot Nothing Then
                percent.ValorParcial += 1
                percent.Identificador = $"Copiado: [{fichero.Name}]"
                localProgress.Report(percent)
            End If

            Me.ColeccionOriginaFI.Add(fichero)
            Me.ColeccionFicherosSeleccionados.Add(New RenameItem(fichero))

        Next

    End Sub

    ''' <summary>
    ''' Each change of the search text filters again from the loaded files and rebuilds the new
    ''' names.
    ''' </summary>
    Private Sub ControlTextBoxViejo_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlTextBoxViejo.ZValueChanged
        AccionCargaFicherosConTextoBuscar()
        e.Handled = True
    End Sub
    Private Sub ControlOpenFolder_ZBotonBorrarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlOpenFolder.ZBotonBorrarPulsado
        ' The folder box's clear button empties every input, both lists and the report.
        ZClear()
        e.Handled = True
    End Sub

#End Region
#End Region

#Region "Carga ficheros con texto buscar"
    ''' <summary>
    ''' Builds ColeccionFicherosSeleccionados from ColeccionOriginaFI: every file when the search
    ''' text is blank, otherwise only the files whose name without extension contains that text.
    ''' String.Contains is ordinal and case-sensitive, so for the search abc the file abc_01.txt is
    ''' kept while ABC_02.txt and x.abc are not. It then calls
    ''' AccionCargaFicherosConTextoCambiarPor, so every new search also rebuilds the new names.
    ''' </summary>
    Private Sub AccionCargaFicherosConTextoBuscar()

        ' ColeccionOriginaFI is Nothing until the first load creates it. The report box is tested
        ' for Nothing before use in both guards.
        If ColeccionOriginaFI Is Nothing Then
            If ControlTextBoxInformesDelProceso IsNot Nothing Then
                ControlTextBoxInformesDelProceso.ZTextoInformes = "No hay ningún fichero inicial (Original del directorio)"
            End If
            Exit Sub
        End If


        If ColeccionOriginaFI.Count = 0 Then

            If ControlTextBoxInformesDelProceso IsNot Nothing Then
                ControlTextBoxInformesDelProceso.ZTextoInformes = "El directorio no tienen ningún fichero"
            End If

            Exit Sub
        End If

        BotonCambioNombresCanEjecute = False
        ' A fresh collection is made each time, so items from an earlier search are dropped,
        ' together with their new names and validity marks.
        ColeccionFicherosSeleccionados = New RenameColeccion
        Dim contenidoTextoBuscar As String = ControlTextBoxViejo.ZText

        If String.IsNullOrWhiteSpace(contenidoTextoBuscar) Then

            For Each Objfi As FileInfo In ColeccionOriginaFI
                Dim ObjRenameItem As New RenameItem(Objfi)
                Me.ColeccionFicherosSeleccionados.Add(ObjRenameItem)
            Next

        Else

            For Each Objfi As FileInfo In ColeccionOriginaFI
                Dim nombreCortoSinExtension As String = Path.GetFileNameWithoutExtension(Objfi.Name)
                If nombreCortoSinExtension.Contains(contenidoTextoBuscar) Then
                    Dim ObjRenameItem As New RenameItem(Objfi)
                    Me.ColeccionFicherosSeleccionados.Add(ObjRenameItem)
                End If
            Next

        End If

        ListViewListaFicherosOriginales.ItemsSource = Me.ColeccionFicherosSeleccionados
        ' No hay nombre nuevo y por tanto no hay lista que mostrar
        ListViewListaFicherosConNombreConvertido.ItemsSource = Nothing
        ListViewListaFicherosConNombreConvertido.DataContext = Nothing

        ' When the search text is blank, this summary is overwritten at once, because the chained
        ' replace step then writes its own problem report.
        Using sw As New StringWriter
            sw.WriteLine("Finalizada (sin problemas) la búsqueda de ficheros ")
            sw.WriteLine("Hay [{0}] ficheros en el directorio [{1}] ", Me.ColeccionOriginaFI.Count, Me.ControlOpenFolder.ZText)
            sw.WriteLine("La palabra a [ Buscar ({0}) ] se ha encontrado en [{1}] ficheros", contenidoTextoBuscar, Me.ColeccionFicherosSeleccionados.Count)
            sw.Flush()
            ControlTextBoxInformesDelProceso.ZTextoInformes = sw.ToString
        End Using

        AccionCargaFicherosConTextoCambiarPor()
    End Sub

    Private Sub ControlTextBoxNuevo_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlTextBoxNuevo.ZValueChanged
        Me.AccionCargaFicherosConTextoCambiarPor()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Builds the new name of every selected item from the current search and replace texts. The
    ''' collection is rebuilt with the same items in the same order, and both lists are bound to
    ''' that one collection, so the original list and the converted list show the same items row for
    ''' row. A blank replacement is allowed and is reported as deleting the search text. Validar is
    ''' enabled only when this method reaches its end.
    ''' </summary>
    Private Sub AccionCargaFicherosConTextoCambiarPor()

        BotonCambioNombresCanEjecute = False
        BotonValidarNuevosNombresCanEjecute = False
        ' Nothing only before the first load. After any load it is an existing collection, though
        ' it may be empty.
        If Me.ColeccionFicherosSeleccionados Is Nothing Then
            If ControlTextBoxInformesDelProceso IsNot Nothing Then
                ControlTextBoxInformesDelProceso.ZTextoInformes = "No hay ningún fichero inicial (Original del directorio)"
            End If
            Exit Sub
        End If

        Dim ContenidoTextoBuscar As String = ControlTextBoxViejo.ZText

        ' Only a blank search text stops the replace step; a blank replacement does not.
        If String.IsNullOrWhiteSpace(ContenidoTextoBuscar) Then
            Using sw As New StringWriter
                sw.WriteLine("PROBLEMAS")
                sw.WriteLine("Hay [{0}] ficheros en el directorio [{1}] ", Me.ColeccionOriginaFI.Count, Me.ControlOpenFolder.ZText)
                sw.WriteLine("La cadena a buscar no existe (Valor Empty)")
                sw.Flush()
                ControlTextBoxInformesDelProceso.ZTextoInformes = sw.ToString
            End Using

            Exit Sub
        End If

        ' An empty selection means the search text matched none of the loaded files.
        If Me.ColeccionFicherosSeleccionados.Count = 0 Then
            Using sw As New StringWriter
                sw.WriteLine("PROBLEMAS")
                sw.WriteLine("Hay [{0}] ficheros en el directorio [{1}] ", Me.ColeccionOriginaFI.Count, Me.ControlOpenFolder.ZText)

                sw.WriteLine("La palabra a [ Buscar ({0}) ] No ha encontrado", ContenidoTextoBuscar)
                sw.WriteLine("La lista de fichero seleccionados esta vacía")
                sw.Flush()
                ControlTextBoxInformesDelProceso.ZTextoInformes = sw.ToString
            End Using
            Exit Sub
        End If

        Dim contenidoCambiarPor As String = ControlTextBoxNuevo.ZText
        Dim TempcoleccionFicherosSeleccionados As New RenameColeccion

        ' GenerarElNombreDeFicheroNuevo is called on each item before the item goes into the
        ' temporary collection, which is then copied back in the same order.
        For Each Objfi As RenameItem In Me.ColeccionFicherosSeleccionados
            Objfi.GenerarElNombreDeFicheroNuevo(ContenidoTextoBuscar, contenidoCambiarPor)
            TempcoleccionFicherosSeleccionados.Add(Objfi)
        Next
        Me.ColeccionFicherosSeleccionados.Clear()
        For Each objfi As RenameItem In TempcoleccionFicherosSeleccionados
            Me.ColeccionFicherosSeleccionados.Add(objfi)
        Next
        ' Both lists are bound to the same instance. The selection handlers below rely on this to
        ' select the matching row in the other list.
        ListViewListaFicherosOriginales.ItemsSource = Me.ColeccionFicherosSeleccionados
        ListViewListaFicherosConNombreConvertido.ItemsSource = Me.ColeccionFicherosSeleccionados

        Using sw As New StringWriter
            sw.WriteLine("Finalizada (sin problemas) la búsqueda de ficheros ")
            sw.WriteLine("Hay [{0}] ficheros en el directorio [{1}] ", Me.ColeccionOriginaFI.Count, Me.ControlOpenFolder.ZText)

            If String.IsNullOrWhiteSpace(contenidoCambiarPor) Then
                sw.WriteLine("Los caracteres [{0}] se han borrado del nombre (del fichero) en [{1}] ficheros", ContenidoTextoBuscar, Me.ColeccionFicherosSeleccionados.Count)
            Else
                sw.WriteLine("Los caracteres [{0}] se han reemplazado por [{1}] en [{2}] ficheros", ContenidoTextoBuscar, contenidoCambiarPor, Me.ColeccionFicherosSeleccionados.Count)
            End If
            sw.Flush()
            ControlTextBoxInformesDelProceso.ZTextoInformes = sw.ToString
        End Using
        ' Si se cambia el contenido de CambiarPor BotonValidarNombres puede pulsarse
        Me.BotonValidarNuevosNombresCanEjecute = True
    End Sub

#End Region

#Region "Botn Validar FicherosNuevos BotonValidarNuevosNombresFicheroCmd"

    Private Sub BotonValidarNuevosNombresFicheroCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.AccionValidarNuevosNombresDeFichero()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Validar needs both the flag from the replace step and the collection's IsUnNombreValido. The
    ''' flag is checked first, and it is only ever set after ColeccionFicherosSeleccionados exists.
    ''' </summary>
    Private Sub BotonValidarNuevosNombresFicheroCmd_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        ' No hay nada seleccionado
        If Not Me.BotonValidarNuevosNombresCanEjecute Then
            e.CanExecute = False
            e.Handled = True
            Exit Sub
        End If
        ' Se han validado una cantidad de ficheros SI son NO... son validos damos paso a nombres Mayor incluso que 0
        If Not Me.ColeccionFicherosSeleccionados.IsUnNombreValido Then
            e.CanExecute = False
            e.Handled = True
            Exit Sub
        End If
        e.CanExecute = True
        e.Handled = True
        Exit Sub
    End Sub
    ''' <summary>
    ''' Checks the new names in two passes and returns True only when both pass; the second pass
    ''' runs only if the first found nothing. Pass one compares every new name with every other new
    ''' name. Pass two compares every new full path with every existing file's full path. Each
    ''' clashing item is marked invalid, the collection is rebuilt with the same items, and Aceptar
    ''' is enabled with the result. Both flags are cleared first, so Validar needs another replace
    ''' before it can run again.
    ''' </summary>
    Private Function AccionValidarNuevosNombresDeFichero() As Boolean

        ' Permitimos cambiar el nombre de los ficheros
        Me.BotonCambioNombresCanEjecute = False
        '   Si da problema no puede validar TODO hay que realizarr mas validaciones
        Me.BotonValidarNuevosNombresCanEjecute = False

        ' Any missing or empty collection returns False with Aceptar disabled and no report
        ' written.
        If Me.ColeccionOriginaFI Is Nothing Then
            Return False
        End If
        If Me.ColeccionOriginaFI.Count <= 0 Then
            Return False
        End If
        If Me.ColeccionFicherosSeleccionados Is Nothing Then
            Return False
        End If
        If Me.ColeccionFicherosSeleccionados.Count <= 0 Then
            Return False
        End If

        ' vamos a crear una coleccion temporal y en la misma donde hay que cambiar el estado
        ' de la propiedad IsValidNewFile  "es un nombre valido para la propiedad del fichero
        Dim TempcoleccionFicherosSeleccionados = New RenameColeccion

        Dim IsValidNamesNewFiles As Boolean = True

        ' Vemos que no haya dos nombres del fichero nuevo duplicado
        If IsValidNamesNewFiles Then
            Dim contadorError As Integer = 0

            ' Contador veces que se repite un nombre de fichero nuevo para ponerlo en grid
            ' Recorremos las lista de ficheros original (Está validado que ColeccionOriginaFI.count<>0
            ' Y recorremos la Lista de ficheros Renombrados y nos miramos si hay algun nombre repetido
            ' En ese Caso No cumple la primera validación y hay que decirlo en el Error
            ' Ya encontrado un ficheros duplicado
            ' Ponemos IsValidNamesNewFiles no se pueden validad TODOS los nombres
            ' y cambiamos el icono de BotonValidarNuevosNombres= False para que no pueda validarlo de nuevos
            For indexFiFilesSeleccionado As Integer = 0 To Me.ColeccionFicherosSeleccionados.Count - 1
                ' Every ordered pair is compared, so contadorError counts pairs rather than files:
                ' two items with the same new name give 2, and three give 6. Both sides are
                ' upper-cased first, so names that differ only in letter case clash.
                Dim RenameItem1 As RenameItem = Me.ColeccionFicherosSeleccionados.Item(indexFiFilesSeleccionado)

                For indexFiFilesSeleccionado2 As Integer = 0 To Me.ColeccionFicherosSeleccionados.Count - 1
                    If indexFiFilesSeleccionado = indexFiFilesSeleccionado2 Then
                        Continue For
                    End If
                    Dim RenameItem2 As RenameItem = Me.ColeccionFicherosSeleccionados.Item(indexFiFilesSeleccionado2)

                    If String.Equals(RenameItem1.FicheroGeneradoNuevoNF.GetFileNameWithoutExtension.ToUpper, RenameItem2.FicheroGeneradoNuevoNF.GetFileNameWithoutExtension.ToUpper) Then
                        ' Hay que poner el filtro por renameItem Validados/no validados
                        ' Hay que informar que hay problemas
                        RenameItem1.IsUnNombreValido = False
                        IsValidNamesNewFiles = False

                        contadorError += 1
                    End If
                Next
                ' Every item is added whether or not it clashed, so the rebuilt collection keeps
                ' all the items in their order.
                TempcoleccionFicherosSeleccionados.Add(RenameItem1)
            Next
            Me.ColeccionFicherosSeleccionados.Clear()
            ' Actulizamos los el renameItem segun las condiciones validada Clear-copy-set datacontex
            For Each ObjRenameItem As RenameItem In TempcoleccionFicherosSeleccionados
                Me.ColeccionFicherosSeleccionados.Add(ObjRenameItem)

            Next

            If IsValidNamesNewFiles = False Then
                Using sw As New StringWriter
                    sw.WriteLine("PROBLEMAS en la validación de nombres")
                    sw.WriteLine("Hay nombres nuevos duplicados")
                    sw.WriteLine("Hay [{0}] ficheros [Nuevos] con este problema ", contadorError)

                    sw.Flush()
                    ControlTextBoxInformesDelProceso.ZTextoInformes = sw.ToString
                End Using
            End If


        End If

        ' Debe cumplirse TODO para elimnar el error
        ' NO puede hab que tenga un Nombre Nuevo  Iguales al nombre existente
        ' pero que se ha decido NO cambiar (tiene la prioppiedad de ser NO valida)
        If IsValidNamesNewFiles Then
            ' Runs only when pass one found no duplicates. Each selected item comes from
            ' ColeccionOriginaFI, so an item whose new full path equals its own original path also
            ' clashes here. The upper-case comparison makes a name that differs from an existing
            ' file only by letter case a clash as well.
            TempcoleccionFicherosSeleccionados.Clear()
            Dim contadorError As Integer = 0

            For indexFiFilesSeleccionado As Integer = 0 To Me.ColeccionFicherosSeleccionados.Count - 1

                Dim RenameItem1 As RenameItem = Me.ColeccionFicherosSeleccionados.Item(indexFiFilesSeleccionado)

                ' Recorremos la coleccion Original de ficheros existentes en el directorio
                Dim NEWFullNameFIupper As String = RenameItem1.FicheroGeneradoNuevoNF.FullName
                NEWFullNameFIupper = NEWFullNameFIupper.ToUpper
                For indexFiOriginalFI As Integer = 0 To ColeccionOriginaFI.Count - 1
                    'si todos los nombres son iguales Error

                    Dim FicheroOriginalFI As FileInfo = Me.ColeccionOriginaFI.Item(indexFiOriginalFI)
                    ' hay que ponerlos en Mayusculas o minusculas
                    Dim OLDFullNameFIupper As String = FicheroOriginalFI.FullName
                    OLDFullNameFIupper = OLDFullNameFIupper.ToUpper
                    If String.Equals(NEWFullNameFIupper, OLDFullNameFIupper) Then
                        ' hay que PONER EL renameitem a invalido
                        RenameItem1.IsUnNombreValido = False
                        IsValidNamesNewFiles = False
                        contadorError += 1
                    End If

                Next
                TempcoleccionFicherosSeleccionados.Add(RenameItem1)

            Next

            Me.ColeccionFicherosSeleccionados.Clear()
            ' Carga de nuevo con los datos de la coleccion Se Actualiza el Control a La coleccion y el datacontex
            For Each objfi As RenameItem In TempcoleccionFicherosSeleccionados
                Me.ColeccionFicherosSeleccionados.Add(objfi)
            Next

            If IsValidNamesNewFiles = False Then
                Using sw As New StringWriter
                    sw.WriteLine("PROBLEMAS en la validación de nombres")
                    sw.WriteLine("Hay nombres nuevos que coinciden con nombres ya existentes en el directorio")
                    sw.WriteLine("Hay [{0}] ficheros [Nuevos] con este problema ", contadorError)
                    sw.Flush()
                    ControlTextBoxInformesDelProceso.ZTextoInformes = sw.ToString
                End Using
            End If

        End If

        ListViewListaFicherosOriginales.ItemsSource = Me.ColeccionFicherosSeleccionados
        ListViewListaFicherosConNombreConvertido.ItemsSource = Me.ColeccionFicherosSeleccionados

        ' SI CUANDO SE LLAMA ESTE PROCESO NO EXISTE PROBLEMA Y LA VALIDACION ES TRUE
        ' el sistema habilita que se pueda pulsar el botón de PROCESAR EL CAMBIO DE  NOMBRE DE FICHEROS
        Me.BotonCambioNombresCanEjecute = IsValidNamesNewFiles

        Return IsValidNamesNewFiles
    End Function


#End Region

#Region "Botn Aceptar BotonAceptarCmd"

    ''' <summary>
    ''' AccionProcesoCambioNombresTask is an Async Sub and returns at its first Await, so
    ''' ZBotonAceptarPulsado is raised while the rename is still running on a worker thread. A
    ''' handler of that event cannot rely on the files having been renamed yet.
    ''' </summary>
    Private Sub BotonAceptarCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        AccionProcesoCambioNombresTask()
        Me.OnBotonAceptarPulsado()

        e.Handled = True
    End Sub

    Private Sub BotonAceptarCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' No hay nada seleccionado
        e.CanExecute = Me.BotonCambioNombresCanEjecute

        e.Handled = True
    End Sub

#Region "Accion ProcesoCambioNombres TASK"
    ''' <summary>
    ''' Renames the selected files on a thread-pool thread, then rebuilds both collections from the
    ''' result. A new cancellation source is made without cancelling the old one, and Cancelar is
    ''' enabled for the run. The worker is given ColeccionFicherosSeleccionados itself, the items
    ''' checked by the last validation. Clearing the Aceptar flag first makes its CanExecute return
    ''' False during the run, unless a validation sets the flag again. No identity check is made,
    ''' unlike in the load.
    ''' </summary>
    Private Async Sub AccionProcesoCambioNombresTask()
        Me.BotonCambioNombresCanEjecute = False
        Try
            SourceCancellationToken = New CancellationTokenSource
            TokenCancelacion = SourceCancellationToken.Token
            BotonCancelarCanEjecute = True

            ControlTextBoxInformesDelProceso.ZWriteEntryInfo(" Iniciando el proceso....  Espera")

            If Not CType(ControlTextBoxInformesDelProceso, Control).Focus Then
                CType(ControlTextBoxInformesDelProceso, Control).Focus()
            End If

            ObjCargadorRenameFicheros = New RenameFicherosSeleccionadosTask(ColeccionFicherosSeleccionados)
            ObjCargadorRenameFicheros.Progress = Progress
            ObjCargadorRenameFicheros.TokenCancelacion = TokenCancelacion
            ObjCargadorRenameFicheros.SeEscribeElLog = Me.SeEscribeElLog

            Dim resultadoRename As RenameFicherosSeleccionadosTask = Await Task.Run(Function()
                                                                                       ObjCargadorRenameFicheros.ExecuteTrabajo()
                                                                                       Return ObjCargadorRenameFicheros
                                                                                   End Function)

            ' The worker's own TaskStatus decides the outcome, as in the load.
            Select Case ObjCargadorRenameFicheros.TaskStatus
                Case TaskStatus.RanToCompletion
                    ControlTextBoxInformesDelProceso.ZWriteEntryInfo("[Cambio de nombres] ¡¡ Hecho!!")
                    ControlTextBoxInformesDelProceso.ZPonerElCursorAlFinalDelTexto()
                    ListViewListaFicherosOriginales.ItemsSource = Nothing
                    ListViewListaFicherosConNombreConvertido.ItemsSource = Nothing
                    ListViewListaFicherosConNombreConvertido.DataContext = Nothing

                    ' Runs on the UI thread. It replaces each renamed file in ColeccionOriginaFI
                    ' with its new FileInfo and rebuilds the selection as plain items, one per
                    ' file. The search and replace boxes are then cleared and only the original
                    ' list is bound, so the next search starts from the updated collection.
                    ActualizarEnColeccionOriginalNombresCambiadosAsync(Progress, ColeccionFicherosSeleccionados)
                    ControlTextBoxViejo.ZClear()
                    ControlTextBoxNuevo.ZClear()
                    ListViewListaFicherosOriginales.ItemsSource = Me.ColeccionFicherosSeleccionados
                    ListViewListaFicherosConNombreConvertido.ItemsSource = Nothing
                    ListViewListaFicherosConNombreConvertido.DataContext = Nothing

                Case TaskStatus.Faulted
                    ' A faulted run with no selected items is reported as an empty folder; in any
                    ' other fault the validation text is shown.
                    If ObjCargadorRenameFicheros.ColeccionFicherosSeleccionados.Count = 0 Then
                        ControlTextBoxInformesDelProceso.ZWriteEntryWarning("No se ha encontrado ningún fichero en el directorio")
                        ControlTextBoxInformesDelProceso.ZPonerElCursorAlFinalDelTexto()
                    Else
                        ControlTextBoxInformesDelProceso.ZWriteEntryError("Error no controlado")
                        ControlTextBoxInformesDelProceso.ZPonerElCursorAlFinalDelTexto()
                        WpfLanzarNotepad.MostarTextoToNotePad(CType(ObjCargadorRenameFicheros, ImplementacionValidationResult).ResultadoValidacion.ErrorContent.ToString)
                    End If

                Case TaskStatus.Canceled
                    ControlTextBoxInformesDelProceso.ZWriteEntryWarning("Cancelado por el usuario")
                    ControlTextBoxInformesDelProceso.ZPonerElCursorAlFinalDelTexto()

                ' Same guard as in the load: any other status is thrown and caught below. That
                ' Catch shows only the message and, unlike the load's, writes nothing to the
                ' application log.
                Case Else
                    Dim mensajeError As String
                    Using sw As New StringWriter(CultureInfo.CurrentCulture)
                        sw.WriteLine("----")
                        sw.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                        sw.WriteLine("Problema detectado: ")
                        sw.WriteLine("El proceso Task no actualiza correctamente la variable TaskStatus")
                        sw.WriteLine("Valor recibido: [{0}]", ObjCargadorRenameFicheros.TaskStatus)
                        sw.WriteLine("-------------")
                        sw.WriteLine("/ Eof")
                        sw.Flush()
                        mensajeError = sw.ToString
                    End Using
                    Throw New Exception(mensajeError)
            End Select

            SourceCancellationToken.Dispose()

        Catch ex As Exception
            WpfLanzarNotepad.MostarTextoToNotePad(ex.Message)
        Finally
            ' Cancelar is cleared here without the identity check that the load uses.
            BotonCancelarCanEjecute = False
        End Try
    End Sub
#End Region

#Region "Accion ProcesoCambioNombres SINCRONO"
    ''' <summary>
    ''' Synchronous form of the rename. ExecuteTrabajo runs on the calling thread with the token
    ''' from the last load or rename rather than a fresh one, and the result is applied without
    ''' reading TaskStatus. Any exception only has its message shown.
    ''' </summary>
    Private Sub AccionProcesoCambioNombresSincrono()
        Me.BotonCambioNombresCanEjecute = False
        ' La tarea tiene que cambiar el valor de la colección es muy importante
        Try
            ControlTextBoxInformesDelProceso.ZWriteEntryInfo(" Iniciando el proceso....  Espera")

            If Not CType(ControlTextBoxInformesDelProceso, Control).Focus Then
                CType(ControlTextBoxInformesDelProceso, Control).Focus()
            End If
            ObjCargadorRenameFicheros = New RenameFicherosSeleccionadosTask(ColeccionFicherosSeleccionados) With {.Progress = Progress, .TokenCancelacion = TokenCancelacion, .SeEscribeElLog = Me.SeEscribeElLog}
            ObjCargadorRenameFicheros.ExecuteTrabajo()

            Dim ColeccionOriginalFIModificada As New OriginalColeccion
            ListViewListaFicherosOriginales.ItemsSource = Nothing
            ListViewListaFicherosConNombreConvertido.ItemsSource = Nothing
            ListViewListaFicherosConNombreConvertido.DataContext = Nothing

            ActualizarEnColeccionOriginalNombresCambiadosAsync(Progress, ColeccionFicherosSeleccionados)
            ListViewListaFicherosOriginales.ItemsSource = Me.ColeccionFicherosSeleccionados
            ListViewListaFicherosConNombreConvertido.ItemsSource = Nothing
            ListViewListaFicherosConNombreConvertido.DataContext = Nothing

        Catch ex As Exception

            WpfLanzarNotepad.MostarTextoToNotePad(ex.Message)

        End Try

    End Sub

#Region "Accion ActualizarEnColeccionOriginalNombresCambiados  SINCRONA"
    ''' <summary>
    ''' Despite its name this method is synchronous and is called on the UI thread after a rename.
    ''' For each file in ColeccionOriginaFI it looks for a selected item whose old full path
    ''' matches, ignoring case. When one is found, that item's new FileInfo takes the file's place;
    ''' otherwise the file is kept. Both collections are then cleared and refilled in the original
    ''' order, each file wrapped in a new RenameItem. For example, originals a_x.txt and b.txt, with
    ''' a_x renamed to a_y, give a_y.txt and b.txt.
    ''' </summary>
    Private Sub ActualizarEnColeccionOriginalNombresCambiadosAsync(ByRef localProgress As IProgress(Of PorcentajeRealizadoEventArgs), ByRef ColeccionFicherosSeleccionados As RenameColeccion)

        ' The progress total is the file count of the last load, not the count of
        ' ColeccionOriginaFI. The counter is reset to 0 for the second loop, so each file is
        ' reported twice, first as updated and then as copied.
        Dim percent As New PorcentajeRealizadoEventArgs(0, ObjCargaFicherosDelDirectorio.ColeccionObservableFicherosDelDirectorioFI.Count, String.Empty)
        Dim ColeccionOriginalFIModificada As New OriginalColeccion
        For Each fichero As FileInfo In ColeccionOriginaFI

            Dim ficheroEncontradoYAtualizado As Boolean = False
            ' Caso que el fichero original no lo hubiera cambiado
            For Each itemModificado In Me.ColeccionFicherosSeleccionados
                Dim ficheroviejoFI As FileInfo = itemModificado.FicheroOriginalViejoNF.NombreFicheroFileInfo
                Dim FicherogeneradoNuevoFI As FileInfo = itemModificado.FicheroGeneradoNuevoNF.NombreFicheroFileInfo
                If String.Equals(fichero.FullName.ToUpper, ficheroviejoFI.FullName.ToUpper) Then
                    ColeccionOriginalFIModificada.Add(FicherogeneradoNuevoFI)
                    ficheroEncontradoYAtualizado = True
                    ' Exit For stops at the first match, so each file is replaced at most once.
                    Exit For
                End If
            Next
            If ficheroEncontradoYAtualizado = False Then
                'Ficheros no afectdos por el generador del nuevo do de cambio de nombre de ficheros
                ColeccionOriginalFIModificada.Add(fichero)
            End If

            If localProgress IsNot Nothing Then
                percent.ValorParcial += 1
                percent.Identificador = $"Actualizado: [{fichero.Name}]"
                localProgress.Report(percent)
            End If

        Next
        ' Clearing both collections before refilling them keeps them the same length and in the
        ' same order.
        Me.ColeccionOriginaFI.Clear()
        ColeccionFicherosSeleccionados.Clear()
        percent.ValorParcial = 0
        For Each fichero As FileInfo In ColeccionOriginalFIModificada
            Me.ColeccionOriginaFI.Add(fichero)
            ColeccionFicherosSeleccionados.Add(New RenameItem(fichero))
            If localProgress IsNot Nothing Then
                percent.ValorParcial += 1
                percent.Identificador = $"Copiado: [{fichero.Name}]"
                localProgress.Report(percent)
            End If
        Next

    End Sub
#End Region

#End Region

#End Region

#Region "Botn Cancelar  BotonCancelarCmd"

    Private Sub BotonCancelarCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Cancels only the current source; a worker created with an earlier token is not affected.
        SourceCancellationToken.Cancel()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Cancelar is enabled only while a load or a rename runs.
    ''' </summary>
    Private Sub BotonCancelarCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = Me.BotonCancelarCanEjecute
        e.Handled = True
    End Sub
#End Region

#Region "Botn Salir  BotonCloseCMD"
    Private Sub BotonCloseCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Close only raises ZBotonCancelarPulsado. It does not cancel a running load or rename.
        OnBotonCancelarPulsado()
        e.Handled = True
    End Sub

    Private Sub BotonCloseCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' No hay nada seleccionado
        e.CanExecute = True
        e.Handled = True
    End Sub

#End Region

    ''' <summary>
    ''' Resets the inputs, both lists and the report, clearing ItemsSource before Items as in the
    ''' reload. It leaves the collections and the flags as the last operation left them.
    ''' </summary>
    Public Sub ZClear()
        ControlOpenFolder.ZClear()
        ControlTextBoxViejo.ZClear()
        ControlTextBoxNuevo.ZClear()
        ListViewListaFicherosOriginales.ItemsSource = Nothing
        ListViewListaFicherosConNombreConvertido.ItemsSource = Nothing

        ListViewListaFicherosOriginales.Items.Clear()
        ListViewListaFicherosConNombreConvertido.Items.Clear()

        ControlTextBoxInformesDelProceso.ZClear()
    End Sub

#Region "ControlOpenFolder"
    ''' <summary>
    ''' Lets a host open the folder box's own dialog.
    ''' </summary>
    Public Sub ZOpenBusquedaFicherosDialog()
        ControlOpenFolder.ZOpenBusquedaFicherosDialog()
    End Sub

#End Region

#Region "Coordinación de los odros ScrollView y Listview"
    ''' <summary>
    ''' Shared by both scroll handlers and both selection handlers. It is set while one of them
    ''' updates the other control, so any of the four raised during that update returns at once
    ''' instead of echoing the change back.
    ''' </summary>
    Private SemaforoScrollChanged As Boolean

    ''' <summary>
    ''' Copies both offsets of the original list's viewer to the modified list's viewer, so the two
    ''' lists show the same rows, but only when the sender is this viewer.
    ''' </summary>
    Private Sub ScrollViewerListaOriginal_ScrollChanged(sender As Object, e As ScrollChangedEventArgs) Handles ScrollViewerListaOriginal.ScrollChanged
        If Me.SemaforoScrollChanged Then
            Exit Sub
        End If
        SemaforoScrollChanged = True

        Dim MyScrollViewer As ScrollViewer = TryCast(sender, ScrollViewer)

        If MyScrollViewer Is Me.ScrollViewerListaOriginal Then
            Me.ScrollViewerListaModificada.ScrollToVerticalOffset(e.VerticalOffset)
            Me.ScrollViewerListaModificada.ScrollToHorizontalOffset(e.HorizontalOffset)
        End If

        SemaforoScrollChanged = False
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Mirror of the handler above: the modified list's offsets are copied to the original list's
    ''' viewer.
    ''' </summary>
    Private Sub ScrollViewerListaModificada_ScrollChanged(sender As Object, e As ScrollChangedEventArgs) Handles ScrollViewerListaModificada.ScrollChanged
        If SemaforoScrollChanged Then
            Exit Sub
        End If
        SemaforoScrollChanged = True

        Dim MyScrollViewer As ScrollViewer = TryCast(sender, ScrollViewer)

        If MyScrollViewer Is Me.ScrollViewerListaModificada Then
            Me.ScrollViewerListaOriginal.ScrollToVerticalOffset(e.VerticalOffset)
            Me.ScrollViewerListaOriginal.ScrollToHorizontalOffset(e.HorizontalOffset)
        End If

        SemaforoScrollChanged = False
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Selects the same object in the converted list. Both lists hold the same items only after the
    ''' replace step binds them to one collection; at other times the converted list is unbound.
    ''' </summary>
    Private Sub ListViewListaFicherosOriginales_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles ListViewListaFicherosOriginales.SelectionChanged
        If SemaforoScrollChanged Then
            Exit Sub
        End If
        SemaforoScrollChanged = True


        Dim MyListview As ListView = CType(sender, ListView)
        Me.ListViewListaFicherosConNombreConvertido.SelectedItem = MyListview.SelectedItem
        SemaforoScrollChanged = False
        e.Handled = True
        Exit Sub


    End Sub

    ''' <summary>
    ''' Mirror of the handler above: the converted list's selected object becomes the original
    ''' list's selection.
    ''' </summary>
    Private Sub ListViewListaFicherosConNombreConvertido_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles ListViewListaFicherosConNombreConvertido.SelectionChanged

        If SemaforoScrollChanged Then
            Exit Sub
        End If

        SemaforoScrollChanged = True


        Dim MyListview As ListView = CType(sender, ListView)
        Dim ObjRenameItem As RenameItem = MyListview.SelectedItem
        Me.ListViewListaFicherosOriginales.SelectedItem = MyListview.SelectedItem

        SemaforoScrollChanged = False
        e.Handled = True

    End Sub



#End Region

End Class

#End Region
