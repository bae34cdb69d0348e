' Hosts a WPF form that joins file parts: it validates an input file name and an output folder,
' runs the join on a background task and reports progress and outcome in an information panel.
' Option changes and file-name edits all call GeneracionRutaDeSalida, which rebuilds the status
' text and sets the button bar to Aceptar or Inicio. Pressing Accept builds a fresh
' UnirArchivosCQS with a new cancellation token and the shared Progress object, then awaits
' ExecuteTrabajo. Cancel signals that token. Each button press re-raises a bubbling routed event
' of this control so that hosting windows can react.
Imports System.ComponentModel
Imports System.Diagnostics.CodeAnalysis
Imports System.Globalization
Imports System.IO
Imports System.Security
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls

Imports Dll_Wpf_ParteArchivos2022
Imports Dll_Wpf_UC_Libreria_2020.Util.Lanzar
Imports Dll_Wpf_UC_Libreria_2020.Util.Numeros
Imports Dll_Wpf_UC_Libreria_2020.Util.Task


Public Class UC_ProcesoUnir
#Region "Routed"
    ''' <summary>
    ''' Se pulsa el botón aceptar.
    ''' </summary>
    Private Shared ReadOnly ZBotonAceptarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonAceptarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_ProcesoUnir))
    ''' <summary>
    ''' Stores handlers in the WPF routed-event system instead of a delegate field. The RaiseEvent
    ''' block is empty, so a VB RaiseEvent statement does nothing, and raising goes only through
    ''' ZOnBotonAceptarPulsado.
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
    ''' The routed event starts at this control and bubbles up through its ancestors.
    ''' </summary>
    Protected Sub ZOnBotonAceptarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonAceptarPulsadoEventArgs))
    End Sub
    ''' <summary>
    ''' Se pulsa el botón cancelar.
    ''' </summary>
    Private Shared ReadOnly ZBotonCancelarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonCancelarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_ProcesoUnir))
    ''' <summary>
    ''' Same routed-event pattern as ZBotonAceptarPulsado, for the cancel button.
    ''' </summary>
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
    Protected Sub ZOnBotonCancelarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonCancelarPulsadoEventArgs))
    End Sub
    ''' <summary>
    ''' Se pulsa el botón terminar.
    ''' </summary>
    Private Shared ReadOnly ZBotonClosePulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonClosePulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_ProcesoUnir))
    ''' <summary>
    ''' Same routed-event pattern, for the close (terminar) button.
    ''' </summary>
    Public Custom Event ZBotonClosePulsado As RoutedEventHandler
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
        Me.RaiseEvent(New RoutedEventArgs(ZBotonClosePulsadoEventArgs))
    End Sub


#End Region

#Region "Propiedades"

    ''' <summary>
    ''' Por defecto true.
    ''' true: Se escribe el log en el disco duro
    ''' false: no se escribe el log
    ''' </summary>
    Public Property SeEscribeElLog As Boolean = True


    ''' <summary>
    ''' Created along with the control, so it captures the synchronization context current then.
    ''' Reports made from the Task.Run worker are posted back to that context before ZActualizaDatos
    ''' updates the panel.
    ''' </summary>
    Private ReadOnly Progress As Progress(Of PorcentajeRealizadoEventArgs) =
      New Progress(Of PorcentajeRealizadoEventArgs)(Sub(porcentaje) ControlInformaProcesoTask.ZActualizaDatos(porcentaje))

    'Se utilizará para poder cancelar este proceso
    Private SourceCancellationToken As New CancellationTokenSource()
    ''' <summary>
    ''' Kept in step with SourceCancellationToken. AccionProcesoTask replaces both at the start of
    ''' every run.
    ''' </summary>
    Private TokenCancelation As CancellationToken = SourceCancellationToken.Token
    ''' <summary>
    ''' Placeholder instance until the first run. AccionProcesoTask replaces it with one built from
    ''' the chosen paths.
    ''' </summary>
    Private ObjCargador As UnirArchivosCQS = UnirArchivosCQS.CreateNew()

#End Region

#Region "Constructor"
    Sub New()
        InitializeComponent()
        ' Añadir cualquier inicialización después de la llamada a InitializeComponent().

        Me.ControlBarraBotones.ZEstado = Dll_Wpf_UC_Libreria_2020.UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Aceptar
        ControlInformaProcesoTask.ZSpellCheck = False
        ' When the button was not already checked, this raises Checked, which runs
        ' GeneracionRutaDeSalida once at startup.
        RadioButtonEscribirEnLaCarpetaDelArchivo.IsChecked = True

    End Sub

    ''' <summary>
    ''' Se ha pulsado el botón aceptar, en ese momento se lanzará el proceso.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ControlBarraBotones_ZBotonAceptarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlBarraBotones.ZBotonAceptarPulsado
        ' AccionProcesoTask is an Async Sub, so it returns at its first Await while the join is
        ' still running.
        AccionProcesoTask()

        ' Because of that early return, this event bubbles before the join has finished, not after
        ' it.
        ZOnBotonAceptarPulsado()
        ' Stops the inner bar's event here, so ancestors receive only this control's own event.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Se ha pulsado el botón Cancelar
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ControlBarraBotones_ZBotonCancelarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlBarraBotones.ZBotonCancelarPulsado
        ' Only requests cancellation. The outcome is written later, when AccionProcesoTask resumes
        ' after its Await.
        AccionProcesoCancelarTask()

        ZOnBotonCancelarPulsado()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Se ha pulsado el botón terminar
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ControlBarraBotones_ZBotonClosePulsado(sender As Object, e As RoutedEventArgs) Handles ControlBarraBotones.ZBotonClosePulsado
        ' The event is raised first, and the bar goes back to Inicio afterwards.
        ZOnBotonClosePulsado()
        ControlBarraBotones.ZEstado = Dll_Wpf_UC_Libreria_2020.UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Inicio
        e.Handled = True
    End Sub

#End Region


#Region "Métodos"

    ''' <summary>
    ''' Ha cambiado el control del nombre de fichero
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ControlEntraFichero_ZTextChanged(sender As Object, e As RoutedEventArgs) Handles ControlEntraFichero.ZTextChanged
        GeneracionRutaDeSalida()
        e.Handled = True
    End Sub


    ''' <summary>
    ''' The two radio buttons form a pair. Each switch checks one of them and raises a single
    ''' Checked, which regenerates the output path.
    ''' </summary>
    Private Sub RadioButtonEscribirEnEstaCarpeta_Checked(sender As Object, e As RoutedEventArgs) Handles RadioButtonEscribirEnEstaCarpeta.Checked
        GeneracionRutaDeSalida()
        e.Handled = True

    End Sub

    Private Sub RadioButtonEscribirEnLaCarpetaDelArchivo_Checked(sender As Object, e As RoutedEventArgs) Handles RadioButtonEscribirEnLaCarpetaDelArchivo.Checked
        GeneracionRutaDeSalida()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Only Checked is handled, so unchecking the box does not rebuild the summary until another
    ''' input changes.
    ''' </summary>
    Private Sub CheckBoxCalcularValorHash_Checked(sender As Object, e As RoutedEventArgs) Handles CheckBoxCalcularValorHash.Checked
        GeneracionRutaDeSalida()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Se actualiza la ruta de salida en función de las opciones marcadas
    ''' </summary>
    Private Sub GeneracionRutaDeSalida()
        ' Checked handlers can fire while the element tree is still being built. If the panel does
        ' not exist yet, there is nowhere to report, so the method returns.
        If ControlInformaProcesoTask Is Nothing Then
            Return
        End If

        Try
            ' Starts true, and any failed check below sets it to false. It alone decides between
            ' the info path and the error path.
            Dim bRutaCorrectaInput As Boolean = True
            Dim sMensajes As String

            Using sw As New StringWriter()
                '--------------------------------------------------------------
                ''Valido la ruta de entrada/ruta de salida
                If ControlEntraFichero Is Nothing Then
                    bRutaCorrectaInput = False
                    sw.WriteLine("Nombre de fichero - FALTA")
                Else
                    Dim result As ValidationResult = ControlEntraFichero.ZValidate()
                    If result.IsValid = False Then
                        bRutaCorrectaInput = False
                        ' Uses Write, not WriteLine, so the next message follows straight after
                        ' the validator's text.
                        sw.Write(result.ErrorContent.ToString())
                    Else
                        sw.WriteLine("Nombre de fichero - Ok")
                    End If
                End If

                '--------------------------------------------------------------
                ''Valido la ruta de entrada/ruta de salida
                If ControlEntraDirectorio Is Nothing Then
                    bRutaCorrectaInput = False
                    sw.WriteLine("Ruta de salida - FALTA")
                Else
                    If (RadioButtonEscribirEnLaCarpetaDelArchivo.IsChecked = True) Then
                        ' The folder is derived only when a file name exists. Otherwise a warning
                        ' is written, and the directory's own validation below decides validity.
                        If ControlEntraFichero.ZText.Length > 0 Then
                            ' Example: a file name of D:\in\parte.001 gives Directory D:\in, and
                            ' that becomes the output folder shown in ControlEntraDirectorio.
                            Dim ioFich As New FileInfo(ControlEntraFichero.ZText)
                            Dim ioDir As DirectoryInfo = ioFich.Directory

                            ControlEntraDirectorio.ZText = ioDir.FullName
                            sw.WriteLine("Ruta de salida generada automáticamente - OK")
                        Else
                            sw.WriteLine("Ruta de salida - PROBLEMAS  ¿Falta el nombre de fichero?")
                        End If
                    Else
                        sw.WriteLine("Ruta de salida - Se mantiene la existente")
                    End If

                    ' Runs after the auto-fill, so it validates the generated folder as well as
                    ' one the user typed.
                    Dim result As ValidationResult = ControlEntraDirectorio.ZValidate()
                    If result.IsValid = False Then
                        bRutaCorrectaInput = False
                        sw.Write(result.ErrorContent.ToString())
                    Else
                        sw.WriteLine("Ruta de salida - Ok")
                    End If
                End If

                ' IsChecked is a nullable Boolean, so the brackets show True, False or nothing.
                sw.WriteLine("Opción Calcular el valor Hash [{0}]", CheckBoxCalcularValorHash.IsChecked)

                sw.Flush()
                sMensajes = sw.ToString()
            End Using

            ControlInformaProcesoTask.ZClearErrror()
            ' Valid input leaves the bar in Aceptar, the constructor's state. Invalid
            ' input or an exception leaves it in Inicio.
            If bRutaCorrectaInput Then
                ControlInformaProcesoTask.ZWriteEntryInfo(sMensajes)
                ControlBarraBotones.ZEstado = Dll_Wpf_UC_Libreria_2020.UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Aceptar
            Else
                ' The leading newline keeps the summary off the line of the error prefix.
                sMensajes = Environment.NewLine & sMensajes
                ControlInformaProcesoTask.ZWriteEntryError(sMensajes)
                ControlBarraBotones.ZEstado = Dll_Wpf_UC_Libreria_2020.UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Inicio
            End If
        Catch ex As Exception
            ControlInformaProcesoTask.ZWriteEntryError(ex.Message)
            ControlBarraBotones.ZEstado = Dll_Wpf_UC_Libreria_2020.UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Inicio
        End Try


    End Sub

    ''' <summary>
    ''' Reinicia el control
    ''' </summary>
    Public Sub ZClear()
        ' The file control only has its error state reset. The directory control and the panel are
        ' fully cleared.
        ControlEntraFichero.ZResetError()
        ControlEntraDirectorio.ZClear()
        ControlInformaProcesoTask.ZClear()
        ' Can raise Checked and run GeneracionRutaDeSalida, which may set the bar to Aceptar. The
        ' assignment at the end therefore runs last so that the final state is Inicio.
        RadioButtonEscribirEnLaCarpetaDelArchivo.IsChecked = True
        CheckBoxCalcularValorHash.IsChecked = False

        Me.ControlBarraBotones.ZEstado = Dll_Wpf_UC_Libreria_2020.UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Inicio
    End Sub

    Private Sub AccionProcesoCancelarTask()
        ' Compares against the default CancellationToken. The source is cancelled only when the
        ' stored token differs from that default.
        If TokenCancelation <> Nothing Then
            SourceCancellationToken.Cancel()
        End If

    End Sub

#End Region


    ''' <summary>
    ''' Se pulsa el botón aceptar para que se ejecute
    ''' </summary>
    Private Async Sub AccionProcesoTask()
        Try
            ' A cancelled source cannot be reset. A new one per run keeps an earlier Cancel from
            ' stopping this run at once.
            SourceCancellationToken = New CancellationTokenSource()
            TokenCancelation = SourceCancellationToken.Token

            ControlInformaProcesoTask.ZWriteEntryInfo("Iniciando el proceso....  Espera")

            ' The paths are read from the controls as they stand. A bad path throws here and is
            ' reported by the outer Catch.
            Dim ioDirSalida As New DirectoryInfo(ControlEntraDirectorio.ZText)
            Dim ioFicheroDeEntrada As New FileInfo(ControlEntraFichero.ZText)

            ObjCargador = New UnirArchivosCQS(ioDirSalida, ioFicheroDeEntrada)
            ObjCargador.SeEscribeElLog = SeEscribeElLog

            ' The hash option is copied into the worker before it starts. Later changes to the box
            ' do not affect a run in progress.
            ObjCargador.SeCompruebaElFicheroRecuperado = CheckBoxCalcularValorHash.IsChecked.Value

            ObjCargador.Progress = Progress
            ObjCargador.TokenCancelacion = TokenCancelation

            ' ExecuteTrabajo runs on a thread-pool thread, which keeps the UI responsive. After
            ' the Await, the code continues on the UI context, so touching controls below is
            ' allowed.
            Dim resultadoTask As ValidationResult = Await Task.Run(Function()
                                                                      ObjCargador.ExecuteTrabajo()
                                                                      Return ObjCargador.ResultadoValidacion
                                                                  End Function)


            ' The outcome is chosen from the worker's own TaskStatus rather than from the awaited
            ' Task, which completes normally in every case handled here.
            Dim estadoTask = ObjCargador.TaskStatus
            Select Case estadoTask
                Case TaskStatus.RanToCompletion
