Imports System.IO
Imports System.Windows.Controls
Imports Dll_Wpf_UC_Libreria_2020.Util.IO
Imports Dll_Wpf_UC_Libreria_2020.Util.Log
Imports Dll_Wpf_UC_Libreria_2020.Util.Numeros
Imports Dll_Wpf_UC_Libreria_2020.Util.Task
Imports Dll_Wpf_UC_Libreria_2020.Util.Interfaces

''' <summary>
''' Renames every item of the collection in one synchronous pass. It logs each result, counts
''' accepted and rejected renames, reports progress and checks cancellation before each item.
''' </summary>
Public Class RenameFicherosSeleccionadosTask
    Inherits VariablesTaskBase
    Implements ICommandSencilla

    Public ReadOnly Property ColeccionFicherosSeleccionados As RenameColeccion

    Protected Sub New()
        MyBase.New()
        ' Runs after the property initializer, so the report log is off unless the caller sets
        ' SeEscribeElLog to True.
        Me.SeEscribeElLog = False
        Me._ColeccionFicherosSeleccionados = New RenameColeccion
    End Sub

    Public Shared Function CreateNew() As RenameFicherosSeleccionadosTask
        Dim resultado As New RenameFicherosSeleccionadosTask()
        Return resultado
    End Function

    Public Sub New(paramColeccionFicherosSeleccionados As RenameColeccion)
        Call Me.New()

        ' A Nothing or empty argument leaves the empty collection. The same RenameItem instances
        ' are shared, not cloned.
        If paramColeccionFicherosSeleccionados IsNot Nothing AndAlso paramColeccionFicherosSeleccionados.Count > 0 Then
            For Each itemInterno In paramColeccionFicherosSeleccionados
                Me.ColeccionFicherosSeleccionados.Add(itemInterno)
            Next
        End If

    End Sub

#Region "Variables privadas del Task"
    Const ESCRIBO_EL_INFORME_LOG As Boolean = True

    Private Log As ILogSencillo2020
    Public Property SeEscribeElLog As Boolean = True
#End Region

