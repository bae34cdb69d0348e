' Computes a hash of typed text on a background task and shows it in a chosen output format,
' optionally copying it to the clipboard and saving it to a file. Every input change (text,
' algorithm, format, either checkbox) goes through ValidarDatosEntrada, which clears the report
' box, lists missing inputs and sets the button bar to Inicio or Aceptar. Pressing Aceptar runs
' HacerTareaAsincrona, which fills a new ObjDatosDeLaCadenaParaTask, runs ExecuteTrabajo off the
' UI thread, then shows, copies and saves the result in that order. Handlers blank that object's
' three hash strings when the text or algorithm changes, so the format combo can tell whether a
' result is current. The inner Close button is re-raised as this control's own bubbling routed
' event.
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Windows
Imports System.Windows.Controls

Imports Microsoft.Win32

Imports H_CalculoMd5.Util.Criptografia
Imports Dll_Wpf_UC_Libreria_2020


Public Class UC_CalculosHashPestañaString

#Region "---------------------------------------------------------------------BOTON CERRAR"

    ''' <summary>
    ''' Registered once for the type with a bubbling strategy, so any ancestor element can attach a
    ''' ZBotonClosePulsado handler and receive it.
    ''' </summary>
    Private Shared ReadOnly ZBotonClosePulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonClosePulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_CalculosHashPestañaString))

    ''' <summary>
    ''' Resetting the text and combos can fire their change handlers, which run ValidarDatosEntrada
    ''' and may write messages or set Aceptar; the final Clear and Inicio lines run last and
    ''' override whatever those handlers left.
    ''' </summary>
    Public Sub ZClear()
        TextBoxCadenaOriginal.Clear()
        ControlComboBoxHuellaDigital.SelectedIndex = 0
        ControlComboBoxFormatoSalida.SelectedIndex = 0
        CheckBoxCopiarPortapapeles.IsChecked = False
        CheckBoxSaveEnFichero.IsChecked = False
        ProgressBarPorcentajeRealizado.Visibility = System.Windows.Visibility.Collapsed
        TextBoxInformes.Clear()
        ControlBotonesAceptarCancelarTerminar.ZEstado = UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Inicio
    End Sub

    'Event que identifica cuando se pulsa el botón cerrar
    Public Custom Event ZBotonClosePulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            ' Handlers are stored in the WPF routed-event store rather than a delegate field,
            ' which is why the RaiseEvent block is empty and raising goes through
            ' ZOnBotonClosePulsado.
            Me.AddHandler(ZBotonClosePulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonClosePulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        End RaiseEvent
    End Event

    'Funcion que se llamara cuando se dispare el event del boton cerrar
    Protected Sub ZOnBotonClosePulsado()
        ' The event starts at this control and bubbles up through its ancestors.
        Me.RaiseEvent(New System.Windows.RoutedEventArgs(ZBotonClosePulsadoEventArgs))
    End Sub

    'Los eventos del boton cerrar del control se capturan y se vuelven a enviar a otras pantallas
    Private Sub ControlBotonesAceptarCancelarTerminar_ZBotonAceptarPulsado(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles ControlBotonesAceptarCancelarTerminar.ZBotonAceptarPulsado
        ' HacerTareaAsincrona is an Async Sub, so this call returns at its first Await and
        ' e.Handled is set before the hash is done; exceptions thrown after the Await go to the
        ' dispatcher, not back to this handler.
        HacerTareaAsincrona()
        e.Handled = True
    End Sub

    Private Sub ControlBotonesAceptarCancelarTerminar_ZBotonCancelarPulsado(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles ControlBotonesAceptarCancelarTerminar.ZBotonCancelarPulsado
        ' Only marks the event handled; nothing here stops a hash task that is already running.
        e.Handled = True
    End Sub

    Private Sub ControlBotonesAceptarCancelarTerminar_ZBotonClosePulsado(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles ControlBotonesAceptarCancelarTerminar.ZBotonClosePulsado
        ' Marking the inner event handled stops it bubbling further, so ancestors see only this
        ' control's ZBotonClosePulsado.
        Me.ZOnBotonClosePulsado()
        e.Handled = True
    End Sub

#End Region

#Region "------------------------------------------------------------------------------PropiedadesPublicas"

    ''' <summary>
    ''' Nothing until the first Aceptar run, then replaced by a new object on each run; the change
    ''' handlers below blank its hash strings to mark the shown result as stale.
    ''' </summary>
    Public Property ObjDatosDeLaCadenaParaTask As HashDeUnaCadenaCqs2021

    ''' <summary>
    ''' Funcion utilizada para seleccionar la cadena a mostrar en el Control de Informes en funcion del formato de salida seleccionado
    ''' </summary>
    ''' <param name="paramObjDatosParaTask">Objeto ya rellena con los calculos para que se pueda seleccionar el contenido a mostrar</param>
    ''' <returns>Cadena con el contenido a mostrar</returns>
    Private Shared Function AuxiliarTaskMostrarResultado(ByVal paramObjDatosParaTask As HashDeUnaCadenaCqs2021) As String
        Dim result As String = String.Empty

        If paramObjDatosParaTask Is Nothing Then

            Return result

        Else

            Dim auxFormatoSalida As HashFormatoSalidaE = paramObjDatosParaTask.FormatoDeSalida

            Select Case auxFormatoSalida

                Case HashFormatoSalidaE.None
                    result = paramObjDatosParaTask.ValorHashCalculadoHexadecimal

                Case HashFormatoSalidaE.Hexadecimal_Base16
                    result = paramObjDatosParaTask.ValorHashCalculadoHexadecimal

                Case HashFormatoSalidaE.Binario
                    result = paramObjDatosParaTask.ValorHashCalculadoBinario

                Case HashFormatoSalidaE.Base64
                    result = paramObjDatosParaTask.ValorHashCalculadoBase64

                Case Else
                    ' Reached only by an enum value that has no Case above.
                    Throw New ArgumentOutOfRangeException("auxFormatoSalida", auxFormatoSalida, "Problemas de valores de la enumeración. modificada sin actualizar este código")

            End Select

            Return result
        End If
    End Function

    ''' <summary>
    ''' Uses the same format-to-string mapping as AuxiliarTaskMostrarResultado. It is called after
    ''' the Await in HacerTareaAsincrona, which resumes on the UI thread, as the Clipboard class
    ''' requires.
    ''' </summary>
    Private Shared Sub AuxiliarTaskCopiarPortapapeles(ByVal paramCopiarEnPortapepeles As Boolean, ByVal paramObjDatosParaTask As HashDeUnaCadenaCqs2021)

        If paramCopiarEnPortapepeles = False Then Return

        If paramObjDatosParaTask Is Nothing Then Return

        If paramCopiarEnPortapepeles = True Then
            Dim auxFormatoSalida As HashFormatoSalidaE = paramObjDatosParaTask.FormatoDeSalida

            Select Case auxFormatoSalida

                Case HashFormatoSalidaE.None
                    Clipboard.Clear()
                    Clipboard.SetText(paramObjDatosParaTask.ValorHashCalculadoHexadecimal)

                Case HashFormatoSalidaE.Hexadecimal_Base16
                    Clipboard.Clear()
                    Clipboard.SetText(paramObjDatosParaTask.ValorHashCalculadoHexadecimal)

                Case HashFormatoSalidaE.Binario
                    Clipboard.Clear()
                    Clipboard.SetText(paramObjDatosParaTask.ValorHashCalculadoBinario)

                Case HashFormatoSalidaE.Base64
                    Clipboard.Clear()
                    Clipboard.SetText(paramObjDatosParaTask.ValorHashCalculadoBase64)

                Case Else
                    Throw New ArgumentOutOfRangeException("auxFormatoSalida", auxFormatoSalida, "Problemas de valores de la enumeración. modificada sin actualizar este código")

            End Select



        End If
    End Sub

    ''' <summary>
    ''' The content is computed before the dialog opens. If the user cancels, nothing is written and
    ''' no error is raised.
    ''' </summary>
    Private Shared Sub AuxiliarTaskSaveToFile(ByVal paramSaveToFile As Boolean, ByVal paramObjDatosParaTask As HashDeUnaCadenaCqs2021)

        If paramSaveToFile = False Then Return

        Dim auxContendio As String = AuxiliarTaskMostrarResultado(paramObjDatosParaTask)

        Dim mensaje_entrada As String = String.Empty

        Try

            Dim saveFileDialog As SaveFileDialog = New SaveFileDialog()
            saveFileDialog.Title = "Guardar [Save] un valor Hash en un fichero"
            saveFileDialog.DefaultExt = ".Hash"
            saveFileDialog.Filter = "Ficheros Hash|*.Hash |All Files|*.*"

            ' ShowDialog returns a nullable Boolean, and the comparison is True only when the user
            ' confirmed a file name; False or Nothing skips the write.
            Dim auxResulEntrada As Boolean? = saveFileDialog.ShowDialog()

            If auxResulEntrada = True Then

                mensaje_entrada = saveFileDialog.FileName

                Dim fileInfo As FileInfo = New FileInfo(saveFileDialog.FileName)

                ' Creates any missing folders in the chosen path before the file is opened.
                If Directory.Exists(fileInfo.DirectoryName) = False Then
                    Directory.CreateDirectory(fileInfo.DirectoryName)
                End If

                ' FileMode.Create overwrites an existing file, and the Encoding.UTF8 writer puts a
                ' byte-order mark before the text.
                Using fileStreamW As FileStream = New FileStream(fileInfo.FullName, FileMode.Create)

                    Using streamReader As StreamWriter = New StreamWriter(fileStreamW, Encoding.UTF8)
                        streamReader.Write(auxContendio)
                    End Using
                End Using
            End If
        Catch exception As Exception

            ' Builds a multi-line message with module, type and method names, the chosen file name
            ' (empty if the failure came before the dialog confirmed) and the original exception
            ' type and message, then rethrows with the original as InnerException.
            Dim mensajeErrorCapturado As String

            Using stringCrearMensajeStream As New StringWriter
                stringCrearMensajeStream.Write("ERROR EN:")
                stringCrearMensajeStream.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                stringCrearMensajeStream.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                stringCrearMensajeStream.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                stringCrearMensajeStream.WriteLine(".")
                stringCrearMensajeStream.WriteLine("MENSAJE DEL CONTROL: ")
                stringCrearMensajeStream.WriteLine("Falla el proceso de obtener un nombre de fichero usando un dialogo [SaveFileDialog]  ")
                stringCrearMensajeStream.WriteLine("Nombre de fichero : [{0}] ", mensaje_entrada)
                stringCrearMensajeStream.WriteLine("Mensaje de error del sistema:")
                stringCrearMensajeStream.WriteLine("GetType: [{0}]", exception.GetType().ToString())
                stringCrearMensajeStream.WriteLine("Message: [{0}]", exception.Message)
                stringCrearMensajeStream.WriteLine("/Eof")
                stringCrearMensajeStream.Flush()
                mensajeErrorCapturado = stringCrearMensajeStream.ToString
            End Using

            Throw New System.Exception(mensajeErrorCapturado, exception)

        End Try

    End Sub
#End Region

#Region "--------------------------------------------------------------------------------------------------CONTROLES"

    ''' <summary>
    ''' Blanking the hash strings makes the format combo handler treat the screen as having no
    ''' result, so switching formats afterwards revalidates instead of showing an old hash for new
    ''' text.
    ''' </summary>
    Private Sub TextBoxCadenaOriginal_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles TextBoxCadenaOriginal.TextChanged
        If Me.ObjDatosDeLaCadenaParaTask IsNot Nothing Then
            Me.ObjDatosDeLaCadenaParaTask.ValorHashCalculadoBinario = String.Empty
            Me.ObjDatosDeLaCadenaParaTask.ValorHashCalculadoBase64 = String.Empty
            Me.ObjDatosDeLaCadenaParaTask.ValorHashCalculadoHexadecimal = String.Empty
        End If
        ValidarDatosEntrada()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The null checks cover calls that arrive before the other named controls exist. Before the
    ''' first run ObjDatosDeLaCadenaParaTask is Nothing and the handler returns without changing
    ''' anything.
    ''' </summary>
    Private Sub ControlComboBoxHash_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles ControlComboBoxHuellaDigital.SelectionChanged

        If Me.ObjDatosDeLaCadenaParaTask Is Nothing Then Exit Sub
        If Me.ControlComboBoxFormatoSalida Is Nothing Then Exit Sub
        If Me.TextBoxInformes Is Nothing Then Exit Sub

        Me.ObjDatosDeLaCadenaParaTask.ValorHashCalculadoBinario = String.Empty
        Me.ObjDatosDeLaCadenaParaTask.ValorHashCalculadoBase64 = String.Empty
        Me.ObjDatosDeLaCadenaParaTask.ValorHashCalculadoHexadecimal = String.Empty

        ' If the index actually changes, this fires the format handler, which sees the blanked
        ' hexadecimal value and revalidates; the call below validates once more either way.
        Me.ControlComboBoxFormatoSalida.SelectedIndex = 0

        Me.TextBoxInformes.Text = String.Empty

        ValidarDatosEntrada()


        e.Handled = True
    End Sub

    'Si cambia el formato y hay un valor Hash ya en pantalla se cambia el contenido del TextBoxInformes

    Private Sub ControlComboBoxFormatoSalida_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles ControlComboBoxFormatoSalida.SelectionChanged

        ' An empty hexadecimal value means there is no current result, either because nothing has
        ' run or because the algorithm or the text changed.
        If Me.ObjDatosDeLaCadenaParaTask IsNot Nothing AndAlso String.IsNullOrWhiteSpace(Me.ObjDatosDeLaCadenaParaTask.ValorHashCalculadoHexadecimal) = False Then

            ' With a result present, changing the format only swaps the displayed string without
            ' recomputing; choosing None revalidates, which clears the box and lists what is
            ' missing.
            Select Case Me.ControlComboBoxFormatoSalida.ZValorToCampoEnumerado

                Case HashFormatoSalidaE.None
                    ValidarDatosEntrada()

                Case HashFormatoSalidaE.Binario
                    Me.TextBoxInformes.Text = Me.ObjDatosDeLaCadenaParaTask.ValorHashCalculadoBinario

                Case HashFormatoSalidaE.Base64
                    Me.TextBoxInformes.Text = Me.ObjDatosDeLaCadenaParaTask.ValorHashCalculadoBase64

                Case HashFormatoSalidaE.Hexadecimal_Base16
                    Me.TextBoxInformes.Text = Me.ObjDatosDeLaCadenaParaTask.ValorHashCalculadoHexadecimal

                Case Else
                    ' Reached only by an enum value that has no Case above.
                    Throw New ArgumentOutOfRangeException("HashFormatoSalidaE", Me.ControlComboBoxFormatoSalida.ZValorToCadenaSelectedValue, "La enumeración ha cambiado y no se ha actualizado esta parte del código")
            End Select

        Else
            ValidarDatosEntrada()
        End If

        e.Handled = True
    End Sub

    ''' <summary>
    ''' Every checkbox handler revalidates, and revalidation clears TextBoxInformes, so toggling an
    ''' option removes a result already on screen while its hash strings stay stored.
    ''' </summary>
    Private Sub CheckBoxSaveEnFichero_Checked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles CheckBoxSaveEnFichero.Checked
        ValidarDatosEntrada()
        e.Handled = True
    End Sub

    Private Sub CheckBoxSaveEnFichero_Unchecked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles CheckBoxSaveEnFichero.Unchecked
        ValidarDatosEntrada()
        e.Handled = True
    End Sub

    Private Sub CheckBoxCopiarPortapapeles_Unchecked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles CheckBoxCopiarPortapapeles.Unchecked
        ValidarDatosEntrada()
        e.Handled = True
    End Sub

    Private Sub CheckBoxCopiarPortapapeles_Checked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles CheckBoxCopiarPortapapeles.Checked
        ValidarDatosEntrada()
        e.Handled = True
    End Sub
#End Region

#Region "Logica De Validación Para Habilitar El Boton Aceptar"

    ''' <summary>
    ''' Validating right after InitializeComponent gives the button bar its first state from the
    ''' empty inputs.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

        ValidarDatosEntrada()

    End Sub

    ''' <summary>
    ''' Each guard leaves the method when any control is missing, for calls made before all named
    ''' elements exist. Otherwise it hides and resets the progress bar, clears the report box and
    ''' appends one line per missing input; for example, empty text with no algorithm chosen writes
    ''' two lines and sets Inicio.
    ''' </summary>
    Private Sub ValidarDatosEntrada()
        If TextBoxCadenaOriginal Is Nothing Then Exit Sub
        If ControlComboBoxHuellaDigital Is Nothing Then Exit Sub
        If ControlComboBoxFormatoSalida Is Nothing Then Exit Sub
        If CheckBoxCopiarPortapapeles Is Nothing Then Exit Sub
        If CheckBoxSaveEnFichero Is Nothing Then Exit Sub
        If TextBoxInformes Is Nothing Then Exit Sub
        If ProgressBarPorcentajeRealizado Is Nothing Then Exit Sub

        'Ocultamos el ProgressBar
        ProgressBarPorcentajeRealizado.Visibility = System.Windows.Visibility.Collapsed
        ProgressBarPorcentajeRealizado.Value = 0

        TextBoxInformes.Clear()

        ' Starts as False and becomes True on the first missing input; nothing sets it back.
        Dim auxErrorDeEntradaDatos As Boolean

        'Validar Control1
        If String.IsNullOrWhiteSpace(TextBoxCadenaOriginal.Text) Then
            WriteTextBoxInformes("Falta el texto sobre el que se calcula el valor Hash ")
            auxErrorDeEntradaDatos = True
        End If

        If ControlComboBoxHuellaDigital.ZValorToCampoEnumerado = HashMetodosE.None Then
            WriteTextBoxInformes("Falta el algoritmo criptográfico Hash ")
            auxErrorDeEntradaDatos = True
        End If

        If ControlComboBoxFormatoSalida.ZValorToCampoEnumerado = HashFormatoSalidaE.None Then
            WriteTextBoxInformes("Falta el formato de salida Hash ")
            auxErrorDeEntradaDatos = True
        End If

        ' The button state is Inicio (only Terminar) when any input is missing and Aceptar when all
        ' are present.
        If auxErrorDeEntradaDatos = True Then
            ControlBotonesAceptarCancelarTerminar.ZEstado = UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Inicio
        Else
            ControlBotonesAceptarCancelarTerminar.ZEstado = UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Aceptar
        End If

    End Sub

