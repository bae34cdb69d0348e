' Shows a multi-line text in a dialog and keeps the dialog's position, size, topmost flag and
' window state between runs in an INI file. The INI values are read on the Initialized event and
' written back on the Closing event. Both steps use the same file, named after the module, and the
' same section, named after the declaring type, so what one saves the other finds. INI failures
' are rethrown as a new exception carrying a formatted text report. ZText passes straight through
' to the text control. Accept is enabled only for non-blank text and closes with a true result,
' Close with a false one.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Controls
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input

Partial Public Class WindowsVisorDeUnTextoDialog
    'seccion datos Ini
    Private Const WIN_LEFT As String = "Left"
    ''' <summary>
    ''' Key names inside the INI section, shared with the Left key above by the read and write
    ''' routines; renaming one orphans any value already saved under the old name.
    ''' </summary>
    Private Const WIN_TOP As String = "Top"
    Private Const WIN_WIDTH As String = "Width"
    Private Const WIN_HEIGHT As String = "Height"
    Private Const WIN_TOP_MOST As String = "TopMost"
    Private Const WIN_WINDOW_STATE As String = "WindowState"

    Public Sub New()
        InitializeComponent()
    End Sub
#Region "Area Inicialización y cierre ventana"
    ''' <summary>
    ''' Se ejecuta en el proceso de inicialización de la ventana
    ''' </summary>
    ''' <param name="sender">objeto</param>
    ''' <param name="e">evento</param>
    Private Sub MainWindow_Initialized(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Initialized
        'retardo en la inicialización de datos de interface 
        InicializacionCamposFormulario()
        ' Runs during initialization, so the restored size and position are set before the window
        ' is first shown.
        LeerDatosVentanaDeIni()
    End Sub
    ''' <summary>
    ''' Se ejecuta en el proceso de cierre de la ventana
    ''' </summary>
    ''' <param name="sender">objeto</param>
    ''' <param name="e">evento</param>
    Private Sub MainWindow_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        ' Any exception from saving is rethrown and leaves this Closing handler.
        GuardarDatosVentanaEnIni()
    End Sub
    Private Sub InicializacionCamposFormulario()
    End Sub

    ''' <summary>
    ''' Lee los datos de la ventana del archivo de configuración Ini
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()
        Try
            ' A module named, for example, "Libreria.dll" gives the INI name "Libreria"; the
            ' section is the declaring type's name.
            Dim nombreArchivoIni As String = Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim nombreSeccionIni As String = MethodBase.GetCurrentMethod().DeclaringType.Name
            Using inif As New Util.Ini.IniFile(nombreArchivoIni)
                ' Left and Top are restored only when the stored Left is above zero. A missing
                ' key, or a window saved at left 0 or further left, keeps the default placement.
                ' The stored position is also skipped when startup is CenterOwner, so centering on
                ' the owner wins.
                If (inif.GetDouble(nombreSeccionIni, WIN_LEFT, 0) > 0) Then
                    If Not (Me.WindowStartupLocation = WindowStartupLocation.CenterOwner) Then
                        Me.Left = inif.GetDouble(nombreSeccionIni, WIN_LEFT, 0)
                        Me.Top = inif.GetDouble(nombreSeccionIni, WIN_TOP, 0)
                    End If
                End If
                ' 450 is used when the key is absent, which happens on a first run.
                Me.Width = inif.GetDouble(nombreSeccionIni, WIN_WIDTH, 450)
                Me.Height = inif.GetDouble(nombreSeccionIni, WIN_HEIGHT, 450)
                Me.Topmost = inif.GetBoolean(nombreSeccionIni, WIN_TOP_MOST, False)

                ' The state is stored as its integer value. A stored 1, which is Minimized, is
                ' turned back to Normal so the dialog never opens minimized.
                Me.WindowState = CType(inif.GetInt32(nombreSeccionIni, WIN_WINDOW_STATE, 0), WindowState)
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal

            End Using
        Catch ex As Exception
            ' Builds a report with the local time, module > type > method, and the original type
            ' and message, then throws a new Exception with the original as its inner exception.
            Dim generatedExceptionMessage As String
            Using strWriter As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                strWriter.WriteLine("----")
                strWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                strWriter.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                strWriter.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                strWriter.WriteLine("----")
                strWriter.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    strWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        strWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        strWriter.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    strWriter.WriteLine("Message: [{0}]", ex.Message)
                End If

                strWriter.WriteLine("/ Eof")
                strWriter.Flush()
                generatedExceptionMessage = strWriter.ToString
            End Using
            Throw New Exception(generatedExceptionMessage, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Graba los datos de la ventana en el archivo de configuración Ini
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        Try
            Dim nombreArchivoIni As String = Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim nombreSeccionIni As String = MethodBase.GetCurrentMethod().DeclaringType.Name
            Using inif As New Util.Ini.IniFile(nombreArchivoIni)
                ' When maximized or minimized, RestoreBounds is saved instead, so the normal-size
                ' rectangle is kept rather than the maximized one.
                If (WindowState = WindowState.Normal) Then
                    inif.WriteValue(nombreSeccionIni, WIN_LEFT, Left)
                    inif.WriteValue(nombreSeccionIni, WIN_TOP, Top)
                    inif.WriteValue(nombreSeccionIni, WIN_WIDTH, Width)
                    inif.WriteValue(nombreSeccionIni, WIN_HEIGHT, Height)
                Else
                    inif.WriteValue(nombreSeccionIni, WIN_LEFT, RestoreBounds.Left)
                    inif.WriteValue(nombreSeccionIni, WIN_TOP, RestoreBounds.Top)
                    inif.WriteValue(nombreSeccionIni, WIN_WIDTH, RestoreBounds.Width)
                    inif.WriteValue(nombreSeccionIni, WIN_HEIGHT, RestoreBounds.Height)
                End If
                inif.WriteValue(nombreSeccionIni, WIN_TOP_MOST, Topmost)

                ' Written as an integer to match the GetInt32 read on startup.
                inif.WriteValue(nombreSeccionIni, WIN_WINDOW_STATE, CInt(WindowState))

                ' Flushed before disposal so the values reach the file.
                inif.Flush()
            End Using
        Catch ex As Exception
            Dim generatedExceptionMessage As String
            Using strWriter As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                strWriter.WriteLine("----")
                strWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                strWriter.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                strWriter.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                strWriter.WriteLine("----")
                strWriter.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    strWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        strWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        strWriter.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    strWriter.WriteLine("Message: [{0}]", ex.Message)
                End If
                strWriter.WriteLine("/ Eof")
                strWriter.Flush()
                generatedExceptionMessage = strWriter.ToString
            End Using
            Throw New Exception(generatedExceptionMessage, ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Holds no value of its own; it reads and writes the multi-line control's ZText.
    ''' </summary>
    Public Property ZText As String
        Get
            Return ControlTxtBoxMultiLinea.ZText
        End Get
        Set
            ControlTxtBoxMultiLinea.ZText = Value
        End Set
    End Property

    Private Sub BotonAceptarCmd_Executed(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        ' On a window shown with ShowDialog, setting DialogResult closes it, which raises Closing
        ' and saves the INI data.
        Me.DialogResult = True
        e.Handled = True
    End Sub

    Private Sub BotonAceptarCmd_CanExecute(ByVal sender As Object, ByVal e As CanExecuteRoutedEventArgs)
        ' Empty or whitespace-only text, such as "  ", disables Accept.
        e.CanExecute = Not String.IsNullOrWhiteSpace(ControlTxtBoxMultiLinea.ZText)
    End Sub

    Private Sub BotonCloseCmd_Executed(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        ' A false result also closes a dialog shown with ShowDialog, so the INI data is saved on
        ' this path too.
        Me.DialogResult = False
        e.Handled = True
    End Sub
End Class
