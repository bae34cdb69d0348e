' Lets the user pick a file, a hash algorithm and an output format, then computes the file's hash
' in the background and shows it, optionally copying it to the clipboard and saving it or a report
' to files. Input changes go through ValidarDatosEntrada, which lists every input problem in the
' report box and switches the button control between its Inicio and Aceptar states. Pressing
' accept runs HacerTareaAsincrona, which rechecks the inputs, fills ObjDatosParaTask with the
' file, algorithm, format, progress reporter and a fresh cancellation token, and awaits the job on
' a worker thread. Cancel reaches that job only through the shared sourceCancellationToken field;
' close is re-raised as this control's own bubbling routed event.
#Region "Imports"

Imports Dll_Wpf_UC_Libreria_2020
Imports Dll_Wpf_UC_Libreria_2020.Util.FileDialog
Imports Dll_Wpf_UC_Libreria_2020.Util.Numeros

Imports H_CalculoMd5.Util.Criptografia

Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
#End Region

Public Class UC_CalculosHashPestañaFichero

    ''' <summary>
    ''' Validation runs once here, so the button state and report box match the initial control
    ''' values before any user change.
    ''' </summary>
    Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

        ' -- El proceso de inicialización retrasada que haya que hacer.
        ValidarDatosEntrada()

    End Sub

    ''' <summary>
    ''' Changing the combo indexes here can fire their SelectionChanged handlers, which revalidate
    ''' and write to the report box; the box is cleared afterwards, so it ends up empty either way.
    ''' </summary>
    Public Sub ZClear()


        ControlOpenFileDialog.ZClear()
        ControlComboBoxHuellaDigital.SelectedIndex = 0
        ControlComboBoxFormatoSalida.SelectedIndex = 0
        CheckBoxCopiarPortapapeles.IsChecked = False
        CheckBoxSaveEnFichero.IsChecked = False
        ProgressBarPorcentajeRealizado.Visibility = Visibility.Hidden
        TextBoxInformes.Clear()
        ControlBotonesAceptarCancelarTerminar.ZEstado = UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Aceptar

    End Sub

    ''' <summary>
    ''' Subscriptions are stored through the WPF routed-event system, so handlers on ancestor
    ''' elements also receive the event as it bubbles up. The raise block is empty because
    ''' ZOnBotonClosePulsado raises the event through UIElement.RaiseEvent instead.
    ''' </summary>
    Public Custom Event ZBotonClosePulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonClosePulsadoEventArgs, value)
        End AddHandler

        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonClosePulsadoEventArgs, value)
        End RemoveHandler

        RaiseEvent(sender As Object, e As System.EventArgs)
        End RaiseEvent
    End Event

    Protected Sub ZOnBotonClosePulsado()

        ' -- RaiseEvent ...
        Me.RaiseEvent(New RoutedEventArgs(UC_CalculosHashPestañaFichero.ZBotonClosePulsadoEventArgs))

    End Sub

    ''' <summary>
    ''' Registered once per type with bubble routing; the name and owner type given here identify
    ''' the routed event.
    ''' </summary>
    Private Shared ReadOnly ZBotonClosePulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonClosePulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_CalculosHashPestañaFichero))

    ''' <summary>
    ''' HacerTareaAsincrona is an Async Sub, so it returns at its first Await and Handled is set
    ''' while the hash is still being computed. Marking the event handled stops the inner control's
    ''' event from bubbling past this control.
    ''' </summary>
    Private Sub ControlBotonesAceptarCancelarTerminar_ZBotonAceptarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlBotonesAceptarCancelarTerminar.ZBotonAceptarPulsado

        HacerTareaAsincrona()
        e.Handled = True

    End Sub

    Private Sub ControlBotonesAceptarCancelarTerminar_ZBotonCancelarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlBotonesAceptarCancelarTerminar.ZBotonCancelarPulsado

        CancelarTareaAsincrona()
        e.Handled = True

    End Sub

    ''' <summary>
    ''' The inner close event is swallowed and replaced by this control's own ZBotonClosePulsado, so
    ''' outer listeners see this control as the source.
    ''' </summary>
    Private Sub ControlBotonesAceptarCancelarTerminar_ZBotonClosePulsado(sender As Object, e As RoutedEventArgs) Handles ControlBotonesAceptarCancelarTerminar.ZBotonClosePulsado

        ' -- Escalar el evento de arriba.
        ZOnBotonClosePulsado()
        e.Handled = True

    End Sub