#End Region

#Region "Gestion del TextBoxInformes"

    ''' <summary>
    ''' Appends rather than replaces: each call adds a space, the message and a newline, so several
    ''' validation messages stack one per line.
    ''' </summary>
    Private Sub WriteTextBoxInformes(ByVal paramNuevaLinea As String)
        If TextBoxInformes Is Nothing Then Exit Sub
        TextBoxInformes.Text &= Space(1) & paramNuevaLinea
        TextBoxInformes.Text &= Environment.NewLine
    End Sub


#End Region

#Region "Tarea asincrona"

    ''' <summary>
    ''' Repeats the input checks because it runs straight from the button. Each failure replaces the
    ''' report box text with a single message and exits before any work starts.
    ''' </summary>
    Private Async Sub HacerTareaAsincrona()
        If TextBoxCadenaOriginal Is Nothing Then Exit Sub
        If ControlComboBoxHuellaDigital Is Nothing Then Exit Sub
        If ControlComboBoxFormatoSalida Is Nothing Then Exit Sub
        If CheckBoxCopiarPortapapeles Is Nothing Then Exit Sub
        If CheckBoxSaveEnFichero Is Nothing Then Exit Sub
        If TextBoxInformes Is Nothing Then Exit Sub

        If String.IsNullOrWhiteSpace(TextBoxCadenaOriginal.Text) Then
            TextBoxInformes.Text = "Falta la cadena de la que se va a calcular su valor Hash"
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

        Dim auxAlgoritmoHash As HashMetodosE = ControlComboBoxHuellaDigital.ZValorToCampoEnumerado
        Dim auxFormatoSalida As HashFormatoSalidaE = ControlComboBoxFormatoSalida.ZValorToCampoEnumerado

        ProgressBarPorcentajeRealizado.Visibility = System.Windows.Visibility.Collapsed
        ProgressBarPorcentajeRealizado.Value = 0

        ' A new object is made on each run and replaces the previous one, so no earlier result or
        ' state carries into this calculation.
        ObjDatosDeLaCadenaParaTask = HashDeUnaCadenaCqs2021.CreateNew()
        ObjDatosDeLaCadenaParaTask.CadenaOriginalDeLaQueCalculaSuValorHash = TextBoxCadenaOriginal.Text
        ObjDatosDeLaCadenaParaTask.AlgortimoCalculoHash = auxAlgoritmoHash
        ObjDatosDeLaCadenaParaTask.FormatoDeSalida = auxFormatoSalida

        ' ExecuteTrabajo runs on a thread-pool thread so the UI stays responsive; the Return 1
        ' only gives the Task a result, and the hash values come back through the shared object.
        Await Task.Run(Function()
                           ObjDatosDeLaCadenaParaTask.ExecuteTrabajo()
                           Return 1
                       End Function)

        ' Runs on the UI thread after the Await. The checkbox values used below are read now,
        ' after the hash finished, not when Aceptar was pressed.
        TextBoxInformes.Text = AuxiliarTaskMostrarResultado(ObjDatosDeLaCadenaParaTask)

        AuxiliarTaskCopiarPortapapeles(CheckBoxCopiarPortapapeles.IsChecked.Value, ObjDatosDeLaCadenaParaTask)

        ' The file dialog opens after the result is shown and copied. If saving throws, the
        ' Aceptar state below is never set.
        AuxiliarTaskSaveToFile(CheckBoxSaveEnFichero.IsChecked.Value, ObjDatosDeLaCadenaParaTask)

        ' Returns the buttons to Aceptar so the same inputs can be run again.
        ControlBotonesAceptarCancelarTerminar.ZEstado = UC_Wpf_BotonesAceptarCancelarTerminar.EstadoE.Aceptar
    End Sub

#End Region

End Class
