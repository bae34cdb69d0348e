' A WPF user control that checks whether a chosen file matches an expected hash value. The
' expected text comes either from the text box or from a hash file read by
' HashProcesoLecturaFicheroCqs. HashProcesoLecturaAveriguarAlgoritmoHashCqs then works out the
' algorithm and output format from that text. HashDeUnFicheroCqsTask2021 hashes the file on a
' thread-pool thread, sending progress through the shared Progress field, and the result picks
' which of three labels is shown. Every input change runs ValidarDatosEntrada to set the button
' state. Cancel reaches the running work through the sourceCancellationToken field, and Close is
' re-raised as this control's own bubbling routed event.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Runtime.Remoting.Messaging
Imports System.Threading
Imports System.Threading.Tasks
Imports System.Windows
Imports Dll_Wpf_UC_Libreria_2020
Imports Dll_Wpf_UC_Libreria_2020.Util.Numeros
Imports Dll_Wpf_UC_Libreria_2020.Util.Interfaces
Imports H_CalculoMd5.Util.Criptografia

'----------------------------------------------------------------------------------
' name class: UC_CalculosHashPestañaComprobar 
'
' - Version: 0.00. (23/09/2020 a 23/09/2020). Creacion. 
'----------------------------------------------------------------------------------   

Public Class UC_CalculosHashPestañaComprobar
    ''' <summary>
    ''' A field initializer runs inside the constructor on the UI thread, so Progress captures the
    ''' UI synchronization context. Its callback therefore runs on the UI thread and may set the
    ''' progress bar even though the report comes from the Task.Run worker.
    ''' </summary>
    Private ReadOnly progress As New Progress(Of PorcentajeRealizadoEventArgs)(Sub(porcentaje As PorcentajeRealizadoEventArgs)
                                                                                   ProgressBarPorcentajeRealizado.Value = porcentaje.ProcentajeRealizadoValorInt32
                                                                               End Sub)
    ''' <summary>
    ''' A new source is made for each run and is disposed and set to Nothing when the run ends.
    ''' CancelarTareaAsincrona relies on that Nothing to know no run is active.
    ''' </summary>
    Private sourceCancellationToken As New CancellationTokenSource()


    ''' <summary>
    ''' The three result properties start as empty and None, so nothing counts as detected before
    ''' the first Aceptar.
    ''' </summary>
    Public Sub New()
        TextoHashRecuperado = String.Empty
        AlgortimoCalculoHash = HashMetodosE.None
        FormatoDeSalida = HashFormatoSalidaE.None

        ' This call is required by the designer.
        InitializeComponent()

        ' This runs after InitializeComponent so the named controls exist and the buttons match
        ' the still empty input.
        ValidarDatosEntrada()
        
        ' Add any initialization after the InitializeComponent() call.
    End Sub
    ''' <summary>
    ''' Puts the control back in text-entry mode with nothing selected. Clearing the text and
    ''' toggling the radio buttons fire the change handlers, which run ValidarDatosEntrada. The
    ''' state assignment at the end runs after them, so Aceptar is the state left in place.
    ''' </summary>
    Public Sub ZClear()
        ControlOpenFileDialog.ZClear()
        ControlOpenFileDialogFicheroValorHash.ZClear()
        ControlTextBoxCadenaConValorHash.Clear()

        RadioButtonFicheroHash.IsChecked = False
        RadioButtonCadenaConValorHash.IsChecked = True

        LabelValoresEsperando.Visibility = Visibility.Visible
        LabelValoresCorrectos.Visibility = Visibility.Collapsed
        LabelValoresNoCoinciden.Visibility = Visibility.Collapsed

        ProgressBarPorcentajeRealizado.Visibility = Visibility.Collapsed

        ControlBotonesAceptarCancelarTerminar.ZEstado = UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Aceptar
    End Sub
