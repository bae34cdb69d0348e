''' <summary>
''' Wraps an inner multiline text control, a percentage progress bar and two text boxes for
''' remaining items and remaining time into one progress-reporting panel. Most members forward
''' straight to the inner text control, so text, selection, spell-check and the info, warning and
''' error entry writers behave as that control defines them. ZActualizaDatos is called once per
''' progress report to log an entry, scroll to the end and refresh the bar and counters.
''' ZActualizaDatosProcesoTerminado closes a run by forcing 100 percent and zero remaining, and
''' ZClear resets everything for the next run. Double-clicking the log opens its full text in a
''' modal viewer.
''' </summary>
Public Class Uc_Wpf_TextBoxMultilineaMensajesInformativosTask

    Public Property ZSpellCheck As Boolean
        Get
            Return ControlTextBoxMultilinea.ZSpellCheck
        End Get
        Set(ByVal value As Boolean)
            ControlTextBoxMultilinea.ZSpellCheck = value
        End Set
    End Property

    Public Sub [Select](paramStart As Integer, paramLength As Integer)
        ControlTextBoxMultilinea.Select(paramStart, paramLength)
    End Sub
    Public Property ZSelectedText As String
        Get
            ' Returns an empty string instead of reading from an unassigned inner control.
            If ControlTextBoxMultilinea Is Nothing Then Return String.Empty
            Return ControlTextBoxMultilinea.SelectedText
        End Get
        Set(ByVal value As String)
            ControlTextBoxMultilinea.SelectedText = value
        End Set
    End Property
    Public Property ZSelectionStart As Integer
        Get
            ' Return Nothing in an Integer property yields 0, so an unassigned inner control
            ' reports a selection start of 0; ZSelectionLength below does the same.
            If ControlTextBoxMultilinea Is Nothing Then Return Nothing
            Return ControlTextBoxMultilinea.SelectionStart
        End Get
        Set(ByVal value As Integer)
            ControlTextBoxMultilinea.SelectionStart = value
        End Set
    End Property
    Public Property ZSelectionLength As Integer
        Get
            If ControlTextBoxMultilinea Is Nothing Then Return Nothing
            Return ControlTextBoxMultilinea.SelectionLength
        End Get
        Set(ByVal value As Integer)
            ControlTextBoxMultilinea.SelectionLength = value
        End Set
    End Property
    Public Sub ZPonerElCursorAlFinalDelTexto()
        If ControlTextBoxMultilinea Is Nothing Then Return
        ControlTextBoxMultilinea.ZScrollToEnd()
    End Sub
    Public Sub ZAppendLine(paramTextoQueSeAñade As String)
        Me.ControlTextBoxMultilinea.ZAppendLine(paramTextoQueSeAñade)
    End Sub
    Public Sub ZWrite(paramTextoQueSeAñade As String)
        Me.ControlTextBoxMultilinea.ZWrite(paramTextoQueSeAñade)
    End Sub
    Public Sub ZWriteLine(paramTextoQueSeAñade As String)
        Me.ControlTextBoxMultilinea.ZWriteLine(paramTextoQueSeAñade)
    End Sub


    ''' <summary>
    ''' Alias of ZTextoInformes; both read and write the inner control's ZText, so no separate copy
    ''' of the text is stored here.
    ''' </summary>
    Public Property ZText As String
        Get
            Return ZTextoInformes
        End Get
        Set(ByVal value As String)
            ZTextoInformes = value
        End Set
    End Property
    '''<summary> Lo uso para almacenar el texto </summary>
    Public Property ZTextoInformes As String
        Get
            If ControlTextBoxMultilinea Is Nothing Then Return String.Empty
            Return ControlTextBoxMultilinea.ZText
        End Get
        Set(ByVal value As String)
            ControlTextBoxMultilinea.ZText = value
        End Set
    End Property
    Public Property ZIsReadOnly As Boolean
        Get
            If ControlTextBoxMultilinea Is Nothing Then Return False
            Return ControlTextBoxMultilinea.IsReadOnly
        End Get
        Set(ByVal value As Boolean)
            If ControlTextBoxMultilinea Is Nothing Then Return
            ControlTextBoxMultilinea.IsReadOnly = value
        End Set
    End Property

    ''' <summary>
    ''' Changes only the log's brush; ZBackground below paints all four child controls at once.
    ''' </summary>
    Public Property ZTextoInformesBackground As System.Windows.Media.Brush
        Get
            Return Me.ControlTextBoxMultilinea.Background
        End Get
        Set(ByVal value As System.Windows.Media.Brush)
            Me.ControlTextBoxMultilinea.Background = value
        End Set
    End Property

    Public Property ZBackground As System.Windows.Media.Brush
        Get
            Return Me.ControlTextBoxMultilinea.Background
        End Get
        Set(ByVal value As System.Windows.Media.Brush)
            Me.ControlTextBoxMultilinea.Background = value
            Me.ControlProgressBarConPorcentaje.ZBackground = value
            Me.TextBoxElementosRestantes.Background = value
            Me.TextBoxTiempoRestante.Background = value
        End Set
    End Property


    ''' <summary>
    ''' Same effect as ZWriteLine; a second entry point that reaches the inner control's ZWriteLine.
    ''' </summary>
    Public Sub ZTextoInformesAppendLine(paramTextoQueSeAñade As String)
        Me.ControlTextBoxMultilinea.ZWriteLine(paramTextoQueSeAñade)
    End Sub

    Public Sub ZWriteEntryInfo(paramTextoQueSeAñade As String)
        Me.ControlTextBoxMultilinea.ZWriteEntryInfo(paramTextoQueSeAñade)
    End Sub
    Public Sub ZWriteEntryWarning(paramTextoQueSeAñade As String)
        Me.ControlTextBoxMultilinea.ZWriteEntryWarning(paramTextoQueSeAñade)
    End Sub
    Public Sub ZWriteEntryError(paramTextoQueSeAñade As String)
        Me.ControlTextBoxMultilinea.ZWriteEntryError(paramTextoQueSeAñade)
    End Sub
    Public Sub ZClearErrror()
        Me.ControlTextBoxMultilinea.ZClearErrror()
    End Sub


    ''' <summary>
    ''' Exposes the bar's numeric Value as a string through Visual Basic's implicit conversion in
    ''' both directions.
    ''' </summary>
    Public Property ZProgressBarValueString As String
        Get
            Return Me.ControlProgressBarConPorcentaje.Value
        End Get
        Set(ByVal value As String)
            Me.ControlProgressBarConPorcentaje.Value = value
        End Set
    End Property

    Public Property ZTextBoxElementosRestantes As String
        Get
            Return Me.TextBoxElementosRestantes.Text
        End Get
        Set(value As String)
            Me.TextBoxElementosRestantes.Text = value
        End Set
    End Property

    Public Property ZTextBoxTiempoRestante As String
        Get
            Return Me.TextBoxTiempoRestante.Text
        End Get
        Set(value As String)
            Me.TextBoxTiempoRestante.Text = value
        End Set
    End Property

#Region "METODOS"
    ''' <summary>
    ''' Resets the panel for a new run: empties the log and both counters, sets the bar to 0 and
    ''' gives the log and both counter boxes a white background again, undoing a colour set earlier
    ''' through ZBackground on those three boxes.
    ''' </summary>
    Public Sub ZClear()
        Me.ControlTextBoxMultilinea.ZClear()
        Me.ControlProgressBarConPorcentaje.Value = 0
        Me.TextBoxElementosRestantes.Clear()
        Me.TextBoxTiempoRestante.Clear()
        Me.ControlTextBoxMultilinea.Background = Windows.Media.Brushes.White
        Me.TextBoxElementosRestantes.Background = Windows.Media.Brushes.White
        Me.TextBoxTiempoRestante.Background = Windows.Media.Brushes.White
    End Sub

    ''' <summary>
    ''' Per-report refresh: the report's Identificador is logged as an info entry, the log scrolls
    ''' so the newest entry stays visible, and the bar and counters take the report's values.
    ''' </summary>
    Public Sub ZActualizaDatos(paramDatos As Dll_Wpf_UC_Libreria_2020.Util.Numeros.PorcentajeRealizadoEventArgs)
        Dim sError As String
        sError = String.Format("{0}", paramDatos.Identificador)
        Me.ControlTextBoxMultilinea.ZWriteEntryInfo(sError)
        Me.ControlTextBoxMultilinea.ZScrollToEnd()
        Me.ControlProgressBarConPorcentaje.Value = CDbl(paramDatos.ProcentajeRealizado)
        ' {0,5} right-aligns in a field five characters wide: a remaining count of 42 shows as
        ' three spaces then 42, and longer values are not cut.
        Me.TextBoxElementosRestantes.Text = String.Format("{0,5}", paramDatos.ValorParcialNoRealizado)
        Me.TextBoxTiempoRestante.Text = paramDatos.TiempoRestanteParaAcabarToString()
    End Sub

    '''<summary> Lo uso para añadir que el proceso ha terminado </summary>
    Public Sub ZActualizaDatosProcesoTerminado(Optional paramTexto As String = Nothing)
        Dim sError As String
        ' A null, empty or whitespace-only text falls back to the fixed word Terminado, so a
        ' finish entry is always logged.
        If String.IsNullOrWhiteSpace(paramTexto) Then
            sError = String.Format("{0}", "Terminado")
            Me.ControlTextBoxMultilinea.ZWriteEntryInfo(sError)
        Else
            sError = String.Format("{0}", paramTexto)
            Me.ControlTextBoxMultilinea.ZWriteEntryInfo(sError)
        End If
        Me.ControlTextBoxMultilinea.ZScrollToEnd()
        ' Forces the finished look whatever the last report said: bar at 100, remaining shown as
        ' four spaces then 0 through the same {0,5} width, and the time box emptied.
        Me.ControlProgressBarConPorcentaje.Value = 100
        Me.TextBoxElementosRestantes.Text = String.Format("{0,5}", 0)
        Me.TextBoxTiempoRestante.Clear()
    End Sub
#End Region

    Private Sub DobleClickMostrarVisorTexto(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles ControlTextBoxMultilinea.MouseDoubleClick
        ' Shows the log's current text in a modal viewer; ShowDialog blocks until the user
        ' dismisses it, and Close then disposes of the window.
        Dim ObjVentana As New WindowsVisorDeUnTextoDialog

        ObjVentana.ZText = Me.ControlTextBoxMultilinea.ZText
        ObjVentana.ShowDialog()
        ObjVentana.Close()
    End Sub
End Class