#Region "Tareas que realiza la GUI"

    ''' <summary>
    ''' Progress(Of T) captures the synchronization context of the thread that creates it, here the
    ''' UI thread during construction, so this lambda runs on the UI thread even when the job
    ''' reports from the worker thread.
    ''' </summary>
    Private ReadOnly progress As New System.Progress(Of PorcentajeRealizadoEventArgs)(
Sub(ByVal porcentaje As PorcentajeRealizadoEventArgs)
    ProgressBarPorcentajeRealizado.Value = porcentaje.ProcentajeRealizadoValorInt32
End Sub)

    ''' <summary>
    ''' Shared between a running HacerTareaAsincrona and CancelarTareaAsincrona. Each run replaces
    ''' it, and that run's Finally disposes it and sets it to Nothing, which is how a cancel press
    ''' detects that no run is active.
    ''' </summary>
    Private sourceCancellationToken As New System.Threading.CancellationTokenSource

    ' -- Contiene las propiedades del trabajo que se va a realizar.
    Public Property ObjDatosParaTask As HashDeUnFicheroCqsTask2021

#End Region

#Region "Tareas que realiza la propia GUI"

    ''' <summary>
    ''' The checks here stop at the first problem with a single message, whereas ValidarDatosEntrada
    ''' lists all of them. The null guards return silently if named XAML elements are not yet
    ''' assigned.
    ''' </summary>
    Private Async Sub HacerTareaAsincrona()

        If ControlOpenFileDialog Is Nothing Then
            Exit Sub
        End If

        If ControlComboBoxHuellaDigital Is Nothing Then
            Exit Sub
        End If

        If ControlComboBoxFormatoSalida Is Nothing Then
            Exit Sub
        End If

        If CheckBoxCopiarPortapapeles Is Nothing Then
            Exit Sub
        End If

        If CheckBoxSaveEnFichero Is Nothing Then
            Exit Sub
        End If

        If TextBoxInformes Is Nothing Then
            Exit Sub
        End If

        ' -- Comprobar los datos de entrada.
        If ControlOpenFileDialog.ZIsValid = False Then
            TextBoxInformes.Text = ControlOpenFileDialog.ZValidate().ErrorContent.ToString
            Exit Sub
        End If

        If ControlComboBoxHuellaDigital.ZValorToCampoEnumerado = HashMetodosE.None Then
            TextBoxInformes.Text = "Problema - Falta el algoritmo criptográfico"
            Exit Sub
        End If

        If ControlComboBoxFormatoSalida.ZValorToCampoEnumerado = HashFormatoSalidaE.None Then
            TextBoxInformes.Text = "Problema - Falta el formato de salida"
            Exit Sub
        End If

        ' -- Nuevo token de cancelación para esta tarea.
        sourceCancellationToken = New CancellationTokenSource
        Dim token As CancellationToken = sourceCancellationToken.Token

        ' -- Mostrar la barra de progreso.
        ProgressBarPorcentajeRealizado.Visibility = Visibility.Visible
        ProgressBarPorcentajeRealizado.Value = 0

        Try

            Try

                ' FileInfo only captures the path; a malformed path throws here and the inner
                ' Catch reports it.
                Dim nombreFicheroFI As New System.IO.FileInfo(ControlOpenFileDialog.ZText)
                Dim algoritmoCalculoHash As HashMetodosE = ControlComboBoxHuellaDigital.ZValorToCampoEnumerado
                Dim formatoDeSalida As HashFormatoSalidaE = ControlComboBoxFormatoSalida.ZValorToCampoEnumerado

                ' -- Preparar los datos del trabajo.
                ObjDatosParaTask = HashDeUnFicheroCqsTask2021.CreateNew()
                ObjDatosParaTask.NombreFicheroFI = nombreFicheroFI
                ObjDatosParaTask.AlgortimoCalculoHash = algoritmoCalculoHash
                ObjDatosParaTask.FormatoDeSalida = formatoDeSalida
                ObjDatosParaTask.Progress = progress
                ObjDatosParaTask.TokenCancelacion = token

                ' -- Hacer el trabajo en segundo plano.
                Await Task.Run(Sub() ObjDatosParaTask.ExecuteTrabajo())

                ' The outcome is read from the job object's own TaskStatus, not from the Task
                ' returned by Task.Run. An exception escaping ExecuteTrabajo is rethrown by the
                ' Await and ends in the Catch below with its message.
                Dim estadoTarea As TaskStatus = ObjDatosParaTask.TaskStatus

                ' Only these three statuses change the report and the buttons; any other value
                ' leaves both as they are.
                Select Case estadoTarea

                    Case TaskStatus.RanToCompletion

                        TextBoxInformes.Text = ObjDatosParaTask.ValorHash

                        ' Each option flag is assigned just before its matching Hacer call.
                        ' IsChecked.Value throws if a checkbox is in the indeterminate state, and
                        ' the inner Catch would then report that exception.
                        Using objInformes As New HashDeUnFicheroCqsInformes2021(ObjDatosParaTask)
                            objInformes.SeCopiaElValorHashEnElPortapapeles = CheckBoxCopiarPortapapeles.IsChecked.Value
                            objInformes.HacerLaTareaCopiarElValorHashEnPortapapeles()
                            objInformes.SeGrabaElvalorHashEnUnFichero = CheckBoxSaveEnFichero.IsChecked.Value
                            objInformes.HacerLaTareaSaveHashEnFichero()
                            objInformes.SeGrabaUnInformeEnUnFichero = CheckBoxSaveInformeEnFichero.IsChecked.Value
                            objInformes.HacerLaTareaSaveInformeEnFichero()
                        End Using

                        If ObjDatosParaTask.IsDisposed Then
                            Debugger.Break()
                        End If

                        ControlBotonesAceptarCancelarTerminar.ZEstado = UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Aceptar

                    Case TaskStatus.Faulted

                        TextBoxInformes.Text = "Error no controlado"
                        ControlBotonesAceptarCancelarTerminar.ZEstado = UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Aceptar

                    Case TaskStatus.Canceled

                        TextBoxInformes.Text = "Cancelado por el usuario"
                        ControlBotonesAceptarCancelarTerminar.ZEstado = UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Aceptar

                End Select

            Catch ex As Exception

                ' Reached for exceptions from the setup, the awaited job or the report step. Only
                ' the message is shown; the button state is not changed here.
                TextBoxInformes.Text = ex.Message

            End Try

        Finally

            ' -- Liberar el token de cancelación.
            sourceCancellationToken.Dispose()
            ' With the field set to Nothing, a later cancel press exits early instead of touching
            ' a disposed source.
            sourceCancellationToken = Nothing
            token = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Only signals the token; the job decides when to stop, and HacerTareaAsincrona then reports
    ''' whatever status the job ends with.
    ''' </summary>
    Private Sub CancelarTareaAsincrona()

        ' A source disposed between the Nothing check and Cancel raises ObjectDisposedException,
        ' which is ignored. Any exception other than the two listed is rethrown.
        Try

            If sourceCancellationToken Is Nothing Then
                Exit Sub
            End If

            ' Cancelar el Cancellation token source original.
            sourceCancellationToken.Cancel()


            ControlBotonesAceptarCancelarTerminar.ZEstado = UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Aceptar

        Catch ex As ObjectDisposedException
            ' -- No hace nada.

        Catch ex As NullReferenceException
            ' -- No hace nada.

        Catch
            Throw

        End Try

    End Sub

#End Region

#Region "Manejadores de la Gui"

    ''' <summary>
    ''' A new path makes any stored result stale. Clearing the hexadecimal value in particular makes
    ''' the format handler revalidate instead of showing an old hash.
    ''' </summary>
    Private Sub ControlOpenFileDialog_ZTextChanged(sender As Object, e As RoutedEventArgs) Handles ControlOpenFileDialog.ZTextChanged

        ' -- Todos mis datos grabados con estos nuevos datos de entrada ya no son válidos.
        If ObjDatosParaTask IsNot Nothing Then
            ObjDatosParaTask.ValorHashCalculadoBinario = String.Empty
            ObjDatosParaTask.ValorHashCalculadoBase64 = String.Empty
            ObjDatosParaTask.ValorHashCalculadoHexadecimal = String.Empty
        End If
        ValidarDatosEntrada()

        e.Handled = True

    End Sub

    ''' <summary>
    ''' Before any run, ObjDatosParaTask is Nothing, so only validation happens. After a run, the
    ''' stored values are cleared and the format combo is reset to its first entry. If that changes
    ''' the index, it fires ControlComboBoxFormatoSalida_SelectionChanged, which then finds no
    ''' hexadecimal value and revalidates.
    ''' </summary>
    Private Sub ControlComboBoxHash_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles ControlComboBoxHuellaDigital.SelectionChanged

        If ObjDatosParaTask Is Nothing Then
            ValidarDatosEntrada()
            Exit Sub
        End If

        If ControlComboBoxFormatoSalida Is Nothing Then
            Exit Sub
        End If

        If TextBoxInformes Is Nothing Then
            Exit Sub
        End If
        ' -- Si el usuario ha cambiad el algoritmo del cálculo hash no puedo tener datos previos calculados.
        ObjDatosParaTask.ValorHashCalculadoBinario = String.Empty
        ObjDatosParaTask.ValorHashCalculadoBase64 = String.Empty
        ObjDatosParaTask.ValorHashCalculadoHexadecimal = String.Empty
        ' -- Actualizar el formato de salida.
        ControlComboBoxFormatoSalida.SelectedIndex = 0

        ' -- Info en la pantalla.
        TextBoxInformes.Text = String.Empty

        ' -- Datos validos.
        ValidarDatosEntrada()

        e.Handled = True

    End Sub

    ''' <summary>
    ''' The stored hexadecimal string marks that a result exists for the current file and algorithm;
    ''' only then is the matching stored value shown without recomputing. Example: after a run,
    ''' switching from Hexadecimal_Base16 to Base64 just copies ValorHashCalculadoBase64 into the
    ''' report box.
    ''' </summary>
    Private Sub ControlComboBoxFormatoSalida_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles ControlComboBoxFormatoSalida.SelectionChanged

        If ObjDatosParaTask Is Nothing = False _
            AndAlso String.IsNullOrWhiteSpace(ObjDatosParaTask.ValorHashCalculadoHexadecimal) = False Then

            Select Case ControlComboBoxFormatoSalida.ZValorToCampoEnumerado

                Case HashFormatoSalidaE.None

                    ' -- Esta Inconsistente el algoritmo o el formatoSalida.
                    ValidarDatosEntrada()

                Case HashFormatoSalidaE.Binario

                    ' -- Mostrar el codigo binario calculado por el algoritmo de HASH.
                    TextBoxInformes.Text = ObjDatosParaTask.ValorHashCalculadoBinario

                Case HashFormatoSalidaE.Base64

                    ' -- Mostrar el codigo BASE 64.
                    TextBoxInformes.Text = ObjDatosParaTask.ValorHashCalculadoBase64

                Case HashFormatoSalidaE.Hexadecimal_Base16

                    ' -- Mostar el código hexadecimal calculado por el algoritmo de HASH.
                    TextBoxInformes.Text = ObjDatosParaTask.ValorHashCalculadoHexadecimal

                Case Else
                    ' Any enum value without a Case here throws, so adding a HashFormatoSalidaE
                    ' member needs a new branch.
                    Throw New ArgumentOutOfRangeException(
                                      paramName:="HashFormatoSalidaE",
                                      actualValue:=ControlComboBoxFormatoSalida.ZValorToCadenaSelectedValue,
                                      message:="La enumeración ha cambiado y no se ha actualizado esta parte del código")
            End Select

        Else

            ' -- Hay que calcular el codigo Hash de nuevo.
            ValidarDatosEntrada()

        End If

        e.Handled = True

    End Sub


    ''' <summary>
    ''' Checkbox changes only revalidate; they leave the stored hash values untouched.
    ''' </summary>
    Private Sub CheckBoxSaveEnFichero_Checked(sender As Object, e As RoutedEventArgs) Handles CheckBoxSaveEnFichero.Checked

        ValidarDatosEntrada()
        e.Handled = True

    End Sub

    Private Sub CheckBoxSaveEnFichero_Unchecked(sender As Object, e As RoutedEventArgs) Handles CheckBoxSaveEnFichero.Unchecked

        ValidarDatosEntrada()
        e.Handled = True

    End Sub

    Private Sub CheckBoxCopiarPortapapeles_Unchecked(sender As Object, e As RoutedEventArgs) Handles CheckBoxCopiarPortapapeles.Unchecked

        ValidarDatosEntrada()
        e.Handled = True

    End Sub

    Private Sub CheckBoxCopiarPortapapeles_Checked(sender As Object, e As RoutedEventArgs) Handles CheckBoxCopiarPortapapeles.Checked

        ValidarDatosEntrada()
        e.Handled = True

    End Sub