#Region "Propiedades Evento Routed"

    ''' <summary>
    ''' Bubble routing lets any ancestor element handle the close request with a handler for
    ''' ZBotonClosePulsado.
    ''' </summary>
    Private Shared ReadOnly ZBotonClosePulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonClosePulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_CalculosHashPestañaComprobar))

    ''' <summary>
    ''' The RaiseEvent block is empty, so the event can only be raised through ZOnBotonClosePulsado,
    ''' which uses UIElement.RaiseEvent.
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
        Me.RaiseEvent(New RoutedEventArgs(UC_CalculosHashPestañaComprobar.ZBotonClosePulsadoEventArgs))
    End Sub
#End Region '#Region "Propiedades Evento Routed"
#Region "ControlBotonesAceptarCancelarTerminar"
    ''' <summary>
    ''' Marking the inner event handled stops it from bubbling past this control.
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
    ''' The inner control's close event is swallowed here and replaced by this control's own event,
    ''' so listeners see this control as the source.
    ''' </summary>
    Private Sub ControlBotonesAceptarCancelarTerminar_ZBotonClosePulsado(sender As Object, e As RoutedEventArgs) Handles ControlBotonesAceptarCancelarTerminar.ZBotonClosePulsado
        ZOnBotonClosePulsado()
        e.Handled = True
    End Sub

#End Region 'ControlBotonesAceptarCancelarTerminar
#Region "Comandos del menu contextual (boton derecho del raton)"
#Region "Menu Delete"

    Private Sub MenuEdicionDeleteCmd_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        ControlTextBoxCadenaConValorHash.Clear()
    End Sub

    ''' <summary>
    ''' The Delete command is enabled only while the text box holds at least one character,
    ''' including whitespace.
    ''' </summary>
    Private Sub MenuEdicionDeleteCmd_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        If (ControlTextBoxCadenaConValorHash.Text.Length > 0) Then
            e.CanExecute = True
        Else
            e.CanExecute = False
        End If
    End Sub
