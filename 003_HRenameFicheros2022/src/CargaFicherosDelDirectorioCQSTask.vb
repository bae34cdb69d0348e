' Reads the files in one folder into an observable FileInfo collection by running a
' BuscarFicherosCqsTask with fixed search options, with recursion into subfolders turned off. Each
' run is recorded through the status, busy flag and validation result inherited from
' VariablesTaskBase. The folder comes from a constructor, Create or the DirectorioInicialDI
' property. ExecuteTrabajo then calls Refresh, which first asks CanExecute whether the folder is
' set, exists and holds files. Refresh writes a report file into that same folder unless
' SeEscribeElLog is False, hands its progress reporter and cancellation token to the search, and
' copies the search result into the collection.
Imports Dll_Wpf_UC_Libreria_2020.Util.Numeros
Imports Dll_Wpf_UC_Libreria_2020.Util.Task
Imports Dll_Wpf_UC_Libreria_2020.Util.Ficheros.Busquedas
Imports Dll_Wpf_UC_Libreria_2020.Util.Interfaces
Imports Dll_Wpf_UC_Libreria_2020.Util.Estructuras
Imports System.IO
Imports Dll_Wpf_UC_Libreria_2020.Util.Log
Imports System.Reflection
Imports System.Threading
Imports Dll_Wpf_UC_Libreria_2020.Util.Directorios
Imports System.Collections.ObjectModel
Imports System.Windows.Controls

