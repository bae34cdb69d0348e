' Provides a modal dialog where the user picks a date on a calendar and a time on a time picker,
' and sees both as one formatted text that the caller reads back. Changes from either control go
' through EscribeTextoHora, which joins the calendar's date with the picker's time into
' LocalTextBox using ZCadenaFormato. A Boolean flag stops that routine from re-entering itself
' while it writes the text. Window position, size, Topmost and state are read from an INI file
' when the window initializes and written back when it closes, in a section named after this
' class. The accept and cancel commands set DialogResult, which the caller reads after ShowDialog.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports Dll_Wpf_UC_Libreria_2020.UC_Wpf_EntraHoraPicker2020

Friend Class Window_Wpf_EntraFechaDialog
    ''' <summary>
    ''' Composite format whose six arguments are year, month, day, hour, minute and second, each
    ''' zero-padded. For example, a year of 987 becomes 0987 and a month of 3 becomes 03, with a
    ''' literal " T " between the date and the time.
    ''' </summary>
    Protected Friend Property ZCadenaFormato As String

    'Objetos que son los que contienen los datos del UC
    Private localSemafaroEstoyEscribiendoTextoHora As Boolean


    'axaml.vb es la parte activa en donde estaran todas las programaciones
    Public Sub New()
        ' The format is assigned before InitializeComponent and before the controls are set below,
        ' so it is already in place for any formatting that those assignments trigger.
        ZCadenaFormato = "{0,4:0000}-{1,2:00}-{2,2:00} T {3,2:00}:{4,2:00}:{5,2:00}"

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim ahora As DateTime = DateTime.Now
        ' DisplayDate moves the visible month to today, and SelectedDate highlights the day
        ' itself.
        ControlCalendario.DisplayDate = ahora
        ControlCalendario.SelectedDate = ahora

        ' The picker gets the same instant, so the first text shown joins today's date with the
        ' current time.
        ControlTimePicker2020.ZDateTime = ahora
    End Sub
#Region "Window - Events"
    ''' <summary>
    ''' Geometry is restored here, before the window is shown. This means the saved Left, Top, Width
    ''' and Height take effect on first display.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        InicializacionCamposFormulario()
        LeerDatosVentanaDeIni()
    End Sub

    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        ' Closing is reached from both the accept and cancel commands, so geometry is saved
        ' whatever the dialog result.
        GuardarDatosVentanaEnIni()
    End Sub
#End Region

    'PARTE II => FUNCIONES