#Region "Metodos propios del Proceso -> PROCESO DE CAMBIO DE NOMBRES"


    ''' <summary>
    ''' Método que se se encarga de cambiar el nombre al fichero existente
    ''' de acuerdo al Formato establecido
    ''' </summary>
    Private Sub ExecuteTareaCambioNombres()

        'Instrucciones de mas antes de empezar el proceso
        If Not Me.CanExecute() Then
            'Cambiamos el estado del proceso que se ha cancelado
            Me.TaskStatus = TaskStatus.Faulted
            Me.IsBusy = False
            Return
        End If

        'Sacamos el path el primer elemento de la colección
        Dim Directorio = Me.ColeccionFicherosSeleccionados(0).FicheroOriginalViejoNF.Ruta
        ' The class name is used, so every run of this task targets the same report file name in
        ' that folder.
        Dim NombreInforme = $"InformeProceso{System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name}"
        Dim ExtensionInforme = "LandavelLog"
        Dim ficheroLOG As New FileInfo($"{Directorio}{NombreInforme}.{ExtensionInforme}")
        If (Me.SeEscribeElLog) Then
            Me.Log = New LogSencillo2020(ficheroLOG)
        Else
            ' The null log lets every later WriteEntry and Close run without checks.
            Me.Log = New LogSencillo2020Null
        End If

        Me.Log.WriteEntry("--------")
        Me.Log.WriteEntry("Proceso [{0}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
        Me.Log.WriteEntry("--------")
        Me.Log.WriteEntry("Este proceso se encarga de cambiar el nombre de los ficheros que se reciben por parámetro")
        Me.Log.WriteEntry("--------")

        '-------------------------------
        'INICIO VARIABLES DE LA TAREA
        '-------------------------------
        'Variables del Task
        Dim mensaje As String
        'Total registros cargados
        Dim ControlContadores As New DiccionarioContadores

        '-------------------------------
        'FIN VARIABLES DE LA TAREA
        '-------------------------------
        'Hasta aqui las variables comunes
        Me.TaskStatus = TaskStatus.Created
        Me.IsBusy = True
        Me.Log.WriteEntry($"TaskStatus..: [{Me.TaskStatus.ToString}] ")
        '-------------------
        'Inicio del proceso
        '-------------------
        Try
            '-----------------------------------------------------------
            'Este 'TaskStatus.Running' no lo puedo cambiar 
            '-> ¿Quiere decir que este Task nunca se ejecutara en un Thread independiente?
            '-----------------------------------------------------------
            Me.TaskStatus = TaskStatus.Running

            'Indicamos que el estado sigue siendo ocupado, 
            '-> significa que aún no ha acabado
            Me.IsBusy = True
            Me.Log.WriteEntry($"TaskStatus..: [{Me.TaskStatus.ToString}] ")

            'Valores para el reporteo de valores
            Me.campoPorcentajeTareaRealizada = 0
            ' The total for progress is the item count. ValorParcial then counts the items already
            ' processed.
            Me.campoPorcentajeValor100x100Trabajo = Me.ColeccionFicherosSeleccionados.Count

            'Inicio de su trabajo de salvarguarda
            Me.Log.WriteEntry("Iniciando el proceso del cambio de nombres")

            'Operaciones antes de empezar
            '-----------------------------------------------------------------------------
            'Inicializamos las variables del renombramiento de ficheros
            Using WorkFileRename As Varios.FileRenameCqs2021 = Varios.FileRenameCqs2021.CreateNew()

                'Proceso de cambio de nombres
                For Each item As RenameItem In ColeccionFicherosSeleccionados

                    'Sumamos uno al conjunto total de ficheros Tratados
                    ControlContadores.ZSumarUnoTotalTratados()

                    ' Checked once per item before renaming, so files already renamed stay
                    ' renamed. Return still runs Finally and disposes WorkFileRename, so the
                    ' counters are logged and the log closed.
                    If (Me.TokenCancelacion <> Nothing) Then
                        If (Me.TokenCancelacion.IsCancellationRequested) Then
                            'Cambiamos el estado del proceso que se ha cancelado
                            Me.TaskStatus = TaskStatus.Canceled
                            Me.IsBusy = False
                            Me.ResultadoValidacion = New ValidationResult(False, "Tarea cancelada por el usuario")
                            Me.Log.WriteEntry("Tarea cancelada por el usuario")
                            Me.Log.WriteEntry($"TaskStatus..: [{Me.TaskStatus.ToString}] ")
                            Return
                        End If
                    End If

                    'Si el componente no tiene Path,
                    'se usara el que se tenga en el objeto 'FicherosViejosFI'
                    'para comenar a trabajar
                    WorkFileRename.NombreFicheroOriginal = item.FicheroOriginalViejoNF
                    'Los paths de donde vine y donde va deben ser iguales
                    'El nuevo nombre debe existir en el 'NuevoNombreDeFichero'
                    WorkFileRename.NuevoNombreDeFichero = item.FicheroGeneradoNuevoNF

                    'Debe de ser una funcion a la que se le indique el modo de salvaguarda
                    WorkFileRename.ExecuteTrabajo()

                    'Sacamos el mensaje dependiendo de si hay errores en el fichero original o no
                    If (WorkFileRename.ResultadoValidacion.IsValid) Then
                        'Suma uno al total de los ficheros renamebles
                        ControlContadores.ZSumarUnoTotalAceptados()
                        'Creamos el mensaje descriptivo de OK
                        mensaje = MyBase.ComponerMensajeParaErrorContent(isOk:=True, informacionFichero:=Nothing, metodoOrigen:=Nothing,
                                                                        lineaMetodoOigen:=Nothing,
                                                            mensajeError:=$"[{campoPorcentajeTareaRealizada,5:N0}] Renombrado [{item.FicheroOriginalViejoNF.Name}]  -->  [{item.FicheroGeneradoNuevoNF.Name}]")
                    Else
                        'Suma uno al total de los ficheros no renamebles
                        ControlContadores.ZSumarUnoTotalRechazados()
                        'Creamos el mensaje descriptivo de Error
                        mensaje = MyBase.ComponerMensajeParaErrorContent(isOk:=False, informacionFichero:=Nothing, metodoOrigen:=Nothing,
                                                                        lineaMetodoOigen:=Nothing,
                                                            mensajeError:=WorkFileRename.ResultadoValidacion.ErrorContent.ToString)
                    End If

                    'Incrementamos el numero de documentos tratados
                    campoPorcentajeTareaRealizada += 1
                    '------------------------------------
                    'PASOS PARA INFORMAR DE PROGRESO 
                    '------------------------------------
                    If (MyBase.Progress IsNot Nothing) Then
                        'Al prolog le pasamos los valores del evento usado para informar
                        ProcentajeEvent.Valor100Por100 = campoPorcentajeValor100x100Trabajo
                        ProcentajeEvent.ValorParcial = campoPorcentajeTareaRealizada
                        ProcentajeEvent.Identificador = mensaje
                        'Informamos de nuestro estado
                        Me.Progress.Report(ProcentajeEvent)
                    End If

                    ' Written after the progress report, with the same text shown to the user.
                    Me.Log.WriteEntryInfo(mensaje)
                Next

            End Using

            'Cambiamos el estado del proceso que ha finalizado OK
            Me.TaskStatus = TaskStatus.RanToCompletion

            'No esta ocupado, ha acabado
            Me.IsBusy = False
            Me.Log.WriteEntry($"TaskStatus..: [{Me.TaskStatus.ToString}] ")
            Me.Log.WriteEntry("/ Eof proceso del cambio de nombres")


            'Marcamos como valido el Proceso 
            Me.ResultadoValidacion = ValidationResult.ValidResult

        Catch ex As Exception

            ' The exception message goes only to ResultadoValidacion. Finally still writes the
            ' counters.
            Me.TaskStatus = TaskStatus.Faulted
            Me.IsBusy = False
            Me.ResultadoValidacion = New ValidationResult(False, ex.Message)

        Finally
            ' Runs on success, failure and cancellation alike, so the log is always closed and the
            ' counters disposed.
            Me.IsBusy = False
            Me.Log.WriteEntry(ControlContadores.ZToInforme)
            Me.Log.Close()
            ControlContadores.Dispose()

        End Try

    End Sub

#End Region

#Region "Implementacion de funcionalidades de Command"
    ''' <summary>
    ''' Evento que se encarga de avisar de los cambios en la posibilidad de Ejecutar el Task
    ''' </summary>
    Public Event CanExecuteChanged As EventHandler

    ''' <summary>
    ''' Evento que se encarga de avisar de los cambios en la posibilidad de Ejecutar el Task
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Protected Friend Overloads Sub OnCanExecuteChanged(sender As Object, e As EventArgs)

        'Raise the event
        RaiseEvent CanExecuteChanged(sender, e)

    End Sub

    ''' <summary>
    ''' Lanza el evento CanExecuteChanged
    ''' </summary>
    Protected Friend Overloads Sub OnCanExecuteChanged()
        RaiseEvent CanExecuteChanged(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Propiedad que se usa para poder deshabilitar los Commands, afecta a los botones que se enlazan
    ''' </summary>
    ''' <returns>True =>Se puede ejecutar, False => No se puede ejecutar</returns>
    Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute

        ' Each check runs only if the previous ones passed, so no later test dereferences a
        ' Nothing value. ResultadoValidacion is set only on failure.
        Dim resultado As Boolean = True
        If (resultado) Then
            If (Me.ColeccionFicherosSeleccionados Is Nothing) Then
                Me.ResultadoValidacion = New ValidationResult(False, "La colección con los ficheros tiene un valor NULL")
                resultado = False
            End If
        End If

        If (resultado) Then
            If (Me.ColeccionFicherosSeleccionados.Count = 0) Then
                Me.ResultadoValidacion = New ValidationResult(False, "La colección con los ficheros esta vacía")
                resultado = False
            End If
        End If

        If (resultado) Then
            If (Me.ColeccionFicherosSeleccionados(0) Is Nothing) Then
                Me.ResultadoValidacion = New ValidationResult(False, "El primer elemento de la colección con los ficheros tiene un valor NULL")
                resultado = False
            End If
        End If

        If (resultado) Then
            If (Me.ColeccionFicherosSeleccionados(0).FicheroOriginalViejoNF Is Nothing) Then
                Me.ResultadoValidacion = New ValidationResult(False, "El nombre de fichero del primer elemento de la colección con los ficheros tiene un valor NULL")
                resultado = False
            End If
        End If

        'Miramos si el directorio del primer elemento de la lista existe
        If (resultado) Then
            ' Only the first item is checked; other items may be in other folders.
            Dim CarpetaTrabajo As String = Me.ColeccionFicherosSeleccionados(0).FicheroOriginalViejoNF.Ruta
            Dim Directorio As New DirectoryInfo(CarpetaTrabajo)
            If (Directorio.Exists = False) Then
                Me.ResultadoValidacion = New ValidationResult(False, "El directorio del nombre de fichero del primer elemento de la colección no existe")
                resultado = False
            End If
        End If

        'Disparamos la propiedad si existe cambio en el resultado.
        If (Not Me.campoCanExecuteAnterior = resultado) Then
            'Actualizamos la propiedad de control
            Me.campoCanExecuteAnterior = resultado
            'Llamamos al evento que genera este cambio
            Call Me.OnCanExecuteChanged()
        End If

        Return resultado

    End Function
    ''' <summary>
    ''' Runs on the caller's thread and returns only after every item is processed or the run is
    ''' cancelled.
    ''' </summary>
    Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
        Call Me.ExecuteTareaCambioNombres()
    End Sub

    Private campoCanExecuteAnterior As Boolean = True

#End Region

End Class
