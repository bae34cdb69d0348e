Imports System.IO

Imports System.Threading
Imports System.Threading.Tasks
Imports System.Collections.ObjectModel
Imports System.Windows

Imports Dll_Wpf_UC_Libreria_2020.Util.Log
Imports Dll_Wpf_UC_Libreria_2020.Util.Directorios
Imports Dll_Wpf_UC_Libreria_2020.Util.Task
Imports Dll_Wpf_UC_Libreria_2020.Util.Interfaces
Imports Dll_Wpf_UC_Libreria_2020.Util.Numeros

Namespace Util.Ficheros.Busquedas
''' <summary>
''' Objetivo: encontrar un directorio inicial a partir del cual se realizará la
''' búsqueda de sub-directorios para generar un árbol de datos.
''' </summary>
''' <remarks></remarks>
Public Class BuscarDirectoriosCqsTask : Inherits VariablesTaskBase : Implements ICommandSencilla
#Region "Campos y propiedades de la clase"

    Public Property OpcionesDeBusqueda As OpcionesDeBusquedaVO
    Public Property DirectorioInicialDeBusquedaDI As DirectoryInfo
    'As New Observable Collection.
    'Lo metí así para su visualizacaión mejor en DEBUG y para tener siempre
    'una colección que me sirva de log avanzado
    Public Property ColeccionDirectoriosObservableDI As New ObservableCollection(Of DirectoryInfo)
    Public ReadOnly ContadoresDirectorios As New BusquedasDiccionarioContadores
    ''' <summary>
    ''' Una variable que guarda la intención del usuario de crearse un log
    ''' Esta propiedad puede ser modificada desde cualquier vista, vínculo con el usuario
    ''' </summary>
    Public Property SeEscribeElLog As Boolean

    Private ObjValidaDirectorios As DirectorioStringValidationRule
    Private log As ILogSencillo2020

    Public Event CanExecuteChanged As EventHandler
    ''' <summary>
    ''' Starts True so the first CanExecute call raises CanExecuteChanged only if the task is not
    ''' ready.
    ''' </summary>
    Private campoCanExecuteAnterior As Boolean = True

#End Region 'Campos y propiedades de la clase

#Region "Constructor de la clase"

    ''' <summary>
    ''' Constructor Base para esta clase.
    ''' </summary>
    Protected Sub New()
        MyBase.New
        OpcionesDeBusqueda = New OpcionesDeBusquedaVO
    End Sub
    ''' <summary>
    ''' Factory Method: Desde C# al no soportarlo directamente el constructor.
    ''' </summary>
    ''' <returns>Devuelve un objeto tipo BuscarDirectoriosCqsTask.</returns>
    ''' <remarks>Implementado para poder utilizarlo en C# sin crear conflictos de ámbito.</remarks>
    Public Overloads Shared Function CreateNew() As BuscarDirectoriosCqsTask
        ' Goes through the protected constructor: default options and no starting folder.
        Return New BuscarDirectoriosCqsTask
    End Function
    Public Sub New(paramOpcionesBusqueda As OpcionesDeBusquedaVO,
                   paramDirectorioInicialDeBusquedaDI As DirectoryInfo)
        Me.New()
        OpcionesDeBusqueda = paramOpcionesBusqueda
        DirectorioInicialDeBusquedaDI = paramDirectorioInicialDeBusquedaDI
    End Sub

    Public Sub New(paramOpcionesBusqueda As OpcionesDeBusquedaVO)
        ' With no starting folder CanExecute returns False until DirectorioInicialDeBusquedaDI is
        ' set.
        Me.New(paramOpcionesBusqueda, Nothing)
    End Sub

    Public Sub New(paramDirectorioInicialDeBusquedaDI As DirectoryInfo)
        Me.New(New OpcionesDeBusquedaVO, paramDirectorioInicialDeBusquedaDI)
    End Sub

    ''' <summary>
    ''' Constructor de la clase
    ''' </summary>
    ''' <param name="paramOpcionesBusqueda">Opciones de búsqueda.</param>
    ''' <param name="paramDirectorioInicialDeBusquedaDI">Directorio inicial de inicio de búsqueda.</param>
    ''' <param name="paramProgress">Mensaje de progreso imprescindible para que la tarea funcione. Imprescindible porque sino los botones de la vista no se activan.</param>
    ''' <param name="paramTokenCancelacion"></param>
    Public Sub New(ByRef paramOpcionesBusqueda As OpcionesDeBusquedaVO,
                   paramDirectorioInicialDeBusquedaDI As DirectoryInfo,
                   paramProgress As IProgress(Of PorcentajeRealizadoEventArgs),
                   paramTokenCancelacion As CancellationToken)
        ' Unlike the other overloads this one skips the parameterless constructor, so no default
        ' OpcionesDeBusquedaVO is created. A Nothing argument stays Nothing.
        MyBase.New(paramProgress, paramTokenCancelacion)
        OpcionesDeBusqueda = paramOpcionesBusqueda
        DirectorioInicialDeBusquedaDI = paramDirectorioInicialDeBusquedaDI
    End Sub