#End Region 'Menu Delete 
#End Region 'Comandos del menu contextual (boton derecho del raton)
#Region "Task asincrono"
    ''' <summary>
    ''' Holds the object of the latest run. It is replaced at the start of each run and read again
    ''' after the Await to get the status and the hash values.
    ''' </summary>
    Public Property ObjDatosParaTask As HashDeUnFicheroCqsTask2021

    ''' <summary>
    ''' Async Sub because it is started from a button handler. The code after the Await resumes on
    ''' the UI thread, so it can update the controls directly.
    ''' </summary>
    Private Async Sub HacerTareaAsincrona()
        If IsNothing(ControlOpenFileDialog) Then
            Exit Sub
        End If
        If IsNothing(ControlOpenFileDialogFicheroValorHash) Then
            Exit Sub
        End If
        If IsNothing(ControlTextBoxCadenaConValorHash) Then
            Exit Sub
        End If

        ' The fields are cleared before detection. A failed detection therefore leaves None, never
        ' the values of an earlier run.
        TextoHashRecuperado = String.Empty
        AlgortimoCalculoHash = HashMetodosE.None
        FormatoDeSalida = HashFormatoSalidaE.None

        AuxiliarCalculosAlgoritmoHash()

        'no se ha podido averiguar el algoritmo, los valores no coinciden
        If AlgortimoCalculoHash = HashMetodosE.None Then
            LabelValoresCorrectos.Visibility = Visibility.Collapsed
            LabelValoresEsperando.Visibility = Visibility.Collapsed
            LabelValoresNoCoinciden.Visibility = Visibility.Visible
            Exit Sub
        End If

        ' A fresh source is needed because the previous run's source was disposed in its Finally
        ' block.
        sourceCancellationToken = New CancellationTokenSource()
        Dim tokenCancelacion As CancellationToken = sourceCancellationToken.Token

        Try
            LabelValoresEsperando.Visibility = Visibility.Visible
            LabelValoresCorrectos.Visibility = Visibility.Collapsed
            LabelValoresNoCoinciden.Visibility = Visibility.Collapsed
            ProgressBarPorcentajeRealizado.Visibility = Visibility.Visible

            Dim ficheroFI As New FileInfo(ControlOpenFileDialog.ZText)

            ' The file name, detected algorithm, format, progress reporter and token are all
            ' copied into the task object before it runs. The worker thread reads only that
            ' object, not the controls.
            ObjDatosParaTask = HashDeUnFicheroCqsTask2021.CreateNew()
            ObjDatosParaTask.NombreFicheroFI = ficheroFI
            ObjDatosParaTask.AlgortimoCalculoHash = AlgortimoCalculoHash
            ObjDatosParaTask.FormatoDeSalida = FormatoDeSalida
            ObjDatosParaTask.Progress = progress
            ObjDatosParaTask.TokenCancelacion = tokenCancelacion

            ' Task.Run keeps the hashing off the UI thread, so the window stays responsive and can
            ' show progress.
            Await Task.Run(Sub() ObjDatosParaTask.ExecuteTrabajo())

            ' The outcome comes from the TaskStatus stored on the object, not from the awaited
            ' Task. Results, faults and cancellation are reported through that property.
            Select Case ObjDatosParaTask.TaskStatus
                Case TaskStatus.RanToCompletion
                    AuxiliarMostrarResultadoComparacion(ObjDatosParaTask, TextoHashRecuperado)
                    ControlBotonesAceptarCancelarTerminar.ZEstado = UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Aceptar
                Case TaskStatus.Faulted
                    ' Messages are written into the expected-hash text box and replace what the
                    ' user typed. That change also fires TextChanged and revalidates the input.
                    ControlTextBoxCadenaConValorHash.Text = "Error no controlado"
                    ControlTextBoxCadenaConValorHash.Text &= Environment.NewLine
                    ' The error text comes from the object's ResultadoValidacion, reached by
                    ' casting it to ImplementacionValidationResult.
                    ControlTextBoxCadenaConValorHash.Text &= DirectCast(ObjDatosParaTask, ImplementacionValidationResult).ResultadoValidacion.ErrorContent.ToString()
                    ControlBotonesAceptarCancelarTerminar.ZEstado = UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Aceptar
                Case TaskStatus.Canceled
                    ControlTextBoxCadenaConValorHash.Text = "Cancelado por el usuario"
                    ControlBotonesAceptarCancelarTerminar.ZEstado = UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Aceptar
            End Select
        Catch ex As Exception
            ControlTextBoxCadenaConValorHash.Text = "Error no controlado"
            ControlTextBoxCadenaConValorHash.Text &= Environment.NewLine
            ControlTextBoxCadenaConValorHash.Text &= ex.Message
            ControlBotonesAceptarCancelarTerminar.ZEstado = UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Aceptar
        Finally
            ' After disposal the field becomes Nothing, so a Cancel pressed after the run has
            ' ended returns without effect.
            sourceCancellationToken.Dispose()
            sourceCancellationToken = Nothing
            tokenCancelacion = Nothing
        End Try
    End Sub

    Private Sub CancelarTareaAsincrona()
        Try
            If sourceCancellationToken Is Nothing Then
                Exit Sub
            End If
            ' ObjectDisposedException is swallowed because the source may be disposed between the
            ' Nothing check and this call. Any other exception is rethrown.
            sourceCancellationToken.Cancel()
        Catch ex As ObjectDisposedException
            'No hacer nada si la fuente ya se ha cerrado
        Catch exNull As NullReferenceException
            'No hacer nada si la fuente ya se ha cerrado
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' The expected hash text, taken from the text box or from the hash file.
    ''' </summary>
    Private Property TextoHashRecuperado As String

    ''' <summary>
    ''' None means no algorithm could be identified from TextoHashRecuperado.
    ''' </summary>
    Private Property AlgortimoCalculoHash As HashMetodosE

    Private Property FormatoDeSalida As HashFormatoSalidaE

    ''' <summary>
    ''' Fills the three properties from the chosen source of the expected hash. Any early exit
    ''' leaves them at empty and None.
    ''' </summary>
    Private Sub AuxiliarCalculosAlgoritmoHash()
        TextoHashRecuperado = String.Empty
        AlgortimoCalculoHash = HashMetodosE.None
        FormatoDeSalida = HashFormatoSalidaE.None


        If IsNothing(RadioButtonFicheroHash) Then
            Exit Sub
        End If
        If IsNothing(ControlOpenFileDialogFicheroValorHash) Then
            Exit Sub

        End If
        If IsNothing(RadioButtonCadenaConValorHash) Then
            Exit Sub
        End If
        If IsNothing(ControlTextBoxCadenaConValorHash) Then
            Exit Sub
        End If
        Dim datosFiltrados As Boolean

        ' IsChecked is Nullable(Of Boolean), so Nothing is treated as False here. The file is read
        ' only when the file radio button is checked.
        If RadioButtonFicheroHash.IsChecked Then
            Using auxHashProceso As New HashProcesoLecturaFicheroCqs(New FileInfo(ControlOpenFileDialogFicheroValorHash.ZText))

                auxHashProceso.ExecuteTrabajo()
                TextoHashRecuperado = auxHashProceso.TextoHashRecuperado
                datosFiltrados = True
            End Using
        End If

        ' If both radio buttons read as checked, the text box value set here replaces the text
        ' read from the file.
        If RadioButtonCadenaConValorHash.IsChecked Then
            datosFiltrados = True
            TextoHashRecuperado = ControlTextBoxCadenaConValorHash.Text

        End If

        'no tenia ningun valor para hacer la prueba
        If datosFiltrados = False Then
            Exit Sub
        End If

        'no tenia ningun valor para hacer la prueba
        If String.IsNullOrWhiteSpace(TextoHashRecuperado) Then
            Exit Sub
        End If

        ' The algorithm and format come only from the text itself. For example, the same text is
        ' classed the same way whether it was typed or read from a file.
        Using HashProcesoLee As New HashProcesoLecturaAveriguarAlgoritmoHashCqs(TextoHashRecuperado)
            HashProcesoLee.ExecuteTrabajo()
            AlgortimoCalculoHash = HashProcesoLee.AlgortimoCalculoHash
            FormatoDeSalida = HashProcesoLee.FormatoDeSalida
        End Using
    End Sub

    ''' <summary>
    ''' String.Equals compares ordinally, so any spaces in the expected text count as differences,
    ''' and so does letter case, except in a hexadecimal value. Line breaks count only outside a
    ''' Base64 value, which the program writes on two lines for SHA-512.
    ''' </summary>
    Private Sub AuxiliarMostrarResultadoComparacion(
        paramObjDatosParaTask As HashDeUnFicheroCqsTask2021,
        paramTextoHashRecuperado As String)


        If IsNothing(paramObjDatosParaTask) Then
            Exit Sub
        End If

        ' The format is read from the task object, which was given the detected FormatoDeSalida
        ' before the run.
        Dim auxFormatoSalida = paramObjDatosParaTask.FormatoDeSalida
        'Ocultamos todos los label, despues mostraremos el que vaya segun estado
        LabelValoresCorrectos.Visibility = Visibility.Collapsed
        LabelValoresEsperando.Visibility = Visibility.Collapsed
        LabelValoresNoCoinciden.Visibility = Visibility.Collapsed
        ProgressBarPorcentajeRealizado.Visibility = Visibility.Collapsed


        Select Case auxFormatoSalida
            Case HashFormatoSalidaE.None
                'Ponemos no coinciden
                LabelValoresNoCoinciden.Visibility = Visibility.Visible
            ' For example, a computed "ABC1" matches an expected "abc1".
            Case HashFormatoSalidaE.Hexadecimal_Base16
                'miramos si con Hexadecimal_Base16

                If String.Equals(paramObjDatosParaTask.ValorHashCalculadoHexadecimal, paramTextoHashRecuperado, StringComparison.OrdinalIgnoreCase) Then
                    LabelValoresCorrectos.Visibility = Visibility.Visible
                Else
                    LabelValoresNoCoinciden.Visibility = Visibility.Visible
                End If
            Case HashFormatoSalidaE.Binario
                'miramos si coincide el string con la resolución del algorimo
                If String.Equals(paramObjDatosParaTask.ValorHashCalculadoBinario, paramTextoHashRecuperado) Then
                    LabelValoresCorrectos.Visibility = Visibility.Visible
                Else
                    LabelValoresNoCoinciden.Visibility = Visibility.Visible
                End If
            ' Only Environment.NewLine sequences are removed from both sides, so any other
            ' line-break form still counts as a difference.
            Case HashFormatoSalidaE.Base64
                'miramos si coincide el string con la resolución del algorimo
                If String.Equals(paramObjDatosParaTask.ValorHashCalculadoBase64.Replace(Environment.NewLine, String.Empty), paramTextoHashRecuperado.Replace(Environment.NewLine, String.Empty)) Then
                    LabelValoresCorrectos.Visibility = Visibility.Visible
                Else
                    LabelValoresNoCoinciden.Visibility = Visibility.Visible
                End If
            Case Else
                ' The exception leaves this method and is caught by the Try in
                ' HacerTareaAsincrona.
                Throw New ArgumentOutOfRangeException(NameOf(auxFormatoSalida), auxFormatoSalida, "Problemas de valores de la enumeración. modificada sin actualizar este código")
        End Select
    End Sub
#End Region 'Task asincrono
#Region "Validacion Usuario y Estados botones Aceptar, Cancelar y Cerrar"
    ''' <summary>
    ''' Changing the file to hash revalidates at once so the button state follows the input.
    ''' </summary>
    Private Sub ControlOpenFileDialog_ZTextChanged(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles ControlOpenFileDialog.ZTextChanged
        ValidarDatosEntrada()
        e.Handled = True
    End Sub
    Private Sub ControlOpenFileDialogFicheroValorHash_ZTextChanged(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles ControlOpenFileDialogFicheroValorHash.ZTextChanged
        ValidarDatosEntrada()
        e.Handled = True
    End Sub
    ''' <summary>
    ''' El control del fichero con el valor hash sólo está activo mientras se elige ese origen.
    ''' </summary>
    Private Sub RadioButtonFicheroHash_CheckedUnchecked(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles RadioButtonFicheroHash.Checked, RadioButtonFicheroHash.Unchecked
        ControlOpenFileDialogFicheroValorHash.IsEnabled = RadioButtonFicheroHash.IsChecked.Value
        ValidarDatosEntrada()
        e.Handled = True
    End Sub
    Private Sub ControlTextBoxCadenaConValorHash_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs) Handles ControlTextBoxCadenaConValorHash.TextChanged
        ValidarDatosEntrada()
        e.Handled = True
    End Sub
    ''' <summary>
    ''' The named controls are Nothing until InitializeComponent assigns them, and the guards make
    ''' an early call return without effect. Valid input puts the buttons in Aceptar, and invalid
    ''' input puts them in Inicio (only Terminar).
    ''' </summary>
    Private Sub ValidarDatosEntrada()
        If IsNothing(ControlOpenFileDialog) Then
            Exit Sub
        End If
        If IsNothing(ControlOpenFileDialogFicheroValorHash) Then
            Exit Sub
        End If
        If IsNothing(ControlTextBoxCadenaConValorHash) Then
            Exit Sub
        End If
        If IsNothing(RadioButtonFicheroHash) Then
            Exit Sub
        End If
        If IsNothing(RadioButtonCadenaConValorHash) Then
            Exit Sub
        End If
        Dim auxHayError As Boolean

        'Validamos si esta lleno y corresponde a un fichero real
        If (ControlOpenFileDialog.ZIsValid = False) Then
            auxHayError = True
        End If

        'Si existe el control fichero validamos
        If RadioButtonFicheroHash.IsChecked Then
            If (ControlOpenFileDialogFicheroValorHash.ZIsValid = False) Then
                auxHayError = True
            End If
        End If

        ' For example, a valid file with the text source chosen and only spaces typed gives
        ' auxHayError = True, so the buttons go to Inicio.
        If RadioButtonCadenaConValorHash.IsChecked Then
            If String.IsNullOrWhiteSpace(ControlTextBoxCadenaConValorHash.Text) Then
                auxHayError = True
            End If
        End If

        If auxHayError = False Then
            ControlBotonesAceptarCancelarTerminar.ZEstado = UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Aceptar
        Else


            ControlBotonesAceptarCancelarTerminar.ZEstado = UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Inicio
        End If
    End Sub

#End Region
End Class