''' <summary>
''' 
''' Punto de partida para Clases Arquitectura Command Query Separation:
'''   http://es.wikipedia.org/wiki/Command_Query_Responsibility_Segregation
''' 
''' Lee todos los ficheros del directorio DirectorioInicialDI y los almacena en una colección
''' DirectorioInicialDI es (Inyección de Propiedades)
''' 
''' </summary>
''' <remarks></remarks>
Public Class CargaFicherosDelDirectorioCQSTask
    Inherits VariablesTaskBase
    Implements ICommandSencilla

    ''' <summary>
    ''' Todos los ficheros del directorio
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ColeccionObservableFicherosDelDirectorioFI As ObservableCollection(Of FileInfo)
    ''' <summary>
    ''' Dice cuantos ficheros hay en el directorio
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property CountFicherosDirectorio As Integer
        Get
            ' Returns 0 instead of failing when the collection is Nothing, which is its state
            ' after Dispose; otherwise it gives the count of files loaded by the last Refresh.
            If ColeccionObservableFicherosDelDirectorioFI Is Nothing Then
                Return 0
            Else
                Return ColeccionObservableFicherosDelDirectorioFI.Count
            End If
        End Get
    End Property
    ''' <summary>
    ''' Del cual se sacan todos los ficheros (los lee)
    ''' Esto es una Inyección de propiedades
    ''' </summary>
    Private campoDirectorioInicialDI As System.IO.DirectoryInfo
    ''' <summary>
    ''' The setter keeps the current DirectoryInfo when the new path differs only in letter case:
    ''' C:\Fotos followed by c:\FOTOS upper-case to the same text, so no assignment happens. A
    ''' Nothing on either side is treated as a change and assigned.
    ''' </summary>
    Property DirectorioInicialDI As DirectoryInfo
        Get
            Return campoDirectorioInicialDI
        End Get
        Set(value As DirectoryInfo)
            Dim hayCambio As Boolean = False

            If campoDirectorioInicialDI Is Nothing AndAlso value Is Nothing Then
                hayCambio = False
            End If
            If campoDirectorioInicialDI Is Nothing OrElse value Is Nothing Then
                hayCambio = True
            Else
                If Not String.Equals(campoDirectorioInicialDI.FullName.ToUpper(), value.FullName.ToUpper()) Then
                    hayCambio = True
                End If
            End If

            If hayCambio Then
                campoDirectorioInicialDI = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Se escribe el informe for default
    ''' </summary>
    ''' <remarks>
    ''' Para la rutina de test no se puede escribir ya
    ''' que se está ejecutando muchas veces
    ''' </remarks>
    Private Const ESCRIBO_EL_INFORME_LOG As Boolean = True
    ''' <summary>
    ''' Llevo el LOG
    ''' </summary>
    Private Log As ILogSencillo2020
    ''' <summary>
    ''' When False, Refresh logs to a LogSencillo2020Null instead of creating the report file inside
    ''' the folder being read.
    ''' </summary>
    Property SeEscribeElLog As Boolean = True


    ''' <summary>
    ''' Starts with an empty collection and no folder; an instance made this way, as CreateNew does,
    ''' fails CanExecute until DirectorioInicialDI is assigned.
    ''' </summary>
    Protected Sub New()
        Me.ColeccionObservableFicherosDelDirectorioFI = New ObservableCollection(Of FileInfo)
        Me.campoDirectorioInicialDI = Nothing
    End Sub
    Public Shared Function CreateNew() As CargaFicherosDelDirectorioCQSTask
        Dim ElNuevo As CargaFicherosDelDirectorioCQSTask
        ElNuevo = New CargaFicherosDelDirectorioCQSTask()
        Return ElNuevo
    End Function
    Public Shared Function Create(paramDirectorioInicialDI As DirectoryInfo) As CargaFicherosDelDirectorioCQSTask
        Dim ElNuevo As CargaFicherosDelDirectorioCQSTask
        ElNuevo = New CargaFicherosDelDirectorioCQSTask
        ' Builds a new DirectoryInfo from the path so the task keeps its own object rather than
        ' the caller's; a Nothing argument fails here on FullName.
        ElNuevo.DirectorioInicialDI = New DirectoryInfo(paramDirectorioInicialDI.FullName)
        Return ElNuevo
    End Function
    ''' <summary>
    ''' Del cual se sacan todos los ficheros (los lee)
    ''' </summary>
    Public Sub New(paramDirectorioInicialDI As DirectoryInfo)
        Me.New()
        Me.DirectorioInicialDI = New DirectoryInfo(paramDirectorioInicialDI.FullName)
    End Sub
    ''' <summary>
    ''' Del cual se sacan todos los ficheros (los lee)
    ''' </summary>
    Public Sub New(paramDirectorioInicialDI As DirectoryInfo,
                   paramProgress As IProgress(Of PorcentajeRealizadoEventArgs),
                   paramTokenCancelacion As CancellationToken)
        Me.New()
        Me.DirectorioInicialDI = New DirectoryInfo(paramDirectorioInicialDI.FullName)
        ' The progress reporter and cancellation token are not used directly by this class;
        ' Refresh passes them on to the file search.
        MyBase.Progress = paramProgress
        MyBase.TokenCancelacion = paramTokenCancelacion
    End Sub


    Public Sub Refresh()

        ' A validation failure ends the run as Faulted before any log exists, so no report file is
        ' written; CanExecute has already left the reason in ResultadoValidacion.
        If Not Me.CanExecute() Then
            MyBase.TaskStatus = TaskStatus.Faulted
            MyBase.IsBusy = False
            Exit Sub
        End If


        '--------
        ' Crear el Log
        '--------
        Dim directorioEntrada As String
        directorioEntrada = Me.DirectorioInicialDI.FullName
        ' The trailing separator is needed because the report path is built by plain concatenation
        ' of folder and file name.
        directorioEntrada = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(directorioEntrada)
        Dim nombreFichero As String
        ' The class name goes into the file name, e.g.
        ' C:\Fotos\InformeProcesoCargaFicherosDelDirectorioCQSTask.LandavelLog, so renaming the
        ' class renames the report. The report lands inside the folder being read.
        nombreFichero = MethodBase.GetCurrentMethod().DeclaringType.Name
        nombreFichero = $"InformeProceso{nombreFichero}"
        Dim extension As String
        extension = "LandavelLog"
        Dim ficheroDestinoInforme As System.IO.FileInfo
        ficheroDestinoInforme = New FileInfo($"{directorioEntrada}{nombreFichero}.{extension}")

        If Me.SeEscribeElLog Then
            Log = New LogSencillo2020(ficheroDestinoInforme)
        Else
            Log = New LogSencillo2020Null
        End If

        Log.WriteEntry("--------")
        Log.WriteEntry("Proceso [{0}]", MethodBase.GetCurrentMethod().DeclaringType.Name)
        Log.WriteEntry("--------")
        Log.WriteEntry("Este proceso se encarga de leer todos los ficheros de un directorio ")
        Log.WriteEntry("y cargarlos en una colección (FileInfo) de ficheros")
        Log.WriteEntry("Directorio Leído [{0}] ", Me.DirectorioInicialDI.FullName)
        Log.WriteEntry("--------")

        '--------
        ' En todos las Tasks (tareas) se pueden hacer Reports de la Situación
        ' estamos informando del estado en el que se encuentra
        '--------
        Dim ContadoresFinTareaAntesDeInicio As DiccionarioContadores
        ' Created before the Try so the Finally block can always write and dispose it, even when
        ' the search never runs; on success it is replaced by a clone of the search's counters.
        ContadoresFinTareaAntesDeInicio = New DiccionarioContadores

        ' Status moves to Created, then to Running inside the Try, then to RanToCompletion,
        ' Canceled or Faulted; Canceled and Faulted are not written to the report.
        MyBase.TaskStatus = TaskStatus.Created
        MyBase.IsBusy = True
        Log.WriteEntry($"TaskStatus..: [{MyBase.TaskStatus.ToString}] ")

        Try

            MyBase.TaskStatus = TaskStatus.Running
            MyBase.IsBusy = True
            Log.WriteEntry($"TaskStatus..: [{MyBase.TaskStatus.ToString}] ")

            Me.ColeccionObservableFicherosDelDirectorioFI = New ObservableCollection(Of FileInfo)

            ' The completed-progress value inherited from the base class is set back to 0 so a
            ' repeated Refresh starts from zero.
            Me.campoPorcentajeTareaRealizada = 0
            '--------
            ' Modificación 2018.11.07 
            '--------
            Me.campoPorcentajeValor100x100Trabajo = Me.CountFicherosDirectorio


            Log.WriteEntry("Iniciando el proceso de lectura de ficheros del directorio")

            '--------
            ' Creamos el Objeto Validador de Ficheros
            '--------
            Using opcionesDeBusquedaValidador As OpcionesDeBusquedaVO = New OpcionesDeBusquedaVO

                ' Reset comes first, then each option this task relies on is set explicitly below,
                ' and the same values are echoed to the report.
                opcionesDeBusquedaValidador.Reset()

                '--------
                ' Creamos un Validador de Ficheros a nuestro Gusto
                '--------
                opcionesDeBusquedaValidador.PermitirBusquedasRecursivasEnSubdirectorios = False
                '
                opcionesDeBusquedaValidador.PermitirDirectoriosOcultos = False
                ' Folders must exist on disk and must not be hidden, read-only or empty; a drive
                ' root such as C:\ is allowed.
                opcionesDeBusquedaValidador.PermitirDirectoriosQueNoExistenEnDisco = False
                opcionesDeBusquedaValidador.PermitirDirectoriosRaizDeUnidades = True
                opcionesDeBusquedaValidador.PermitirDirectoriosReadOnly = False
                opcionesDeBusquedaValidador.PermitirDirectoriosVacios = False
                '
                opcionesDeBusquedaValidador.PermitirFicherosOcultos = False
                ' Files must exist on disk and must not be hidden, while read-only and zero-length
                ' files are accepted.
                opcionesDeBusquedaValidador.PermitirFicherosQueNoExistenEnDisco = False
                opcionesDeBusquedaValidador.PermitirFicherosReadOnly = True
                opcionesDeBusquedaValidador.PermitirFicherosVacios = True
                '

                Log.WriteEntry(" ---")
                Log.WriteEntry("Cargado el objeto VALIDADOR de Ficheros")
                Log.WriteEntry(" ---")
                ' The labels are longer than the 35-character minimum width of {0,-35}, so the
                ' column alignment in the report comes from the trailing spaces inside each label.
                Log.WriteEntry("{0,-35}: [{1}]", " - Buscar (recursivamente) En Subdirectorios    ", opcionesDeBusquedaValidador.PermitirBusquedasRecursivasEnSubdirectorios)
                Log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Raíz De Unidades        ", opcionesDeBusquedaValidador.PermitirDirectoriosRaizDeUnidades)
                Log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios ReadOnly                ", opcionesDeBusquedaValidador.PermitirDirectoriosReadOnly)
                Log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Ocultos                 ", opcionesDeBusquedaValidador.PermitirDirectoriosOcultos)
                Log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Vacíos                  ", opcionesDeBusquedaValidador.PermitirDirectoriosVacios)
                Log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Que No Existen En Disco ", opcionesDeBusquedaValidador.PermitirDirectoriosQueNoExistenEnDisco)
                Log.WriteEntry(" ---")
                Log.WriteEntry("{0,-35}: [{1}]", " - Permitir Ficheros ReadOnly                   ", opcionesDeBusquedaValidador.PermitirFicherosReadOnly)
                Log.WriteEntry("{0,-35}: [{1}]", " - Permitir Ficheros Ocultos                    ", opcionesDeBusquedaValidador.PermitirFicherosOcultos)
                Log.WriteEntry("{0,-35}: [{1}]", " - Permitir Ficheros Vacíos                     ", opcionesDeBusquedaValidador.PermitirFicherosVacios)
                Log.WriteEntry("{0,-35}: [{1}]", " - Permitir Ficheros Que No Existen En Disco    ", opcionesDeBusquedaValidador.PermitirFicherosQueNoExistenEnDisco)
                Log.WriteEntry(" ---")

                ' The search receives this task's options, folder, progress reporter and
                ' cancellation token, so progress and cancellation flow through it; Using disposes
                ' it on every exit, including the early cancellation exit.
                Using buscadorFicheros As BuscarFicherosCqsTask = New BuscarFicherosCqsTask(opcionesDeBusquedaValidador,
                                                                Me.DirectorioInicialDI,
                                                                MyBase.Progress,
                                                                MyBase.TokenCancelacion)

                    ' The search's own report is switched off so only this task's report file is
                    ' written; its results are read as soon as ExecuteTrabajo returns.
                    buscadorFicheros.SeEscribeElLog = False
                    buscadorFicheros.ExecuteTrabajo()
                    ' A cancelled search ends the load as cancelled, with the search's own result.
                    If buscadorFicheros.TaskStatus = TaskStatus.Canceled Then
                        MyBase.TaskStatus = TaskStatus.Canceled
                        MyBase.ResultadoValidacion = buscadorFicheros.ResultadoValidacion
                        ' Leaving here still disposes both Using objects and runs Finally, which
                        ' clears IsBusy, writes the still-empty counters and closes the log; the
                        ' collection stays empty.
                        Exit Sub
                    End If

                    Log.WriteEntry("Búsqueda")
                    Log.WriteEntry("Se han encontrado [{0}] ficheros en el directorio", buscadorFicheros.ListaFicherosOfFileInfo.Count)

                    '--------
                    ' Clono los Contadores Ejecutados Para el futuro informe
                    '--------
                    ContadoresFinTareaAntesDeInicio = CType(buscadorFicheros.ContadoresFicheros, DiccionarioContadores).ToClone

                    ' Files are copied in the order the search listed them, and each one is also
                    ' written to the report as a line built by the base class.
                    Me.ColeccionObservableFicherosDelDirectorioFI = New ObservableCollection(Of FileInfo)
                    For Each unFichero As FileInfo In buscadorFicheros.ListaFicherosOfFileInfo
                        Me.ColeccionObservableFicherosDelDirectorioFI.Add(unFichero)
                        Log.WriteEntry(MyBase.ComponerMensajeParaErrorContent(True, unFichero, "", "", ""))
                    Next

                End Using

            End Using

            ' Completion is set before the summary is built, so the successful ValidationResult is
            ' produced only after the copy loop has finished.
            MyBase.TaskStatus = TaskStatus.RanToCompletion
            MyBase.IsBusy = False
            Log.WriteEntry($"TaskStatus..: [{MyBase.TaskStatus.ToString}] ")

            Log.WriteEntry("/Eof - proceso de lectura de ficheros del directorio")

            '--------
            ' INI - Informe e indicación del Estado
            '--------
            Dim textoInformeParaResult As String

            Using informe As StringWriter = New StringWriter()

                informe.WriteLine("Finalizada (sin problemas) la búsqueda de ficheros ")
                informe.WriteLine("Directorio [{0}] ", Me.DirectorioInicialDI.FullName)
                informe.WriteLine("Se han encontrado [{0}] ficheros", Me.ColeccionObservableFicherosDelDirectorioFI.Count)

                informe.Flush()
                textoInformeParaResult = informe.ToString()

            End Using

            ' ResultadoValidacion carries True plus the three-line summary; a folder with 12
            ' accepted files, for example, reports Se han encontrado [12] ficheros.
            MyBase.ResultadoValidacion = New ValidationResult(True, textoInformeParaResult)
            '--------
            ' INI - Informe e indicación del Estado
            '--------


        Catch ex As Exception

            ' Any exception ends the run as Faulted, with its message as the failed result; files
            ' already added before the failure stay in the collection.
            MyBase.TaskStatus = TaskStatus.Faulted
            MyBase.IsBusy = False
            MyBase.ResultadoValidacion = New ValidationResult(False, ex.Message)

        Finally

            ' Cleared on every exit from the Try, including the cancellation exit, which does not
            ' reset the flag itself.
            MyBase.IsBusy = False

            ' Writes either the cloned search counters or, when the search was cancelled or never
            ' reached, the empty dictionary made before the Try.
            Log.WriteEntry(ContadoresFinTareaAntesDeInicio.ZToInforme)

            ' Closing here releases the report file on success, cancellation and failure alike.
            Log.Close()
            ContadoresFinTareaAntesDeInicio.Dispose()


        End Try




    End Sub


#Region "Implementación Interface ICommand"

    Public Event CanExecuteChanged As EventHandler

    ''' <summary>
    ''' Starts as True, so the first CanExecute that returns False raises CanExecuteChanged, while a
    ''' first call that returns True does not.
    ''' </summary>
    Dim campoCanExecuteAnterior As Boolean = True
    ''' <summary>
    ''' Implementación Funcional De la Interface ICommand
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute


        ' The checks run in order, and each later one runs only if the earlier passed, so Exists
        ' and GetFiles are never reached on a Nothing folder; the first failing check sets
        ' ResultadoValidacion.
        Dim hayDatosCorrectos As Boolean

        hayDatosCorrectos = True

        '---VALIDACIONES-----
        If hayDatosCorrectos Then
            If Me.DirectorioInicialDI Is Nothing Then
                MyBase.ResultadoValidacion = New ValidationResult(False, "El directorio (DirectorioInicialDI) donde se buscaran los ficheros tiene un valor NULL")
                hayDatosCorrectos = False
            End If
        End If
        If hayDatosCorrectos Then
            If Not Me.DirectorioInicialDI.Exists Then
                MyBase.ResultadoValidacion = New ValidationResult(False, "El directorio (DirectorioInicialDI) donde se buscaran los ficheros  no existe")
                hayDatosCorrectos = False
            End If
        End If
        If hayDatosCorrectos Then
            ' GetFiles lists only files directly in the folder, so a folder holding only
            ' subfolders is rejected.
            If Me.DirectorioInicialDI.GetFiles.Count = 0 Then
                MyBase.ResultadoValidacion = New ValidationResult(False, "El directorio (DirectorioInicialDI) donde se buscaran los ficheros  no tiene ningún fichero")
                hayDatosCorrectos = False
            End If
        End If

        ' The event fires only when the answer flips: calls returning True, False, False raise it
        ' once, on the second call.
        If Not Object.Equals(campoCanExecuteAnterior, hayDatosCorrectos) Then
            campoCanExecuteAnterior = hayDatosCorrectos
            RaiseEvent CanExecuteChanged(Me, New EventArgs())
        End If

        Return hayDatosCorrectos

    End Function

    ''' <summary>
    ''' Runs the load synchronously on the calling thread through Refresh.
    ''' </summary>
    Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
        Me.Refresh()
    End Sub
#End Region

    ''' <summary>
    ''' Runs only once, and only when called with True; clearing the folder goes through the
    ''' DirectorioInicialDI setter, and afterwards CountFicherosDirectorio reports 0.
    ''' </summary>
    Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)

        If Not Me.IsDisposed Then

            If paramQuienMeLLama Then


                If Not Me.ColeccionObservableFicherosDelDirectorioFI Is Nothing Then
                    Me.ColeccionObservableFicherosDelDirectorioFI = Nothing
                End If

                If Not Me.DirectorioInicialDI Is Nothing Then
                    Me.DirectorioInicialDI = Nothing
                End If


                MyBase.Dispose(True)

            Else

            End If

        End If

    End Sub


End Class
