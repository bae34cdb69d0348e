Imports System.Collections.ObjectModel
Imports System.Threading
Imports System.Windows.Controls
Imports Dll_Wpf_UC_Libreria_2020.Util.Interfaces
Imports Dll_Wpf_UC_Libreria_2020.Util.Log
Imports Dll_Wpf_UC_Libreria_2020.Util.Numeros
Imports Dll_Wpf_UC_Libreria_2020.Util.Task

Namespace Util.Ficheros.Busquedas

    ''' <summary>
    ''' Trabajo que va a cargar y/o realizar en modo SILENCIOSO en secundo plano, 
    ''' La busqueda la fichero dentro de la estructura de directorios
    ''' </summary>
    Public Class BuscarFicherosCqsTask : Inherits VariablesTaskBase : Implements ICommandSencilla
#Region "Campos,Properties, Constructores de la clase y Destructor de la clase"
        ''' <summary>
        ''' Parámetro que indica que ficheros y de que tamaño nos interesan
        ''' </summary>
        Public Property OpcionesDeBusqueda As OpcionesDeBusquedaVO

        ''' <summary>
        ''' Directorio que se va a recorrer buscando ficheros
        ''' </summary>
        Public Property DirectorioInicialDeBusquedaDI As System.IO.DirectoryInfo

        ''' <summary>
        ''' Objeto que se va a usar para poder buscar los ficheros que pedimos
        ''' </summary>
        Public Property ObjBuscaDirectorios As BuscarDirectoriosCqsTask

        ''' <summary>
        ''' Versión Mejorada de la clase de enumeraciones del sistema del SubNamespace
        ''' - Que incluye contadores y metodos para tratarlos
        ''' - Teoricamente todo objeto Y/O instrucción que hace una busqueda de ficheros
        '''   debe de invocar a un objeto y/o instrucción
        ''' </summary>
        Public ReadOnly Property ContadoresFicheros As New BusquedasDiccionarioContadores

        ''' <summary>
        ''' Coleccion que se va a cargar con los directorios que hemos buscado y validado
        ''' </summary>
        ''' <remarks>
        ''' No va a ser read-only, 
        ''' porque debe de servir de modo visual para obtener resultados,
        ''' </remarks>
        Public ReadOnly Property ColeccionFicherosObservableFI As ObservableCollection(Of System.IO.FileInfo)
            Get
                ' This returns the live collection, not a copy. After Dispose the field is
                ' Nothing.
                Return campoObservableCollectionFicherosEncontradosFI
            End Get
        End Property

        ''' <summary>
        ''' Lista de Ficheros que se han encontrado de acuerdo con los parámetros que hemos pasado
        ''' </summary>
        ''' <returns>List Of IO.FileInfo</returns>
        ''' <remarks>
        ''' Es una property ReadOnly
        ''' + Genera una nueva coleccion de tipo List(Of IO.FileInfo)
        ''' + Siempre va a ser proceso
        '''   porque siempre va a estar disponible de forma sincronizada (hay que invocarlo)
        ''' </remarks>
        Public ReadOnly Property ListaFicherosOfFileInfo As List(Of System.IO.FileInfo)
            Get
                ' Each read builds a new list from the collection's current contents. Changing the
                ' returned list does not change the collection.
                Dim resultado As New List(Of System.IO.FileInfo)

                For Each fi As System.IO.FileInfo In campoObservableCollectionFicherosEncontradosFI
                    resultado.Add(fi)
                Next

                Return resultado
            End Get
        End Property

        ''' <summary>
        ''' Coleccion que se va a cargar con los nombres de fichero que hemos buscado
        ''' </summary>
        ''' <remarks>
        ''' El resultado de esta VARIABLE, es la COLECCION que se va a VISUALIZAR
        ''' SEGÚN el proceso ESTA ORDENADA
        ''' </remarks>
        Protected campoObservableCollectionFicherosEncontradosFI As New ObservableCollection(Of System.IO.FileInfo)

        ''' <summary>
        ''' Log que se va a escribir, con las ordenes y los resultados de la aplicación
        ''' </summary>
        ''' <remarks>
        ''' + Normalmente va a ser de contenido SILENCIOSO
        ''' + Es una property
        ''' </remarks>
        Public Property SeEscribeElLog As Boolean

        ''' <summary>
        ''' The log is created at the start of each run of CargarFicheros and closed in its Finally
        ''' block.
        ''' </summary>
        Dim log As ILogSencillo2020

        ''' <summary>
        ''' Constructor sin parámetros (complicado de usar, pero se puede crear el constructor)
        ''' </summary>
        Protected Sub New()
            MyBase.New()

            OpcionesDeBusqueda = New OpcionesDeBusquedaVO
            DirectorioInicialDeBusquedaDI = Nothing
            ObjBuscaDirectorios = Nothing

            campoObservableCollectionFicherosEncontradosFI = New ObservableCollection(Of System.IO.FileInfo)

            ' - Variables de la tarea
            '   Podemos parametrizar el horizonte de comportamiento de esta tarea 
            '   en limitar el Nº de directorios que se van a listar
            ResultadoValidacion = ValidationResult.ValidResult
            Progress = Nothing
            TokenCancelacion = Nothing
            IsBusy = False
            TaskStatus = TaskStatus.WaitingForActivation

            ' - Valores de ProcentajeEvent
            campoPorcentajeValor100x100Trabajo = 100
            campoPorcentajeTareaRealizada = 0
            campoPorcentajeTextoInformacion = String.Empty
            ' The initial progress state is 0 out of 100 with no text.
            ProcentajeEvent = New PorcentajeRealizadoEventArgs(campoPorcentajeTareaRealizada,
                                                               campoPorcentajeValor100x100Trabajo,
                                                               campoPorcentajeTextoInformacion)

        End Sub

        ''' <summary>
        ''' Constructor más importante de la clase
        ''' </summary>
        ''' <param name="paramOpcionesBusqueda">Objeto con los permisos para iniciar la lectura de directorios</param>
        ''' <param name="paramDirectorioInicialDeBusquedaDI">Directorio Inicial De la Búsqueda</param>
        Public Sub New(paramOpcionesBusqueda As OpcionesDeBusquedaVO,
                       paramDirectorioInicialDeBusquedaDI As System.IO.DirectoryInfo)

            ' The parameterless constructor sets every default first. Only the values passed in
            ' are overwritten after it.
            Me.New()

            OpcionesDeBusqueda = paramOpcionesBusqueda
            DirectorioInicialDeBusquedaDI = paramDirectorioInicialDeBusquedaDI

        End Sub

        ''' <summary>
        ''' Constructor más sencillo
        ''' - No recibiendo directorio Inicial de Búsqueda
        ''' </summary>
        ''' <param name="paramOpcionesBusqueda"></param>
        Public Sub New(paramOpcionesBusqueda As OpcionesDeBusquedaVO)
            ' Without a start directory, CanExecute returns False. Running anyway ends Faulted.
            Me.New(paramOpcionesBusqueda, Nothing)
        End Sub

        ''' <summary>
        ''' Constructor mas sencillo (y más sencillo de usar y preparadisimo para un frontal)
        ''' </summary>
        ''' <param name="paramDirectorioInicialDeBusquedaDI">Directorio a inspeccionar</param>
        Public Sub New(paramDirectorioInicialDeBusquedaDI As System.IO.DirectoryInfo)
            ' The default search options are used.
            Me.New(New OpcionesDeBusquedaVO, paramDirectorioInicialDeBusquedaDI)
        End Sub

        ''' <summary>
        ''' Constructor + PROGRESS PROCENTAJE Y POSICIÓN
        ''' </summary>
        ''' <param name="paramOpcionesBusqueda">Parámetros para iniciar la lectura de directorios</param>
        ''' <param name="paramDirectorioInicialDeBusquedaDI">Directorio Inicial de la Búsqueda</param>
        ''' <param name="paramProgress">Progress para el proceso</param>
        ''' <param name="paramTokenCancelacion"></param>
        Public Sub New(ByRef paramOpcionesBusqueda As OpcionesDeBusquedaVO,
                       paramDirectorioInicialDeBusquedaDI As System.IO.DirectoryInfo,
                       paramProgress As IProgress(Of PorcentajeRealizadoEventArgs),
                       paramTokenCancelacion As CancellationToken)
            ' Progress and the token are the only extras over the two-argument constructor.
            ' Everything else keeps the defaults.
            Me.New()

            OpcionesDeBusqueda = paramOpcionesBusqueda
            DirectorioInicialDeBusquedaDI = paramDirectorioInicialDeBusquedaDI
            Progress = paramProgress
            TokenCancelacion = paramTokenCancelacion

        End Sub