#Region "Inicialización y fin"
    Private Sub InicializacionCamposFormulario()
    End Sub


    Private Sub LeerDatosVentanaDeIni()
        Try
            ' The INI file name is the module name without its extension. The section is this
            ' class's name, and GuardarDatosVentanaEnIni builds the same pair so that reads and
            ' writes match.
            Dim nombreFicheroIni As String = IO.Path.GetFileNameWithoutExtension(Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim nombreSeccionIni As String = Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
            '" Section_00_VariablesLocales"
            Using Datos_ini As New Util.Ini.IniFile(nombreFicheroIni)
                '" Section_01_LeerPropiedadesFormularioDeIniFile"
                If Datos_ini.GetDouble(nombreSeccionIni, "Width", 0) > 0 Then
                    ' This runs only when a stored Width is above 0. A missing key reads as 0, so
                    ' on first use the XAML sizing is kept. Under CenterOwner, WPF keeps the
                    ' position and only the size is restored.
                    If WindowStartupLocation <> WindowStartupLocation.CenterOwner Then
                        Me.Left = Datos_ini.GetDouble(nombreSeccionIni, "Left", 0)
                        Me.Top = Datos_ini.GetDouble(nombreSeccionIni, "Top", 0)
                    End If
                    Me.Width = Datos_ini.GetDouble(nombreSeccionIni, "Width", 0)
                    Me.Height = Datos_ini.GetDouble(nombreSeccionIni, "Height", 0)
                End If

                ' The state is stored as an integer and cast back to the WindowState enum. A
                ' missing key gives 0, which is Normal.
                Me.Topmost = Datos_ini.GetBoolean(nombreSeccionIni, "Topmost", False)
                Me.WindowState = CType(Datos_ini.GetInt32(nombreSeccionIni, "WindowState", 0), WindowState)
                ' A dialog saved while minimized would reopen out of sight, so Minimized is turned
                ' into Normal.
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal
            End Using
        Catch ex As Exception

            ' Any failure to read the file only produces this message. The window still opens with
            ' its XAML sizes.
            Dim mensajeError As String
            Using writerMessage = New IO.StringWriter()
                writerMessage.WriteLine("ERROR EN: >{0}>{1}>{2}", Reflection.MethodBase.GetCurrentMethod().Module.Name, Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, Reflection.MethodBase.GetCurrentMethod().Name)
                writerMessage.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                writerMessage.WriteLine("Error no previsto.")
                writerMessage.WriteLine("Ocurrió durante el proceso de LECTURA de datos de 'INI' ")
                writerMessage.WriteLine("En principio, se puede ignorar este error ")
                writerMessage.WriteLine("Mensaje de error del sistema:")
                writerMessage.WriteLine("[{0}]", ex.Message)
                writerMessage.WriteLine("/Eof")
                writerMessage.Flush()
                mensajeError = writerMessage.ToString
            End Using
            ' The result of the message box is not used, because OK is its only button.
            Dim rslt = MessageBox.Show(mensajeError, "Error", MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
        End Try
    End Sub

    Private Sub GuardarDatosVentanaEnIni()
        Try
            Dim nombreFicheroIni As String = IO.Path.GetFileNameWithoutExtension(Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim nombreSeccionIni As String = Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
            '" Section_00_VariablesLocales"
            Using Datos_INI_GUARDAR As New Util.Ini.IniFile(nombreFicheroIni)
                ' Section_01_EscribirPropiedades"
                If Me.WindowState = WindowState.Normal Then
                    Datos_INI_GUARDAR.WriteValue(nombreSeccionIni, "Left", Me.Left)
                    Datos_INI_GUARDAR.WriteValue(nombreSeccionIni, "Top", Me.Top)
                    Datos_INI_GUARDAR.WriteValue(nombreSeccionIni, "Width", Me.Width)
                    Datos_INI_GUARDAR.WriteValue(nombreSeccionIni, "Height", Me.Height)
                Else
                    Datos_INI_GUARDAR.WriteValue(nombreSeccionIni, "Left", Me.RestoreBounds.Left)
                    Datos_INI_GUARDAR.WriteValue(nombreSeccionIni, "Top", Me.RestoreBounds.Top)
                    Datos_INI_GUARDAR.WriteValue(nombreSeccionIni, "Width", Me.RestoreBounds.Width)
                    Datos_INI_GUARDAR.WriteValue(nombreSeccionIni, "Height", Me.RestoreBounds.Height)
                End If
                Datos_INI_GUARDAR.WriteValue(nombreSeccionIni, "Topmost", Me.Topmost)
                ' The state is written as its integer value so that LeerDatosVentanaDeIni can read
                ' it with GetInt32.
                Datos_INI_GUARDAR.WriteValue(nombreSeccionIni, "WindowState", CInt(Me.WindowState).ToString)
                ' The data is flushed explicitly inside the Using block, before the file object is
                ' disposed.
                Datos_INI_GUARDAR.Flush()
            End Using
        Catch ex As Exception

            Dim mensajeError As String
            Using writerMessage = New IO.StringWriter()
                writerMessage.WriteLine("ERROR EN: >{0}>{1}>{2}", Reflection.MethodBase.GetCurrentMethod().Module.Name, Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, Reflection.MethodBase.GetCurrentMethod().Name)
                writerMessage.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                writerMessage.WriteLine("Error no previsto.")
                writerMessage.WriteLine("Ocurrió durante el proceso de ESCRITURA de datos de 'INI' ")
                writerMessage.WriteLine("En principio, se puede ignorar este error ")
                writerMessage.WriteLine("Mensaje de error del sistema:")
                writerMessage.WriteLine("[{0}]", ex.Message)
                writerMessage.WriteLine("/Eof")
                writerMessage.Flush()
                mensajeError = writerMessage.ToString
            End Using
            Dim rslt = MessageBox.Show(mensajeError, "Error", MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
        End Try
    End Sub
#End Region


#Region "Programación de botones"

    Private Sub BotonAceptarCommandBinding_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' In WPF, setting DialogResult is only allowed on a window opened with ShowDialog, and it
        ' closes that window. The caller sees True here.
        Me.DialogResult = True
        Me.Close()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Accept is always enabled, even before the text holds a date.
    ''' </summary>
    Private Sub BotonAceptarCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    Private Sub BotonCancelarCommandBinding_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' The caller sees False from ShowDialog, and ZDateTime keeps whatever text was last built.
        Me.DialogResult = False
        Me.Close()
        e.Handled = True
    End Sub

    Private Sub BotonCancelarCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

#End Region

#Region "Interfaz con la ventana cliente"

    'Interface con la sección de datos, es READ ONLY.
    'Retorna una cadena()
    Public ReadOnly Property Text As String
        Get
            ' The Nothing check lets callers read Text before the XAML controls exist, in which
            ' case the result is an empty string.
            If LocalTextBox Is Nothing Then Return String.Empty Else Return LocalTextBox.Text
        End Get
    End Property


    Public Property ZDateTime() As DateTime
        Get
            Dim tmpDatetime As DateTime
            ' The text is parsed with DateTime.Parse using the current culture. If the text is not
            ' a form that Parse accepts, it throws FormatException.
            tmpDatetime = DateTime.Parse(LocalTextBox.Text)
            Return tmpDatetime
        End Get
        Set(ByVal value As DateTime)
            ' Setting the calendar and the picker may rewrite the text through EscribeTextoHora.
            ' The direct assignment below leaves the text built from value itself.
            ControlCalendario.SelectedDate = DirectCast(value, DateTime)
            ControlTimePicker2020.ZDateTime = value
            LocalTextBox.Text = ZEscribeFechaToString(value)
        End Set
    End Property

    Public Function ZEscribeFechaToString(paramDateTime As DateTime) As String
        ' Comparing to Nothing compares against the default DateTime (year 1, 00:00:00). That
        ' single value yields an empty string instead of formatted text.
        If paramDateTime = Nothing Then
            Return String.Empty
        Else
            Return String.Format(ZCadenaFormato, paramDateTime.Year, paramDateTime.Month, paramDateTime.Day, paramDateTime.Hour, paramDateTime.Minute, paramDateTime.Second)
        End If
    End Function
#End Region

#Region "Programación - parte de Control de Calendario"

    ''' <summary>
    ''' Marking the event handled keeps this selection change from bubbling to parent selectors.
    ''' </summary>
    Private Sub ControlCalendario_SelectedDatesChanged(sender As Object, e As SelectionChangedEventArgs)
        EscribeTextoHora()
        e.Handled = True
    End Sub

#End Region

#Region "Programación - parte de Control de Reloj UC_Wpf_EntraHoraPicker2020"

    ''' <summary>
    ''' A change in the picker's text rebuilds the combined text, just as a calendar change does.
    ''' </summary>
    Private Sub ControlTimePicker2020_ZTextChanged(sender As Object, e As EventArgs)
        EscribeTextoHora()
    End Sub

#End Region

#Region "Programación - parte de TextBox"

    Private Sub EscribeTextoHora()
        ' Writing LocalTextBox.Text can lead back here through change events. The flag makes those
        ' nested calls return at once.
        If localSemafaroEstoyEscribiendoTextoHora = True Then Exit Sub
        ' Without a selected day there is no date part to format, so the text keeps its previous
        ' value.
        If Not ControlCalendario.SelectedDate.HasValue Then Exit Sub

        '"Section_01_Activar_Semaforo"
        localSemafaroEstoyEscribiendoTextoHora = True
        '" Section_02_Escribir_TextBox_del_Formulario"
        Dim textoHoraCurrente As String
        ' Only Year, Month and Day come from the calendar's value. The hour, minute and second
        ' come from the picker, so neither control's other half is used.
        With ControlCalendario.SelectedDate.Value
            Dim dateTimeTempTemporal As DateTime = ControlTimePicker2020.ZDateTime
            textoHoraCurrente = String.Format(ZCadenaFormato, .Year, .Month, .Day, dateTimeTempTemporal.Hour, dateTimeTempTemporal.Minute, dateTimeTempTemporal.Second)
        End With

        ' The combined string replaces the text completely. Any manual edit in the box is
        ' overwritten on the next calendar or picker change.
        LocalTextBox.Text = textoHoraCurrente

        '"Section_03_Desactivar_Semaforo"
        localSemafaroEstoyEscribiendoTextoHora = False
    End Sub

    ''' <summary>
    ''' This resets both controls to the current moment. Their change handlers then rebuild the
    ''' text, so no direct text write is needed here.
    ''' </summary>
    Private Sub ButtonFechaAhora_Click(sender As Object, e As RoutedEventArgs)
        Dim ahora As DateTime = DateTime.Now
        ControlCalendario.DisplayDate = ahora
        ControlCalendario.SelectedDate = ahora
        ControlTimePicker2020.ZDateTime = ahora
    End Sub

#End Region

End Class