#End Region

#Region "Validar Datos de entrada"

    ''' <summary>
    ''' The null guards cover handlers that fire while named elements may not yet be assigned, such
    ''' as selection events during XAML loading.
    ''' </summary>
    Private Sub ValidarDatosEntrada()

        If ControlOpenFileDialog Is Nothing Then
            Exit Sub
        End If

        If ControlComboBoxHuellaDigital Is Nothing Then
            Exit Sub
        End If

        If ControlComboBoxFormatoSalida Is Nothing Then
            Exit Sub
        End If

        If CheckBoxCopiarPortapapeles Is Nothing Then
            Exit Sub
        End If

        If CheckBoxSaveEnFichero Is Nothing Then
            Exit Sub
        End If

        If TextBoxInformes Is Nothing Then
            Exit Sub
        End If

        If ProgressBarPorcentajeRealizado Is Nothing Then
            Exit Sub
        End If

        ' -- Borrar el texto.
        TextBoxInformes.Clear()

        ' -- Ocultar la barra de progreso, (NOTA - No liberar memoria sólo ocultar)
        ProgressBarPorcentajeRealizado.Visibility = Visibility.Hidden

        ' Every check runs even after a failure, so the report lists all problems; with no valid
        ' path and no algorithm, the box holds two lines.
        Dim HayErrores As Boolean


        If ControlOpenFileDialog.ZIsValid = False Then
            WriteTextBoxInformes(ControlOpenFileDialog.ZValidate().ErrorContent.ToString)
            HayErrores = True
        End If

        If ControlComboBoxHuellaDigital.ZValorToCampoEnumerado = HashMetodosE.None Then
            WriteTextBoxInformes("Falta el algoritmo criptográfico Hash ")
            HayErrores = True
        End If

        If ControlComboBoxFormatoSalida.ZValorToCampoEnumerado = HashFormatoSalidaE.None Then
            WriteTextBoxInformes("Falta el formato de salida Hash ")
            HayErrores = True
        End If

        ' Inicio is set for invalid input and Aceptar for valid input.
        If HayErrores = False Then

            ' -- Si llego aquí activo el acceso al botón aceptar porque los datos entrada son correctos.
            ControlBotonesAceptarCancelarTerminar.ZEstado = UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Aceptar

        Else

            ' -- Si llego aquí desactivo el acceso al botón aceptar porque los datos entrada son incorrectos.
            ControlBotonesAceptarCancelarTerminar.ZEstado = UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Inicio

        End If

    End Sub

    ''' <summary>
    ''' Each message gets a leading space and its own line. For example, two errors give " Falta el
    ''' algoritmo criptográfico Hash " and " Falta el formato de salida Hash " on separate lines.
    ''' </summary>
    Private Sub WriteTextBoxInformes(paramNuevaLinea As String)

        If TextBoxInformes Is Nothing Then
            Exit Sub
        End If

        TextBoxInformes.Text &= " " & paramNuevaLinea
        TextBoxInformes.Text &= Environment.NewLine

    End Sub

#End Region

End Class
