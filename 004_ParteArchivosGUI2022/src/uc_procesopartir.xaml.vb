' A WPF user control collects a source file, an output folder and a part size for splitting a
' file, keeps a live validation summary, and runs the split in the background. Every input change
' goes through GeneracionRutaDeSalida, which writes the summary and switches the button bar
' between Aceptar (the run may start) and Inicio (only Terminar). Aceptar starts
' AccionProcesoTask, which packs the inputs into a PartirArchivosCQS entity and runs it on the
' thread pool, sharing the Progress reporter and the current cancellation token. Cancelar cancels
' that token. Each click on the inner button bar is re-raised as this control's own bubbling
' routed event.
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls

Imports Dll_Wpf_ParteArchivos2022
Imports Dll_Wpf_UC_Libreria_2020
Imports Dll_Wpf_UC_Libreria_2020.Util.Lanzar
Imports Dll_Wpf_UC_Libreria_2020.Util.Numeros
Imports Dll_Wpf_UC_Libreria_2020.Util.Task


Public Class UC_ProcesoPartir


#Region "Routed Events"

    ''' <summary>
    ''' Registered with RoutingStrategy.Bubble, so any ancestor element can handle the control's
    ''' button events without a direct reference to it.
    ''' </summary>
    Private Shared ReadOnly ZBotonAceptarPulsadoEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZBotonAceptarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_ProcesoPartir))

    Private Shared ReadOnly ZBotonCancelarPulsadoEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZBotonCancelarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_ProcesoPartir))

    Private Shared ReadOnly ZBotonClosePulsadoEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZBotonClosePulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_ProcesoPartir))

    ''' <summary>
    ''' Shadows hides any base member of the same name. Handlers are stored through the routed-event
    ''' system, which is why the RaiseEvent block is empty and raising goes through
    ''' ZOnBotonAceptarPulsado.
    ''' </summary>
    Public Shadows Custom Event ZBotonAceptarPulsado As RoutedEventHandler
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
    ''' Builds RoutedEventArgs for the registered event, so handlers see this control as the source
    ''' as the event bubbles up.
    ''' </summary>
    Protected Sub ZOnBotonAceptarPulsado()
        Dim Evento = New RoutedEventArgs(UC_ProcesoPartir.ZBotonAceptarPulsadoEventArgs)
        Me.RaiseEvent(Evento)
    End Sub

    Public Shadows Custom Event ZBotonCancelarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonCancelarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonCancelarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Se lanza cuando hay una pulsación en el botón Cancelar del conjunto
    ''' </summary>
    Protected Sub ZOnBotonCancelarPulsado()
        Dim Evento = New RoutedEventArgs(UC_ProcesoPartir.ZBotonCancelarPulsadoEventArgs)
        Me.RaiseEvent(Evento)
    End Sub

    Public Shadows Custom Event ZBotonClosePulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonClosePulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonClosePulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub ZOnBotonClosePulsado()
        Dim Evento = New RoutedEventArgs(UC_ProcesoPartir.ZBotonClosePulsadoEventArgs)
        Me.RaiseEvent(Evento)
    End Sub

#End Region

    ''' <summary>
    ''' Copied into each run's data entity, so a change takes effect at the next Aceptar.
    ''' </summary>
    Public Property SeEscribeElLog As Boolean = True

#Region "Variables y propiedades para progress bar"


    ''' <summary>
    ''' Created while the constructor runs, so Progress captures the UI synchronization context, and
    ''' reports sent from the worker thread are marshalled back to update the information control.
    ''' </summary>
    Private ReadOnly Progress As Progress(Of PorcentajeRealizadoEventArgs) =
            New Progress(Of PorcentajeRealizadoEventArgs)(
        Sub(porcentaje)
            ControlInformaProcesoTask.ZActualizaDatos(porcentaje)
        End Sub)


    ''' <summary>
    ''' Replaced with a fresh source at every run, because a cancelled CancellationTokenSource
    ''' cannot be reset.
    ''' </summary>
    Private SourceCancellationToken As New System.Threading.CancellationTokenSource()
    Private TokenCancelation As System.Threading.CancellationToken = SourceCancellationToken.Token