#End Region

#Region "Métodos"

        ''' <summary>
        ''' Genera la información con los directorios que hemos obtenidos, 
        ''' CON EL ENUMERADO DE TODOS LOS PROCESOS HECHOS
        ''' </summary>
        Protected Sub CargarFicheros()

            ' - Limpiar los valores de la carga
            ResultadoValidacion = ValidationResult.ValidResult
            ' The status, the file counters and the found files are reset at the start of each run,
            ' so they only describe the latest execution.
            ContadoresFicheros.Clear()
            campoObservableCollectionFicherosEncontradosFI.Clear()
            TaskStatus = TaskStatus.WaitingForActivation
            ' IsBusy is set before the Try, so the Finally below always clears it, on success,
            ' cancellation, error or early exit.
            IsBusy = True

            Try
                ' 0 - Control de tareas canceladas
                If TokenCancelacion <> Nothing AndAlso
                    TokenCancelacion.IsCancellationRequested Then
                    ' This exits before the log exists, so nothing is written for a task cancelled
                    ' before it starts.
                    TaskStatus = TaskStatus.Canceled
                    ResultadoValidacion = New ValidationResult(False, "Tarea cancelada por el usuario")
                    Exit Sub
                End If

                ' 0 BIS Control de Action
                If Progress IsNot Nothing Then
                    campoPorcentajeTextoInformacion = "Iniciado"
                    ProcentajeEvent.Valor100Por100 = 100
                    ProcentajeEvent.ValorParcial = 0
                    ProcentajeEvent.Identificador = campoPorcentajeTextoInformacion

                    Progress.Report(ProcentajeEvent)
                End If

                ' 1 - Creo el LOG en este momento practico 
                '     (no me va a interesar hacer el log antes, si no hay problemas de no-Null)
                TaskStatus = TaskStatus.Running
                ' The log is created only once the task is actually running. When logging is off,
                ' a null log object takes every call, so later code never needs to check
                ' SeEscribeElLog.
                If SeEscribeElLog Then
                    log = New Util.Log.LogSencillo2020("InformeCargaFicheros")
                Else
                    log = New Util.Log.LogSencillo2020Null
                End If

                ' - El directoriosInicialdeBusqueda tiene valor ??
                If DirectorioInicialDeBusquedaDI Is Nothing OrElse
                    DirectorioInicialDeBusquedaDI.Exists = False Then
                    TaskStatus = TaskStatus.Faulted

                    Dim msgError As String
                    Using tr As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)

                        tr.WriteLine("----")
                        ' The error header names the module, the class and this method, taken by
                        ' reflection at run time.
                        tr.WriteLine("ERROR {0} > {1} > {2}",
                                     System.Reflection.MethodBase.GetCurrentMethod.Module.Name,
                                     System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
                        tr.WriteLine("Problema detectado: ")
                        tr.WriteLine("El directorio inicial recibido  Tiene un valor NULL. o no existe en el disco")
                        tr.WriteLine("La operación de búsqueda de directorios puede realizarse ")

                        tr.WriteLine("/ Eof")
                        tr.Flush()
                        msgError = tr.ToString
                    End Using

                    If Progress IsNot Nothing Then
                        campoPorcentajeTextoInformacion = "Error"
                        ProcentajeEvent.Valor100Por100 = 100
                        ProcentajeEvent.ValorParcial = 0
                        ProcentajeEvent.Identificador = msgError

                        Progress.Report(ProcentajeEvent)
                    End If
                    ' The error is also kept in ResultadoValidacion, so callers without Progress
                    ' or a log can still read it.
                    log.WriteEntryError(msgError)
                    ResultadoValidacion = New ValidationResult(False, msgError)
                    log.Close()
                    Exit Sub
                End If

                ' 1 - Cargar los nombres de directorios qe vamos a validar
                Dim varBuscaDirectorios As New BuscarDirectoriosCqsTask(OpcionesDeBusqueda,
                                                             DirectorioInicialDeBusquedaDI,
                                                             Progress,
                                                             TokenCancelacion)
                ObjBuscaDirectorios = varBuscaDirectorios
                ' The directory search writes its own log, named InformeCargaDirectorios. The
                ' lines below point the reader to it.
                ObjBuscaDirectorios.SeEscribeElLog = SeEscribeElLog
                log.WriteEntry("Cargado el objeto BUSCADOR de directorios")
                log.WriteEntry("{0,-35}: [{1}]", " - Buscar (recursivamente) En Subdirectorios    ", ObjBuscaDirectorios.OpcionesDeBusqueda.PermitirBusquedasRecursivasEnSubdirectorios)
                log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Raíz De Unidades        ", ObjBuscaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades)
                log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios ReadOnly                ", ObjBuscaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosReadOnly)
                log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Ocultos                 ", ObjBuscaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosOcultos)
                log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Vacíos                  ", ObjBuscaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosVacios)
                log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Que No Existen En Disco ", ObjBuscaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosQueNoExistenEnDisco)
                ' The check above ensures that the directory handed to the search was not Nothing
                ' and existed.
                log.WriteEntry("{0,-35}: [{1}]", " - Directorio Inicial De Búsqueda               ", ObjBuscaDirectorios.DirectorioInicialDeBusquedaDI.FullName)
                ObjBuscaDirectorios.ExecuteTrabajo()
                log.WriteEntry("--------")
                log.WriteEntry("Objeto Buscador directorio trabajo terminado.")
                log.WriteEntry("Encontraras mas información sobre la lectura de directorios ")
                log.WriteEntry(" en el informe [InformeCargaDirectorios]")
                log.WriteEntry(" que se encuentra en el mismo sitio que este informe que estas leyendo")
                log.WriteEntry(ObjBuscaDirectorios.ContadoresDirectorios.ZToInforme)
                log.WriteEntry("--------")

                ' 5 - Control de tareas canceladas
                If TokenCancelacion <> Nothing AndAlso
                    TokenCancelacion.IsCancellationRequested Then
                    TaskStatus = TaskStatus.Canceled
                    ResultadoValidacion = New ValidationResult(False, "Tarea cancelada por el usuario")
                    log.WriteEntryWarning("Tarea cancelada por el usuario")
                    Exit Sub
                End If

                ' 4 Control para el SetProcess
                If Progress IsNot Nothing Then
                    ' From here on, progress is measured in directories: the total is the number
                    ' of accepted directories, not 100.
                    ProcentajeEvent.Valor100Por100 = ObjBuscaDirectorios.ColeccionDirectoriosObservableDI.Count
                    ProcentajeEvent.ValorParcial = 0
                    ProcentajeEvent.Identificador = String.Format("{0,-35}: [{1,4}]",
                                                                  " - Total Directorios Aceptados ",
                                                                  ObjBuscaDirectorios.ColeccionDirectoriosObservableDI.Count)
                    Progress.Report(ProcentajeEvent)
                End If
                log.WriteEntry("{0,-35}: [{1}]", " - Total Directorios Aceptados ",
                               ObjBuscaDirectorios.ColeccionDirectoriosObservableDI.Count)

                ' 3 - Validar los ficheros, 
                'En primer lugar, cogemos un objeto VALIDAR (y le indicamos los parámetros de la seleción)
                'En segundo lugar, pasar cada uno de los directorios buscados para obtener los ficheros
                Using VdrFichero As New NombreFicheroStringValidationRule(OpcionesDeBusqueda)
                    log.WriteEntry(" ---")
                    log.WriteEntry("Cargado el objeto VALIDADOR de Ficheros")
                    log.WriteEntry(" ---")
                    log.WriteEntry("{0,-35}: [{1}]", " - Buscar (recursivamente) En Subdirectorios    ", VdrFichero.OpcionesDeBusqueda.PermitirBusquedasRecursivasEnSubdirectorios)
                    log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Raíz De Unidades        ", VdrFichero.OpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades)
                    log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios ReadOnly                ", VdrFichero.OpcionesDeBusqueda.PermitirDirectoriosReadOnly)
                    log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Ocultos                 ", VdrFichero.OpcionesDeBusqueda.PermitirDirectoriosOcultos)
                    log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Vacíos                  ", VdrFichero.OpcionesDeBusqueda.PermitirDirectoriosVacios)
                    log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Que No Existen En Disco ", VdrFichero.OpcionesDeBusqueda.PermitirDirectoriosQueNoExistenEnDisco)
                    log.WriteEntry(" ---")
                    log.WriteEntry("{0,-35}: [{1}]", " - Permitir Ficheros ReadOnly                   ", VdrFichero.OpcionesDeBusqueda.PermitirFicherosReadOnly)
                    log.WriteEntry("{0,-35}: [{1}]", " - Permitir Ficheros Ocultos                    ", VdrFichero.OpcionesDeBusqueda.PermitirFicherosOcultos)
                    log.WriteEntry("{0,-35}: [{1}]", " - Permitir Ficheros Vacíos                     ", VdrFichero.OpcionesDeBusqueda.PermitirFicherosVacios)
                    log.WriteEntry("{0,-35}: [{1}]", " - Permitir Ficheros Que No Existen En Disco    ", VdrFichero.OpcionesDeBusqueda.PermitirFicherosQueNoExistenEnDisco)
                    log.WriteEntry(" ---")

                    ' i is the 1-based position of the current directory among the accepted ones.
                    Dim i As Integer = 0
                    ' These are set whether or not Progress is given. ProcentajeEvent is created
                    ' in the constructor, so it is never Nothing here.
                    ProcentajeEvent.ValorParcial = 0
                    ProcentajeEvent.Valor100Por100 = ObjBuscaDirectorios.ColeccionDirectoriosObservableDI.Count

                    log.WriteEntry("Obtener la lista de ficheros de la lista de directorios")

                    For Each vrDirectorio As System.IO.DirectoryInfo In ObjBuscaDirectorios.ColeccionDirectoriosObservableDI
                        i += 1

                        ' 5 - Control de tareas canceladas
                        If TokenCancelacion <> Nothing AndAlso
                            TokenCancelacion.IsCancellationRequested Then
                            TaskStatus = TaskStatus.Canceled
                            ResultadoValidacion = New ValidationResult(False, "Tarea cancelada por el usuario")
                            log.WriteEntryWarning("Tarea cancelada por el usuario")
                            Exit Sub
                        End If

                        ' 4 BIS Control para el SetProcess
                        If Progress IsNot Nothing Then
                            ' The file count shown here comes from its own GetFiles call. If the
                            ' folder changes between this call and the loop below, the count may
                            ' differ from the files actually walked.
                            campoPorcentajeTextoInformacion = String.Format("Tratando el directorio [{0,4} de {1,4}] - Con [{2,5}] Ficheros || [{3}] ",
                                                                            i,
                                                                            ObjBuscaDirectorios.ColeccionDirectoriosObservableDI.Count,
                                                                            System.IO.Directory.GetFiles(vrDirectorio.FullName).Count,
                                                                            vrDirectorio.FullName)
                            ProcentajeEvent.ValorParcial = i
                            ProcentajeEvent.Identificador = campoPorcentajeTextoInformacion
                            Progress.Report(ProcentajeEvent)
                        End If

                        log.WriteEntry("--------")
                        log.WriteEntry(campoPorcentajeTextoInformacion)

                        ' Only the files directly inside each accepted directory are listed. Going
                        ' down into subdirectories depends on the list the directory search
                        ' produced.
                        For Each varFicheros As String In System.IO.Directory.GetFiles(vrDirectorio.FullName)
                            ' A file is counted as processed before it is validated. The running
                            ' total logged with each file is therefore 1-based across all
                            ' directories: the third file overall is logged as [    3], whichever
                            ' directory it is in.
                            ContadoresFicheros.ZSumarUno(TipoProblemaValidacionE.ContadorTotalTratados)
                            VdrFichero.NombreCompletoFicheroQueSeAnalizaString = varFicheros
                            ' One validator is reused for every file. IsValid,
                            ' NombreFicheroQueSeAnalizaFI and ResultadoValidacion must be read
                            ' before the next file name is assigned.
                            VdrFichero.Validate()

                            ' 5 - Control de tareas canceladas
                            If TokenCancelacion <> Nothing AndAlso
                                TokenCancelacion.IsCancellationRequested Then
                                TaskStatus = TaskStatus.Canceled
                                ResultadoValidacion = New ValidationResult(False, "Tarea cancelada por el usuario")
                                log.WriteEntryWarning("Tarea cancelada por el usuario")
                                Exit Sub
                            End If

                            ' 4 TRIS Control para el SetProcess
                            If Progress IsNot Nothing Then
                                campoPorcentajeTextoInformacion = String.Format("Tratando el fichero [{0}] ", varFicheros)
                                ' ValorParcial stays at the current directory's index for each of
                                ' its files. So in directory 2 of 5 with 3 files it reports 2 for
                                ' every file, against a total of 5.
                                ProcentajeEvent.ValorParcial = i
                                ProcentajeEvent.Identificador = campoPorcentajeTextoInformacion
                                Progress.Report(ProcentajeEvent)
                            End If

                            ' - Ahora ya es el momento de tirar del gatillo ...
                            '   Escribir en los logs de la aplicación la información necesaria
                            If VdrFichero.IsValid Then
                                ContadoresFicheros.ZSumarUno(TipoProblemaValidacionE.ContadorTotalAceptados)
                                ' The collection grows on the thread that runs this task, one file
                                ' at a time, in the order the directories and files are walked.
                                ColeccionFicherosObservableFI.Add(VdrFichero.NombreFicheroQueSeAnalizaFI)
                                log.WriteEntry("[{0,5}] - Fichero tratado Ok - {1}", ContadoresFicheros.ZGetValor(TipoProblemaValidacionE.ContadorTotalTratados), varFicheros)
                            Else
                                ContadoresFicheros.ZSumarUno(TipoProblemaValidacionE.ContadorTotalRechazados)
                                ' Each rejected file increments two counters, the overall rejected
                                ' total and the counter for its own problem type.
                                ContadoresFicheros.ZSumarUno(VdrFichero.ResultadoValidacion.TipoProblema)
                                log.WriteEntry(MyEventLogEntryType.Warning, "[{0,5}] - {1}", ContadoresFicheros.ZGetValor(TipoProblemaValidacionE.ContadorTotalTratados), VdrFichero.ResultadoValidacion.DescripcionProblema)
                            End If
                        Next
                    Next
                End Using

                log.WriteEntry("--------")
                log.WriteEntry("Proceso de lectura de ficheros, terminado sin problemas.")
                log.WriteEntry("--------")
                log.WriteEntry("A modo de resumen")
                log.WriteEntry("{0,-30}: [{1,4}]", " - Total Directorios Tratados  ", ObjBuscaDirectorios.ContadoresDirectorios.ZGetTotalTratados)
                log.WriteEntry("{0,-30}: [{1,4}]", " - Total Directorios Aceptados ", ObjBuscaDirectorios.ContadoresDirectorios.ZGetTotalAceptados)
                log.WriteEntry("{0,-30}: [{1,4}]", " - Total Directorios Rechazados", ObjBuscaDirectorios.ContadoresDirectorios.ZGetTotalRechazados)
                log.WriteEntry("--------")
                log.WriteEntry("{0,-30}: [{1,4}]", " - Total Ficheros Tratados     ", ContadoresFicheros.ZGetTotalTratados)
                log.WriteEntry("{0,-30}: [{1,4}]", " - Total Ficheros Aceptados    ", ContadoresFicheros.ZGetTotalAceptados)
                log.WriteEntry("{0,-30}: [{1,4}]", " - Total Ficheros Rechazados   ", ContadoresFicheros.ZGetTotalRechazados)
                log.WriteEntry("--------")

                ' The two final reports keep the last ValorParcial and total, and change only the
                ' text.
                If Progress IsNot Nothing Then
                    Dim info As String
                    info = String.Format(" Proceso   | Total Directorios Tratados  [{0,4}] Aceptados [{1,4}], Rechazados [{2,4}]  ",
                                         ObjBuscaDirectorios.ContadoresDirectorios.ZGetTotalTratados,
                                         ObjBuscaDirectorios.ContadoresDirectorios.ZGetTotalAceptados,
                                         ObjBuscaDirectorios.ContadoresDirectorios.ZGetTotalRechazados)

                    ProcentajeEvent.Identificador = info
                    Progress.Report(ProcentajeEvent)

                    info = String.Format(" Terminado | Total Ficheros    Tratados  [{0,4}] Aceptados [{1,4}], Rechazados [{2,4}]  ",
                                         ContadoresFicheros.ZGetTotalTratados,
                                         ContadoresFicheros.ZGetTotalAceptados,
                                         ContadoresFicheros.ZGetTotalRechazados)
                    ProcentajeEvent.Identificador = info
                    Progress.Report(ProcentajeEvent)
                End If

                ' This is reached only when no cancellation or error caused an early exit.
                TaskStatus = TaskStatus.RanToCompletion
            Catch ex As Exception
                ' Any exception during the run ends the whole search as Faulted. This includes
                ' exceptions from the directory search or from reading a folder's file list. Files
                ' already added to the collection stay there.
                TaskStatus = TaskStatus.Faulted
                Dim msgError As String
                Using tr As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                    tr.WriteLine("----")
                    tr.WriteLine("{0,-16} [{1}]",
                                 "Fecha local ",
                                 Date.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                    tr.WriteLine("ERROR {0} > {1} > {2}",
                                 System.Reflection.MethodBase.GetCurrentMethod.Module.Name,
                                 System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name,
                                 System.Reflection.MethodBase.GetCurrentMethod.Name)
                    tr.WriteLine("Error no previsto en el proceso (TASK) de búsqueda de ficheros.")
                    tr.WriteLine("Mensaje de error del sistema:")
                    If ex Is Nothing Then
                        tr.WriteLine("Problema, el valor de la excepción recibida es Null")
                    Else
                        If ex.GetType Is Nothing Then
                            tr.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                        Else
                            tr.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                        End If
                        tr.WriteLine("Message: [{0}]", ex.Message)
                    End If
                    tr.WriteLine("/ Eof")
                    tr.Flush()
                    msgError = tr.ToString
                End Using

                If Progress IsNot Nothing Then
                    campoPorcentajeTextoInformacion = "Error"
                    ProcentajeEvent.Valor100Por100 = 100
                    ProcentajeEvent.ValorParcial = 0
                    ProcentajeEvent.Identificador = msgError

                    Progress.Report(ProcentajeEvent)
                End If

                log.WriteEntryError(msgError)
                ResultadoValidacion = New ValidationResult(False, msgError)

            Finally
                ' The log can still be Nothing here if the run was cancelled before the log was
                ' created. All early exits inside the Try also pass through here.
                If log IsNot Nothing Then
                    log.Close()
                End If
                IsBusy = False
            End Try
        End Sub

#Region "Implementación del Interface ICommnad"
        Public Event CanExecuteChanged As EventHandler

        Dim campoCanExecuteAnterior As Boolean = True
        ''' <summary>
        ''' Only the presence of a start directory is checked here. Whether it exists on disk is
        ''' checked when the task runs.
        ''' </summary>
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
            Dim auxcmpEstadoCalculado As Boolean = True

            If DirectorioInicialDeBusquedaDI Is Nothing Then
                auxcmpEstadoCalculado = False
            End If

            ' - Si mi anterior estado es distinto al calculado, generar el Evento
            If campoCanExecuteAnterior <> auxcmpEstadoCalculado Then
                campoCanExecuteAnterior = auxcmpEstadoCalculado
                RaiseEvent CanExecuteChanged(Me, New EventArgs)
            End If

            Return auxcmpEstadoCalculado
        End Function

        ''' <summary>
        ''' Ejeuta el trabajo del Command
        ''' </summary>
        Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
            Me.CargarFicheros()
        End Sub
#End Region

        Public Function ToInforme() As String
            Dim resultado As String

            Using tr As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)

                ' - Version simple
                tr.WriteLine("----")
                ' DeclaringType here is this class, so the report names BuscarFicherosCqsTask.
                tr.WriteLine("{0,-50}: [{1}]", " Clase", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                tr.WriteLine("{0,-50}: [{1}]", " - Fecha local ", Date.Now.ToString("F"))
                tr.WriteLine("{0,-50}: [{1}]", " - Se escribe el informe Log                    ", SeEscribeElLog)

                tr.WriteLine("-------------------------------------")
                tr.WriteLine("{0,-50}: [{1}]", " - Buscar (recursivamente) En Subdirectorios    ", OpcionesDeBusqueda.PermitirBusquedasRecursivasEnSubdirectorios)
                tr.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Raíz De Unidades        ", OpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades)
                tr.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios ReadOnly                ", OpcionesDeBusqueda.PermitirDirectoriosReadOnly)
                tr.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Ocultos                 ", OpcionesDeBusqueda.PermitirDirectoriosOcultos)
                tr.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Vacíos                  ", OpcionesDeBusqueda.PermitirDirectoriosVacios)
                tr.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Que No Existen En Disco ", OpcionesDeBusqueda.PermitirDirectoriosQueNoExistenEnDisco)
                ' ToInforme needs OpcionesDeBusqueda and DirectorioInicialDeBusquedaDI to be set.
                ' After Dispose, or when no directory was given, both of these reads fail.
                tr.WriteLine("{0,-50}: [{1}]", " - Directorio Inicial De Búsqueda               ", DirectorioInicialDeBusquedaDI.FullName)
                tr.WriteLine("----")
                tr.WriteLine("{0,-50}: [{1}]", " - Permitir Ficheros ReadOnly                   ", OpcionesDeBusqueda.PermitirFicherosReadOnly)
                tr.WriteLine("{0,-50}: [{1}]", " - Permitir Ficheros Ocultos                    ", OpcionesDeBusqueda.PermitirFicherosOcultos)
                tr.WriteLine("{0,-50}: [{1}]", " - Permitir Ficheros Vacíos                     ", OpcionesDeBusqueda.PermitirFicherosVacios)
                tr.WriteLine("{0,-50}: [{1}]", " - Permitir Ficheros Que No Existen En Disco    ", OpcionesDeBusqueda.PermitirFicherosQueNoExistenEnDisco)

                ' - Los parametros para buscar que tipo de ficheros vamos a buscar
                tr.WriteLine("-------------------------------------")
                ' - Los directorios devueltos en la bsuqueda
                If ObjBuscaDirectorios Is Nothing OrElse
                    ObjBuscaDirectorios.ColeccionDirectoriosObservableDI.Count < 1 Then
                    tr.WriteLine("No hay directorios listados")
                Else
                    tr.WriteLine("{0,-30}: [{1,4}]", " - Total Directorios Tratados  ", ObjBuscaDirectorios.ContadoresDirectorios.ZGetTotalTratados)
                    tr.WriteLine("{0,-30}: [{1,4}]", " - Total Directorios Aceptados ", ObjBuscaDirectorios.ContadoresDirectorios.ZGetTotalAceptados)
                    tr.WriteLine("{0,-30}: [{1,4}]", " - Total Directorios Rechazados", ObjBuscaDirectorios.ContadoresDirectorios.ZGetTotalRechazados)
                    tr.WriteLine("--------")
                End If

                ' The file totals are printed only when at least one file was accepted. A run
                ' where every file was rejected prints "No hay ficheros listados", even though the
                ' processed and rejected counters are not zero.
                If ColeccionFicherosObservableFI Is Nothing OrElse
                    ColeccionFicherosObservableFI.Count < 1 Then
                    tr.WriteLine("No hay ficheros listados")
                Else
                    tr.WriteLine("{0,-30}: [{1,4}]", " - Total Ficheros Tratados     ", ContadoresFicheros.ZGetTotalTratados)
                    tr.WriteLine("{0,-30}: [{1,4}]", " - Total Ficheros Aceptados    ", ContadoresFicheros.ZGetTotalAceptados)
                    tr.WriteLine("{0,-30}: [{1,4}]", " - Total Ficheros Rechazados   ", ContadoresFicheros.ZGetTotalRechazados)
                    tr.WriteLine("--------")
                End If

                tr.WriteLine(" /Eof")
                tr.Flush()
                resultado = tr.ToString
            End Using
            Return resultado
        End Function

        ''' <summary>
        ''' Destructor de la Clase
        ''' </summary>
        ''' <param name="paramQuienMeLLama">True, Si lo llama la aplicación. False, si lo llama el GC</param>
        Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
            ' - Si ya ha pasado por aquí previamente, salgo
            If Me.IsDisposed Then
                Exit Sub
            End If
            If paramQuienMeLLama Then
                ' - Me libero yo y mis hijos (si es que los hay y puedo acceder)
                If Me.log IsNot Nothing Then
                    Me.log.Dispose()
                    Me.log = Nothing
                End If
                If Me.OpcionesDeBusqueda IsNot Nothing Then
                    Me.OpcionesDeBusqueda.Dispose()
                    Me.OpcionesDeBusqueda = Nothing
                End If
                If Me.DirectorioInicialDeBusquedaDI IsNot Nothing Then
                    ' DirectoryInfo holds no handle, so the reference is just dropped.
                    Me.DirectorioInicialDeBusquedaDI = Nothing
                End If
                If Me.ObjBuscaDirectorios IsNot Nothing Then
                    Me.ObjBuscaDirectorios.Dispose()
                    Me.ObjBuscaDirectorios = Nothing
                End If
                If campoObservableCollectionFicherosEncontradosFI IsNot Nothing Then
                    campoObservableCollectionFicherosEncontradosFI = Nothing
                End If
                ' ContadoresFicheros is ReadOnly, so it is disposed but the property keeps its
                ' reference.
                If Me.ContadoresFicheros IsNot Nothing Then
                    Me.ContadoresFicheros.Dispose()
                End If

                Me.SeEscribeElLog = False

                ' The base class is told only on the application path. The finalizer path releases
                ' nothing.
                MyBase.Dispose(paramQuienMeLLama)
            Else
                ' - NO me libero
                ' - Normalmente libero variables NO gestionadas por NET
                '   (ventajilla import/export con otras tecnologias)
                ' - Y hay que poner mucha atención, porque la liberación de estos recursos
                '   correctamente, la debe de realizar quien lo llama
            End If
        End Sub


#End Region

    End Class


End Namespace