#Region "Proceso realizado correctamente"
                    ControlInformaProcesoTask.ZActualizaDatosProcesoTerminado(Nothing)
                    ControlInformaProcesoTask.ZWriteEntryInfo("[Proceso partir] ¡¡ Hecho!!")
#End Region '-"Proceso realizado correctamente"

                Case TaskStatus.Faulted
#Region "Se ha producido un error"
                    ControlInformaProcesoTask.ZWriteEntryError("error no controlado")
                    ControlInformaProcesoTask.ZWriteEntryError(ObjCargador.ResultadoValidacion.ErrorContent.ToString)
                    ' Passes the same error text to WpfLanzarNotepad as well as to the panel.
                    WpfLanzarNotepad.MostarTextoToNotePad(ObjCargador.ResultadoValidacion.ErrorContent.ToString)
#End Region '-"Se ha producido un error"

                Case TaskStatus.Canceled
#Region "Proceso Cancelado"
                    ControlInformaProcesoTask.ZWriteEntryWarning("Cancelado por el usuario")

                    ControlInformaProcesoTask.ZWriteEntryWarning(Environment.NewLine)
#End Region '-"Proceso Cancelado"

                ' Any other status is treated as an inconsistency. A report naming this method and
                ' the value received, plus ObjCargador.ToInforme, is built and then thrown.
                Case Else