#End Region

    ''' <summary>
    ''' Placeholder until the first run; AccionProcesoTask replaces it with an instance built from
    ''' that run's data.
    ''' </summary>
    Private ObjCargador As PartirArchivosCQS = PartirArchivosCQS.CreateNew()

    ''' <summary>
    ''' The starting button state allows Aceptar before any validation has run; the first input
    ''' event then corrects it through GeneracionRutaDeSalida.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        'Establece el estado de los botones
        'Aceptar: se puede lanzar el proceso (Aceptar y Terminar)
        ControlBarraBotones.ZEstado = UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Aceptar

        ControlInformaProcesoTask.ZSpellCheck = False
        ' If the radio button was not already checked, this raises Checked and runs the first
        ' validation, which fills the output folder from the file's directory.
        RadioButtonEscribirEnLaCarpetaDelArchivo.IsChecked = True
    End Sub

    ''' <summary>
    ''' AccionProcesoTask is Async Sub, so it returns at its first Await. ZBotonAceptarPulsado
    ''' therefore reaches listeners while the split is still running, not after it ends.
    ''' </summary>
    Private Sub ControlBarraBotones_ZBotonAceptarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlBarraBotones.ZBotonAceptarPulsado
        AccionProcesoTask()
        ZOnBotonAceptarPulsado()
        ' Marking the inner bar's event handled stops it from bubbling further; ancestors receive
        ' only the event re-raised by this control.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Cancellation is requested before listeners are told, so the running task sees the token
    ''' already cancelled.
    ''' </summary>
    Private Sub ControlBarraBotones_ZBotonCancelarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlBarraBotones.ZBotonCancelarPulsado
        AccionProcesoCancelarTask()
        ZOnBotonCancelarPulsado()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Listeners are notified first; after that the bar returns to Inicio, where only Terminar is
    ''' offered.
    ''' </summary>
    Private Sub ControlBarraBotones_ZBotonClosePulsado(sender As Object, e As RoutedEventArgs) Handles ControlBarraBotones.ZBotonClosePulsado
        ZOnBotonClosePulsado()
        'Establece el estado de los botones
        'Uc_Wpf_TextBoxMultilineaMensajesInformativos TerminarClose_Icon = Esto es ir a cerrado
        ControlBarraBotones.ZEstado = UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Inicio
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The file, radio, size and hash handlers all rebuild the whole summary, so no check depends
    ''' on which input changed.
    ''' </summary>
    Private Sub ControlEntraFichero_ZTextChanged(sender As Object, e As RoutedEventArgs) Handles ControlEntraFichero.ZTextChanged
        GeneracionRutaDeSalida()

        e.Handled = True
    End Sub

    Private Sub RadioButtonEscribirEnEstaCarpeta_Checked(sender As Object, e As RoutedEventArgs) Handles RadioButtonEscribirEnEstaCarpeta.Checked
        GeneracionRutaDeSalida()

        e.Handled = True
    End Sub

    Private Sub RadioButtonEscribirEnLaCarpetaDelArchivo_Checked(sender As Object, e As RoutedEventArgs) Handles RadioButtonEscribirEnLaCarpetaDelArchivo.Checked
        GeneracionRutaDeSalida()

        e.Handled = True
    End Sub

    Private Sub ControlEligeTamaño_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlEligeTamaño.ZValueChanged
        GeneracionRutaDeSalida()

        e.Handled = True
    End Sub

    Private Sub CheckBoxCalcularValorHash_Checked(sender As Object, e As RoutedEventArgs) Handles CheckBoxCalcularValorHash.Checked
        GeneracionRutaDeSalida()

        e.Handled = True
    End Sub

    ''' <summary>
    ''' Builds a full text report of every check, then shows it as info with state Aceptar if all
    ''' pass, or as an error with state Inicio if any fails; bOk turns false on the first failure
    ''' and never back.
    ''' </summary>
    Private Sub GeneracionRutaDeSalida()
        ' Events fired before the named controls are connected are ignored, because the report
        ' needs the information control to be present.
        If ControlInformaProcesoTask Is Nothing Then
            Return
        End If

        Try
            Dim bOk = True
            Dim s2 As String

            'Creo la cadena a escribir
            Using SWriter As StringWriter = New StringWriter

                'Validar que el fichero no viene vacío
                If ControlEntraFichero Is Nothing Then
                    bOk = False
                    SWriter.WriteLine("Nombre de fichero - FALTA")
                Else
                    ' The control's own validator decides whether the file is acceptable; its
                    ' error text is written as it comes, with Write rather than WriteLine.
                    Dim VR As ValidationResult = ControlEntraFichero.ZValidate
                    If VR.IsValid = False Then
                        bOk = False
                        SWriter.Write(VR.ErrorContent.ToString)
                    Else
                        SWriter.WriteLine("Nombre de fichero - Ok")
                    End If
                End If

                'Validar que la carpeta no viene vacía
                If ControlEntraDirectorio Is Nothing Then
                    bOk = False
                    SWriter.WriteLine("Ruta de salida - FALTA")
                Else


                    Dim VR As ValidationResult

                    ' In "folder of the file" mode the output path is overwritten before
                    ' validation. For example, C:\datos\video.mkv yields C:\datos, and that
                    ' generated path is what ZValidate checks below.
                    If RadioButtonEscribirEnLaCarpetaDelArchivo.IsChecked = True Then
                        If ControlEntraFichero.ZText.Length > 0 Then
                            'Ponerle a la ruta la carpeta del archivo.....
                            Dim FileInfoDeChequeo = New FileInfo(ControlEntraFichero.ZText)
                            ' FileInfo can throw on a malformed path; the outer Catch then shows
                            ' the message and falls back to Inicio.
                            Dim DirectoryInfoDeChequeo = FileInfoDeChequeo.Directory
                            ControlEntraDirectorio.ZText = DirectoryInfoDeChequeo.FullName
                            SWriter.WriteLine("Ruta de salida generada automáticamente - OK")
                        Else
                            SWriter.WriteLine("Ruta de salida - PROBLEMAS  ¿Falta el nombre de fichero?")
                        End If

                    Else
                        SWriter.WriteLine("Ruta de salida - Se mantiene la existente")

                    End If

                    VR = ControlEntraDirectorio.ZValidate
                    If VR.IsValid = False Then
                        bOk = False
                        SWriter.Write(VR.ErrorContent.ToString)
                    Else
                        SWriter.WriteLine("Ruta de salida - Ok")
                    End If
                End If

                'Validar que el tamaño de partición no es cero
                If ControlEligeTamaño.ZValor = 0 Then
                    bOk = False
                    SWriter.WriteLine("Tamaño de cada parte - FALTA (No puede ser cero)")
                Else
                    ' N0 prints the byte count with the current culture's group separators and no
                    ' decimals; 1048576 appears as 1,048,576 under an English culture.
                    SWriter.WriteLine("Tamaño de cada parte Ok - [{0:N0}] Bytes", ControlEligeTamaño.ZValor)
                End If

                ' Shown only for information; the hash option never makes the inputs invalid.
                SWriter.WriteLine("Opción Calcular el valor Hash [{0}]", CheckBoxCalcularValorHash.IsChecked)

                SWriter.Flush()
                s2 = SWriter.ToString
            End Using

            'Paso la cadena a la información
            ControlInformaProcesoTask.ZClearErrror()
            ' ZClearErrror runs first, so the information control shows only the latest report
            ' rather than stacking up old ones.
            If bOk = True Then
                ControlInformaProcesoTask.ZWriteEntryInfo(s2)

                'Establece el estado de los botones
                'Aceptar: se puede lanzar el proceso (Aceptar y Terminar)
                ControlBarraBotones.ZEstado = UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Aceptar
            Else
                ' The leading newline puts the error report on its own line, separate from
                ' whatever the control shows before it.
                s2 = Environment.NewLine & s2
                ControlInformaProcesoTask.ZWriteEntryError(s2)

                'Inicio: solo Terminar
                ControlBarraBotones.ZEstado = UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Inicio
            End If

        Catch ex As Exception
            ' Any failure while building the report blocks the run by setting Inicio, the same as
            ' a failed check.
            ControlInformaProcesoTask.ZWriteEntryError(ex.Message)
            'Inicio: solo Terminar
            ControlBarraBotones.ZEstado = UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Inicio
        End Try
    End Sub

    ''' <summary>
    ''' Resets every input and the message area, then leaves only Terminar available until new input
    ''' passes validation.
    ''' </summary>
    Public Sub ZClear()
        ControlEntraFichero.ZResetError()
        ControlEntraDirectorio.ZClear()
        ControlEligeTamaño.ZReset()
        ControlInformaProcesoTask.ZClear()
        ' Raises Checked only if the other radio was selected, which then reruns validation
        ' against the cleared inputs.
        RadioButtonEscribirEnLaCarpetaDelArchivo.IsChecked = True

        'Establece el estado de los botones
        'Uc_Wpf_TextBoxMultilineaMensajesInformativos TerminarClose_Icon = Esto es ir a cerrado
        ControlBarraBotones.ZEstado = UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Inicio

    End Sub