#End Region 'Constructor de la clase

#Region "Funciones de la clase"

    ''' <summary>
    ''' Rellena una colección con todas las opciones de búsqueda existentes en un directorio a partir de una ruta inicial.
    ''' </summary>
    Protected Sub CargarDirectorios()
        ' The collection and the counters are cleared here, so running the same instance twice
        ' gives only the latest results, as in BuscarFicherosCqsTask.
        ColeccionDirectoriosObservableDI.Clear()
        ContadoresDirectorios.Clear()
        ResultadoValidacion = Controls.ValidationResult.ValidResult
        TaskStatus = System.Threading.Tasks.TaskStatus.WaitingForActivation
        IsBusy = True
        Try
            'Paso 1: Iniciar el trabajo.
            If TokenCancelacion <> Nothing Then
                If TokenCancelacion.IsCancellationRequested Then
                    TaskStatus = System.Threading.Tasks.TaskStatus.Canceled
                    ResultadoValidacion = New Controls.ValidationResult(False, "Tarea cancelada por el usuario")
                    ' Exit Try still runs Finally, which clears IsBusy. The log is not created yet
                    ' on this path.
                    Exit Try
                End If
            End If
            If Progress IsNot Nothing Then
                campoPorcentajeTextoInformacion = "Iniciado"
                ProcentajeEvent.Valor100Por100 = 100
                ProcentajeEvent.ValorParcial = 0
                ProcentajeEvent.Identificador = campoPorcentajeTextoInformacion
                Progress.Report(Me.ProcentajeEvent)
            End If
            TaskStatus = System.Threading.Tasks.TaskStatus.Running

            'Paso 1.1 Crear el LOG proyecto.
            If SeEscribeElLog Then
                log = New LogSencillo2020("InformeCargaDirectorios")
            Else
                log = New LogSencillo2020Null
            End If

            'Paso 2: Comprobación del valor inicial de directorio.
            If DirectorioInicialDeBusquedaDI Is Nothing OrElse DirectorioInicialDeBusquedaDI.Exists = False Then
                TaskStatus = System.Threading.Tasks.TaskStatus.Faulted
                Dim strMensaje As String
                Using sw As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                    sw.WriteLine("----")
                    sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
                    sw.WriteLine("Problema detectado: ")
                    sw.WriteLine("El directorio inicial recibido  Tiene un valor NULL. o no existe en el disco")
                    sw.WriteLine("La operación de búsqueda de directorios puede realizarse ")
                    sw.WriteLine("/ Eof")
                    sw.Flush()
                    strMensaje = sw.ToString()
                End Using
                If Progress IsNot Nothing Then
                    campoPorcentajeTextoInformacion = "Error"
                    ProcentajeEvent.Valor100Por100 = 100
                    ProcentajeEvent.ValorParcial = 0
                    ProcentajeEvent.Identificador = strMensaje
                    Progress.Report(Me.ProcentajeEvent)
                End If

                log.WriteEntryError(strMensaje)
                ResultadoValidacion = New Controls.ValidationResult(False, strMensaje)
                log.Close()
                Exit Sub
            End If

            Dim DirectorioInicialString As String
            ' The root path always ends with a directory separator. Children get the same form
            ' before validation in the loop below.
            DirectorioInicialString = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(DirectorioInicialDeBusquedaDI.FullName)

            'Paso 4: Definir el tipo de validador que se utilizará para los directorios que se 'van cargarán.
            ObjValidaDirectorios = New DirectorioStringValidationRule(OpcionesDeBusqueda)
            ObjValidaDirectorios.Validate(DirectorioInicialString)

            log.WriteEntry("Cargado el objeto validador de directorios")
            log.WriteEntry("{0,-35}: [{1}]", " - Buscar (recursivamente) En Subdirectorios    ", ObjValidaDirectorios.OpcionesDeBusqueda.PermitirBusquedasRecursivasEnSubdirectorios)
            log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Raíz De Unidades        ", ObjValidaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades)
            log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios ReadOnly                ", ObjValidaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosReadOnly)
            log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Ocultos                 ", ObjValidaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosOcultos)
            log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Vacíos                  ", ObjValidaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosVacios)
            log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Que No Existen En Disco ", ObjValidaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosQueNoExistenEnDisco)

            log.WriteEntry("Comprobar si el directorio inicial es valido")
            log.WriteEntry("{0,-35}: [{1}]", " - Directorio Inicial De Búsqueda               ", ObjValidaDirectorios.DirectorioQueSeAnalizaString)
            ' The ArgumentException thrown here is caught by the Catch below, so it never leaves
            ' this method. It ends as Faulted with the message in ResultadoValidacion.
            If Not ObjValidaDirectorios.IsValid Then
                Dim strLocalTituloMetodoError = $"{System.Reflection.MethodBase.GetCurrentMethod.Module.Name} |> {System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name}"
                Dim strLocalNombreClase As String = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name
                Dim strParaLogMensajeError As String = String.Empty
                Using sw As New StringWriter
                    sw.WriteLine(".")
                    sw.WriteLine("Problema detectado: ")
                    sw.WriteLine("El directorio inicial no es válido.")
                    sw.WriteLine(ObjValidaDirectorios.ResultadoValidacion.DescripcionProblema)
                    sw.WriteLine("La operación de búsqueda de directorios puede realizarse ")
                    sw.WriteLine(" /Eof")
                    sw.Flush()
                    strParaLogMensajeError = sw.ToString()
                End Using
                log.WriteEntry(MyEventLogEntryType.Error, strParaLogMensajeError)
                Throw New ArgumentException(strParaLogMensajeError)
            End If

            log.WriteEntry("{0,-35}: [{1}]", " - Directorio Inicial De Búsqueda", "Ok")

            '//Paso 5: Iniciar el proceso de obtención de datos.
            log.WriteEntry("{0,-35}", "Iniciando búsqueda y comprobación de directorios")
            ' The root is added here without going through CargarDirectoriosRecursiva. The list
            ' entry is taken from the validator's DirectorioQueSeAnalizaDI, so this call must
            ' follow Validate on the same path. The root also counts as accepted, and its
            ' total-processed count is added just below.
            AuxAñadirDirectorioALaLista(DirectorioInicialString)

            '//Paso 5.1: Como la función no lo va a cargar directamente lo añadimos a los contadores
            ContadoresDirectorios.ZSumarUno(TipoProblemaValidacionE.ContadorTotalTratados.ToString)


            '//Paso 6: Realizando FOR para el resto de elementos.
            If TokenCancelacion <> Nothing Then
                If TokenCancelacion.IsCancellationRequested Then
                    TaskStatus = TaskStatus.Canceled
                    ResultadoValidacion = New Controls.ValidationResult(False, "Tarea cancelada por el usuario")

                    log.WriteEntryWarning("Tarea cancelada por el usuario")
                    Exit Try
                End If
            End If

            If Progress IsNot Nothing Then
                campoPorcentajeTextoInformacion = "Iniciado"
                ProcentajeEvent.Valor100Por100 = 100
                ProcentajeEvent.ValorParcial += 1
                ' Same wrapping counter as in the recursive step: after 98 the next report shows
                ' 0.
                If ProcentajeEvent.ValorParcial > 98 Then ProcentajeEvent.ValorParcial = 0
                ProcentajeEvent.Identificador = String.Format("Directorio ({0,4}) - {1}", ContadoresDirectorios.ZGetValor(TipoProblemaValidacionE.ContadorTotalTratados), DirectorioInicialString)
                Progress.Report(ProcentajeEvent)
            End If
            ' With this option off only the starting folder is validated and collected. When on,
            ' every accepted child is walked to full depth.
            If OpcionesDeBusqueda.PermitirBusquedasRecursivasEnSubdirectorios Then
                For Each directorio As String In System.IO.Directory.GetDirectories(DirectorioInicialString)
                    Dim DirectorioString As String
                    DirectorioString = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(directorio)
                    CargarDirectoriosRecursiva(DirectorioString)
                Next
            End If
            ' Worked example: a root with three children, one rejected, gives processed 4,
            ' accepted 3, rejected 1.
            log.WriteEntry(ContadoresDirectorios.ZToInforme)

            'Paso 9: Componiendo el la salida de mensaje
            If TaskStatus = System.Threading.Tasks.TaskStatus.Canceled Then
                ResultadoValidacion = New Controls.ValidationResult(False, "Tarea cancelada por el usuario")
                log.WriteEntryWarning("Tarea cancelada por el usuario")
            Else
                TaskStatus = System.Threading.Tasks.TaskStatus.RanToCompletion
            End If
        Catch ex As Exception
            TaskStatus = System.Threading.Tasks.TaskStatus.Faulted
            Dim strMensaje As String
            Using sw As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
                sw.WriteLine("Error no previsto en el proceso (TASK) de búsqueda de directorios.")
                sw.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    sw.WriteLine("Message: [{0}]", ex.Message)
                End If
                sw.WriteLine("/ Eof")
                sw.Flush()
                strMensaje = sw.ToString()
            End Using
            If Progress IsNot Nothing Then
                campoPorcentajeTextoInformacion = "Error"
                ProcentajeEvent.Valor100Por100 = 100
                ProcentajeEvent.ValorParcial = 0
                ProcentajeEvent.Identificador = strMensaje
                Progress.Report(Me.ProcentajeEvent)
            End If

            log.WriteEntryError(strMensaje)
            ResultadoValidacion = New Controls.ValidationResult(False, strMensaje)
        Finally
            ' The log may be Nothing when cancellation happened before it was created.
            If log IsNot Nothing Then log.Close()
            IsBusy = False
        End Try
    End Sub


    ''' <summary>
    ''' Carga recursivamente los sub-directorios válidos a partir de un directorio.
    ''' </summary>
    ''' <param name="ParamDirectorioString"></param>
    Protected Sub CargarDirectoriosRecursiva(paramDirectorioString As String)

        'Paso 1: saber el número 
        'Añadido por si es la primera vez.
        ContadoresDirectorios.ZSumarUno(TipoProblemaValidacionE.ContadorTotalTratados.ToString)

        'Iniciar el proceso de obtención de datos.
        If TokenCancelacion <> Nothing Then
            If TokenCancelacion.IsCancellationRequested Then
                TaskStatus = TaskStatus.Canceled
                ' Returning only ends this call. The parent loops still call the remaining
                ' siblings, and each one adds to the total-processed count before returning here.
                Exit Sub
            End If
        End If


        If Progress IsNot Nothing Then
            campoPorcentajeTextoInformacion = "Carga recursiva"
            ProcentajeEvent.Valor100Por100 = 100
            ProcentajeEvent.ValorParcial += 1
            ' The total folder count is unknown in advance, so ValorParcial cycles 1 to 98 and
            ' then resets to 0, out of 100, as an activity indicator rather than a real
            ' percentage.
            If ProcentajeEvent.ValorParcial > 98 Then ProcentajeEvent.ValorParcial = 0
            ProcentajeEvent.Identificador = String.Format("Directorio ({0,4}) - {1}", ContadoresDirectorios.ZGetValor(TipoProblemaValidacionE.ContadorTotalTratados), paramDirectorioString)
            Progress.Report(ProcentajeEvent)
        End If

        ' The validator is shared across the whole walk, and each Validate overwrites its state.
        ' IsValid, ResultadoValidacion and DirectorioQueSeAnalizaDI must be read before the next
        ' recursive call validates another folder.
        ObjValidaDirectorios.Validate(paramDirectorioString)
        ' A rejected folder is counted under its problem type and under total rejected, and its
        ' sub-folders are never visited or counted.
        If Not ObjValidaDirectorios.IsValid Then
            Dim logLocalRechazo = New LineaLog2020(MyEventLogEntryType.Warning, ObjValidaDirectorios.ResultadoValidacion.DescripcionProblema)
            log.WriteEntry(logLocalRechazo)
            'Contador cuantos repetidos.
            ContadoresDirectorios.ZSumarUno(ObjValidaDirectorios.ResultadoValidacion.TipoProblema.ToString)
            ContadoresDirectorios.ZSumarUno(TipoProblemaValidacionE.ContadorTotalRechazados.ToString)
        Else
            'Añado los directorios a la lista
            AuxAñadirDirectorioALaLista(paramDirectorioString)

            'Programa que se llama recursivamente.
            For Each directorio As String In System.IO.Directory.GetDirectories(paramDirectorioString)
                Dim DirectorioString As String
                DirectorioString = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(directorio)
                ' Directory.GetDirectories throws on folders it cannot read. That exception
                ' reaches the Catch in CargarDirectorios, so the whole run ends Faulted. Folders
                ' already collected stay in the collection.
                CargarDirectoriosRecursiva(DirectorioString)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Esta función solo la tenemos porque se repite exactamente el mismo código
    ''' </summary>
    ''' <param name="paramDirectorioString">Directorios a analizar.</param>
    Protected Sub AuxAñadirDirectorioALaLista(paramDirectorioString As String)
        'Añadiendo cada directorio hallado a la lista
        ColeccionDirectoriosObservableDI.Add(ObjValidaDirectorios.DirectorioQueSeAnalizaDI)
        log.WriteEntry(" {0} ", paramDirectorioString)
        ' Each accepted folder, including the root, adds one here.
        ContadoresDirectorios.ZSumarUno(TipoProblemaValidacionE.ContadorTotalAceptados.ToString)
    End Sub

    ''' <summary>
    ''' Incluido para evitar problemas con la interface ICommandSencilla
    ''' </summary>
    Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
        Dim NuevoCampoCanExecute As Boolean = True

        'Lógica comprobar si está preparado para realizar el proceso.
        If DirectorioInicialDeBusquedaDI Is Nothing Then NuevoCampoCanExecute = False


        ' The event fires only when the result changes, not on every call.
        If Not (Object.Equals(campoCanExecuteAnterior, NuevoCampoCanExecute)) Then
            campoCanExecuteAnterior = NuevoCampoCanExecute
            RaiseEvent CanExecuteChanged(Me, New EventArgs)
        End If
        Return NuevoCampoCanExecute
    End Function

    ''' <summary>
    ''' Incluido para evitar problemas con la interface ICommandSencilla
    ''' </summary>
    Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
        CargarDirectorios()
    End Sub

    Public Function ToInforme() As String
        Using sw As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
            sw.WriteLine("----")
            sw.WriteLine("{0,-50}: [{1}]", " Clase", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
            ' "F" formats with the current culture, as in the error report of CargarDirectorios.
            sw.WriteLine("{0,-50}: [{1}]", " - Fecha local ", Date.Now.ToString("F"))
            sw.WriteLine("{0,-50}: [{1}]", " - Se escribe el informe Log                    ", SeEscribeElLog)
            sw.WriteLine("-------------------------------------")
            sw.WriteLine("{0,-50}: [{1}]", " - Buscar (recursivamente) En Subdirectorios    ", OpcionesDeBusqueda.PermitirBusquedasRecursivasEnSubdirectorios)
            sw.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Raíz De Unidades        ", OpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades)
            sw.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios ReadOnly                ", OpcionesDeBusqueda.PermitirDirectoriosReadOnly)
            sw.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Ocultos                 ", OpcionesDeBusqueda.PermitirDirectoriosOcultos)
            sw.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Vacíos                  ", OpcionesDeBusqueda.PermitirDirectoriosVacios)
            sw.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Que No Existen En Disco ", OpcionesDeBusqueda.PermitirDirectoriosQueNoExistenEnDisco)
            ' Requires DirectorioInicialDeBusquedaDI to be set. A Nothing value throws here.
            sw.WriteLine("{0,-50}: [{1}]", " - Directorio Inicial De Búsqueda               ", DirectorioInicialDeBusquedaDI.FullName)
            sw.WriteLine("-------------------------------------")


            ' The counters are only printed when at least one folder was collected.
            If ColeccionDirectoriosObservableDI Is Nothing OrElse ColeccionDirectoriosObservableDI.Count < 1 Then
                sw.WriteLine("No hay directorios listados")
            Else
                sw.WriteLine("Lista de directorios")
                For Each item As DirectoryInfo In ColeccionDirectoriosObservableDI
                    sw.WriteLine(" - {0}", item.FullName)
                Next
                sw.WriteLine(ContadoresDirectorios.ZToInforme)
            End If
            sw.WriteLine(" /Eof")
            sw.Flush()
            Return sw.ToString()
        End Using

    End Function

    ''' <summary>
    ''' Destruye los recursos utilizados dentro de esta clase
    ''' </summary>
    ''' <param name="paramQuienMeLLama">True se están destruyendo las variables de la clase. 
    ''' False ya han sido destruidas por el GarbageCollector.</param>
    Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
        If IsDisposed = False Then
            If paramQuienMeLLama = True Then
                If log IsNot Nothing Then
                    log.Dispose()
                    log = Nothing
                End If
                If OpcionesDeBusqueda IsNot Nothing Then
                    OpcionesDeBusqueda.Dispose()
                    OpcionesDeBusqueda = Nothing
                End If
                If ObjValidaDirectorios IsNot Nothing Then
                    ObjValidaDirectorios.Dispose()
                    ObjValidaDirectorios = Nothing
                End If
                If DirectorioInicialDeBusquedaDI IsNot Nothing Then
                    DirectorioInicialDeBusquedaDI = Nothing
                End If
                If ColeccionDirectoriosObservableDI IsNot Nothing Then
                    ColeccionDirectoriosObservableDI.Clear()
                    ColeccionDirectoriosObservableDI = Nothing
                End If
                If ContadoresDirectorios IsNot Nothing Then
                    ' ContadoresDirectorios is ReadOnly, so it is disposed but cannot be set to
                    ' Nothing.
                    ContadoresDirectorios.Dispose()
                End If
            End If
            SeEscribeElLog = False

            MyBase.Dispose(True)
        End If
    End Sub

#End Region 'Funciones de la clase
End Class
End Namespace