#Region "ANOMALÍA....El proceso Task no actualiza correctamente la variable TaskStatus"
                    Dim swErr As New StringWriter(CultureInfo.CurrentCulture)
                    Dim sError As String

                    Try
                        swErr.WriteLine("----")
                        swErr.WriteLine("ERROR {0} > {1} > {2}",
                                System.Reflection.MethodInfo.GetCurrentMethod().Module.Name,
                                System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name,
                                System.Reflection.MethodInfo.GetCurrentMethod().Name)

                        swErr.WriteLine("Problema detectado: ")
                        swErr.WriteLine("El proceso Task no actualiza correctamente la variable TaskStatus")

                        swErr.WriteLine("Valor recibido: [{0}]", ObjCargador.TaskStatus)
                        swErr.WriteLine("-------------")
                        swErr.WriteLine(ObjCargador.ToInforme())


                        swErr.WriteLine("/ Eof")

                        swErr.Flush()
                        sError = swErr.ToString()

                    Finally
                        If swErr IsNot Nothing Then
                            swErr.Dispose()
                        End If

                    End Try

                    ' Caught by the outer Catch, which writes only the message to the panel.
                    Throw New Exception(sError)
#End Region '-"ANOMALÍA....El proceso Task no actualiza correctamente la variable TaskStatus"


            End Select

            ' Reached only when the Select ends without throwing.
            SourceCancellationToken.Dispose()

        Catch ex As Exception
            ' Whatever happens in the Try, execution continues afterwards, where the bar is set
            ' back to Aceptar for a new run.
            ControlInformaProcesoTask.ZWriteEntryError(ex.Message)

        End Try


        '-----------------
        ControlBarraBotones.ZEstado = Dll_Wpf_UC_Libreria_2020.UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Aceptar
        '-----------------

    End Sub

End Class