#Region "Control barra de botones aceptar cancelar terminar"

#Region "Control de cancelado de la carga"

    ''' <summary>
    ''' Only signals the shared source; the worker must watch TokenCancelacion for the request to
    ''' have any effect.
    ''' </summary>
    Private Sub AccionProcesoCancelarTask()
        ' After a run the token is set to Nothing, which compares equal to a default token, so the
        ' disposed source is never cancelled.
        If Not TokenCancelation = Nothing Then
            SourceCancellationToken.Cancel()
        End If
    End Sub


#End Region

#End Region

#Region "Carga del proceso"

    ''' <summary>
    ''' Runs one split: it creates a new token source, builds and validates the data entity, runs
    ''' PartirArchivosCQS on the thread pool, and then maps its TaskStatus to a message.
    ''' </summary>
    Private Async Sub AccionProcesoTask()
        Try
            'Nueva instancia del token de cancelación
            SourceCancellationToken = New System.Threading.CancellationTokenSource()
            TokenCancelation = SourceCancellationToken.Token

            ControlInformaProcesoTask.ZWriteEntryInfo("[Partiendo archivos] Iniciando el proceso....  Espera")

            'Crea los objetos necesarios...
            Dim DirectorioSalida As DirectoryInfo = New DirectoryInfo(ControlEntraDirectorio.ZText)
            Dim FicheroEntrada As FileInfo = New FileInfo(ControlEntraFichero.ZText)
            Dim TamañoSegmento As Long = ControlEligeTamaño.ZValor

            Dim EntidadDatos As PartirArchivosEntidadDatosProcesoTask =
                New PartirArchivosEntidadDatosProcesoTask(DirectorioSalida, FicheroEntrada, TamañoSegmento)

            EntidadDatos.SeEscribeElLog = SeEscribeElLog

            'Marca si está chequeado opara calcular el valor HASH del fichero original
            EntidadDatos.SeCalculaElValorHashFicheroOriginal =
                CBool(CheckBoxCalcularValorHash.IsChecked)

            EntidadDatos.Progress = Progress
            EntidadDatos.TokenCancelacion = TokenCancelation

            ' If the entity rules fail, nothing runs and the rule text is shown as information.
            If EntidadDatos.IsValid = True Then

                ObjCargador = New PartirArchivosCQS(EntidadDatos)
                ' The lambda's return value is not used; the outcome is read afterwards from
                ' ObjCargador.TaskStatus and ResultadoValidacion, which ExecuteTrabajo sets.
                Await Task.Run(
                    Function()
                        ObjCargador.ExecuteTrabajo()
                        Return ObjCargador.ResultadoValidacion
                    End Function)

                'Actualiza la información en el control de mensajes....
                Select Case ObjCargador.TaskStatus
                    ' Passing Nothing tells the progress display that the run has finished, before
                    ' the done message is written.
                    Case TaskStatus.RanToCompletion
                        ControlInformaProcesoTask.ZActualizaDatosProcesoTerminado(Nothing)
                        ControlInformaProcesoTask.ZWriteEntryInfo("[Proceso partir] ¡¡ Hecho!!")
                    Case TaskStatus.Faulted

                        ControlInformaProcesoTask.ZWriteEntryError(
                        "error no controlado")
                        ControlInformaProcesoTask.ZWriteEntryError(
                        ObjCargador.ResultadoValidacion.ErrorContent.ToString)

                        WpfLanzarNotepad.MostarTextoToNotePad(
                            ObjCargador.ResultadoValidacion.ErrorContent.ToString
                        )

                    Case TaskStatus.Canceled

                        ControlInformaProcesoTask.ZWriteEntryWarning(
                            "Cancelado por el usuario")
                        ControlInformaProcesoTask.ZWriteEntryWarning(
                            Environment.NewLine)
                    ' Any other status means the worker did not set its final state. A report
                    ' naming this method and the worker's ToInforme output is thrown.
                    Case Else
                        Dim Salida As New StringWriter(Globalization.CultureInfo.CurrentCulture)

                        Using (Salida)
                            Salida.WriteLine("----")
                            Salida.WriteLine("ERROR {0} > {1} > {2}",
                                             MethodBase.GetCurrentMethod.Module.Name,
                                             MethodBase.GetCurrentMethod.DeclaringType.Name,
                                             MethodBase.GetCurrentMethod.Name)

                            Salida.WriteLine("Problema detectado: ")
                            Salida.WriteLine("El proceso Task no actualiza correctamente la variable TaskStatus")
                            Salida.WriteLine("Valor recibido: [{0}]", ObjCargador.TaskStatus)
                            Salida.WriteLine("-------------")


                            Salida.WriteLine(ObjCargador.ToInforme)
                            Salida.WriteLine("/ Eof")

                            Salida.Flush()
                            ' The exception lands in the Catch below, which writes the whole
                            ' report as an error; the disposal after the Select is not reached on
                            ' this path.
                            Throw New Exception(Salida.ToString)
                        End Using


                End Select

            Else
                'No se cumplen las reglas de validación
                ControlInformaProcesoTask.ZWriteEntryInfo(
                    EntidadDatos.Validate.ErrorContent.ToString)
            End If

            ' Disposing the source ends this run's cancellation scope; clearing the token makes
            ' later Cancelar clicks do nothing until the next run.
            SourceCancellationToken.Dispose()
            ' Sin proceso en marcha no queda nada que cancelar
            TokenCancelation = Nothing


        Catch ex As Exception
            ControlInformaProcesoTask.ZWriteEntryError(
                ex.Message)
        End Try
    End Sub

#End Region

End Class
