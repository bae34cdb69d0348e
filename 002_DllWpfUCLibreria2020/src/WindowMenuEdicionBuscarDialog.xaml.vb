' A WPF find-and-replace dialog that does no searching itself. Its command handlers raise public
' events that a host handles, and the host reads the search text, replacement text, direction and
' case option through the Z properties. On Initialized it restores position, size, Topmost and
' WindowState from an INI section named after the class, and on Closing it writes them back.
' Cancel only hides the window, so the INI save happens only when the window is really closed.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System
Imports System.Windows
Imports System.Windows.Markup
Imports System.Windows.Input
Imports System.Windows.Controls


Public Class WindowMenuEdicionBuscarDialog

    ''' <summary>
    ''' Initialized is raised before the window is first shown, so restored size and position apply
    ''' before the first layout. InicializacionCamposFormulario runs first, so any value it sets can
    ''' be overridden by stored INI values.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As System.EventArgs) Handles Me.Initialized
        InicializacionCamposFormulario()
        LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Hiding through the Cancel command does not raise Closing, so values are saved only on a real
    ''' Close.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        GuardarDatosVentanaEnIni()
    End Sub


    Private Sub InicializacionCamposFormulario()

    End Sub


    ''' <summary>
    ''' Recupera del fichero INI de la aplicación, en la sección con el nombre de la clase,
    ''' la posición y el tamaño de la ventana
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()

        Try
            ' The INI name comes from the module that contains this method, which is this library
            ' rather than the host executable: a module "Lib.dll" gives "Lib".
            Dim miAplicacion As String = IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            ' The section is the class name, so renaming the class orphans values saved under the
            ' old name.
            Dim miSeccion As String = MethodBase.GetCurrentMethod().DeclaringType.Name

            Using ini As New Util.Ini.IniFile(miAplicacion)
                ' A stored Width of zero, or none at all, counts as "nothing saved", so neither
                ' position nor size is restored and the XAML defaults (480 x 220) stay.
                If ini.GetDouble(miSeccion, NameOf(Me.Width), 0) > 0 Then
                    ' With CenterOwner the owner decides the position, so only size is restored;
                    ' stored Left and Top are ignored.
                    If Me.WindowStartupLocation <> Windows.WindowStartupLocation.CenterOwner Then
                        Me.Left = ini.GetDouble(miSeccion, NameOf(Me.Left), 0)
                        Me.Top = ini.GetDouble(miSeccion, NameOf(Me.Top), 0)
                    End If

                    Me.Width = ini.GetDouble(miSeccion, NameOf(Me.Width), 0)
                    Me.Height = ini.GetDouble(miSeccion, NameOf(Me.Height), 0)
                End If

                ' Topmost and WindowState are restored even when no size was stored, with defaults
                ' False and Normal.
                Me.Topmost = ini.GetBoolean(miSeccion, NameOf(Me.Topmost), False)
                ' WindowState is stored as its integer value (see the save), so a stored "2"
                ' restores Maximized.
                Me.WindowState = CType(ini.GetInt32(miSeccion, NameOf(Me.WindowState), Windows.WindowState.Normal), Windows.WindowState)
            End Using

        Catch ex As Exception
            ' The exception is not rethrown; the user sees module>type>method and the system
            ' message, and any properties already assigned before the failure keep their values.
            Dim strMensaje As String
            Using strWriter As New StringWriter
                strWriter.WriteLine("ERROR EN: >{0}>{1}>{2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                strWriter.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime())
                strWriter.WriteLine("Error no previsto.")
                strWriter.WriteLine("Ocurrió durante el proceso de LECTURA de datos de 'INI' ")
                strWriter.WriteLine("En principio, se puede ignorar este error ")
                strWriter.WriteLine("Mensaje de error del sistema:")
                strWriter.WriteLine("[{0}]", ex.Message)
                strWriter.WriteLine("/Eof")
                strWriter.Flush()
                strMensaje = strWriter.ToString
            End Using
            Dim strTitulo As String = "Error"
            Dim botones As MessageBoxButton = MessageBoxButton.OK
            Dim icono As MessageBoxImage = MessageBoxImage.[Error]
            Dim resultadoPorDefecto As MessageBoxResult = MessageBoxResult.OK
            Dim opciones As MessageBoxOptions = MessageBoxOptions.None

            Dim resultado As MessageBoxResult = MessageBox.Show(messageBoxText:=strMensaje, caption:=strTitulo, button:=botones, icon:=icono, defaultResult:=resultadoPorDefecto, options:=opciones)
        End Try
    End Sub


    ''' <summary>
    ''' Almacena la posición y tamaño de la ventana en el fichero INI de la aplicación,
    ''' en la sección con el nombre de la clase
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()

        Try
            Dim miAplicacion As String = IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim miSeccion As String = MethodBase.GetCurrentMethod().DeclaringType.Name


            Using ini As New Util.Ini.IniFile(miAplicacion)
                ' Outside the Normal state the live bounds describe the maximized or minimized
                ' window, so RestoreBounds is saved instead. A window maximized after being 500 x
                ' 300 stores 500 x 300 plus WindowState 2, and the next start sizes it to 500 x
                ' 300 before maximizing.
                If Me.WindowState = Windows.WindowState.Normal Then
                    ini.WriteValue(miSeccion, NameOf(Me.Left), Me.Left)
                    ini.WriteValue(miSeccion, NameOf(Me.Top), Me.Top)
                    ini.WriteValue(miSeccion, NameOf(Me.Width), Me.Width)
                    ini.WriteValue(miSeccion, NameOf(Me.Height), Me.Height)
                Else
                    ini.WriteValue(miSeccion, NameOf(Me.Left), Me.RestoreBounds.Left)
                    ini.WriteValue(miSeccion, NameOf(Me.Top), Me.RestoreBounds.Top)
                    ini.WriteValue(miSeccion, NameOf(Me.Width), Me.RestoreBounds.Width)
                    ini.WriteValue(miSeccion, NameOf(Me.Height), Me.RestoreBounds.Height)
                End If

                ini.WriteValue(miSeccion, NameOf(Me.Topmost), Me.Topmost)
                ' Written as an integer string so that GetInt32 in LeerDatosVentanaDeIni can read
                ' it back.
                ini.WriteValue(miSeccion, NameOf(Me.WindowState), CInt(Me.WindowState).ToString)

                ' Pending values are flushed explicitly while the IniFile is still open inside the
                ' Using.
                ini.Flush()
            End Using

        Catch ex As Exception
            ' A write failure is reported but swallowed, so it never prevents the window from
            ' closing.
            Dim strMensaje As String
            Using strWriter As New StringWriter
                strWriter.WriteLine("ERROR EN: >{0}>{1}>{2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                strWriter.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime())
                strWriter.WriteLine("Error no previsto.")
                strWriter.WriteLine("Ocurrió durante el proceso de ESCRITURA de datos de 'INI' ")
                strWriter.WriteLine("En principio, se puede ignorar este error ")
                strWriter.WriteLine("Mensaje de error del sistema:")
                strWriter.WriteLine("[{0}]", ex.Message)
                strWriter.WriteLine("/Eof")
                strWriter.Flush()
                strMensaje = strWriter.ToString
            End Using
            Dim strTitulo As String = "Error"
            Dim botones As MessageBoxButton = MessageBoxButton.OK
            Dim icono As MessageBoxImage = MessageBoxImage.[Error]
            Dim resultadoPorDefecto As MessageBoxResult = MessageBoxResult.OK
            Dim opciones As MessageBoxOptions = MessageBoxOptions.None

            Dim resultado As MessageBoxResult = MessageBox.Show(messageBoxText:=strMensaje, caption:=strTitulo, button:=botones, icon:=icono, defaultResult:=resultadoPorDefecto, options:=opciones)
        End Try

    End Sub


    ''' <summary>
    ''' Each event has two raisers: one with the signature of a TextChanged handler that forwards
    ''' its sender and arguments, and one that raises with Me and empty EventArgs.
    ''' TextChangedEventArgs derives from EventArgs, so both fit EventHandler(Of EventArgs).
    ''' </summary>
    Public Event ZButtonBuscarSiguientePulsado As EventHandler(Of EventArgs)

    Protected Sub ZOnButtonBuscarSiguientePulsado(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        RaiseEvent ZButtonBuscarSiguientePulsado(sender, e)
    End Sub


    Protected Sub ZOnButtonBuscarSiguientePulsado()
        RaiseEvent ZButtonBuscarSiguientePulsado(Me, New EventArgs)
    End Sub


    ''' <summary>
    ''' Raised by the Cancel command just before the dialog hides itself.
    ''' </summary>
    Public Event ZButtonCancelarPulsado As EventHandler(Of EventArgs)

    Protected Sub ZOnButtonCancelarPulsado(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        RaiseEvent ZButtonCancelarPulsado(sender, e)
    End Sub


    Protected Sub ZOnButtonCancelarPulsado()
        RaiseEvent ZButtonCancelarPulsado(Me, New EventArgs)
    End Sub


    ''' <summary>
    ''' Raised by the single-replace command; the host performs the replacement.
    ''' </summary>
    Public Event ZButtonReemplazarPulsado As EventHandler(Of EventArgs)

    Protected Sub ZOnButtonReemplazarPulsado(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        RaiseEvent ZButtonReemplazarPulsado(sender, e)
    End Sub


    Protected Sub ZOnButtonReemplazarPulsado()
        RaiseEvent ZButtonReemplazarPulsado(Me, New EventArgs)
    End Sub


    ''' <summary>
    ''' Raised by the replace-all command; the host performs the replacement.
    ''' </summary>
    Public Event ZButtonReemplazarTodoPulsado As EventHandler(Of EventArgs)

    Protected Sub ZOnButtonReemplazarTodoPulsado(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        RaiseEvent ZButtonReemplazarTodoPulsado(sender, e)
    End Sub


    Protected Sub ZOnButtonReemplazarTodoPulsado()
        RaiseEvent ZButtonReemplazarTodoPulsado(Me, New EventArgs)
    End Sub


    Public Enum DireccionDeBusquedaEnum
        Arriba
        Abajo
    End Enum


    Public Property ZDireccionDeBusqueda As DireccionDeBusquedaEnum
        Get
            ' Anything other than an explicit check on RadioButtonArriba, including Nothing,
            ' yields Abajo, so downward is the fallback direction.
            If RadioButtonArriba.IsChecked = True Then
                Return DireccionDeBusquedaEnum.Arriba
            Else
                Return DireccionDeBusquedaEnum.Abajo
            End If
        End Get
        Set(value As DireccionDeBusquedaEnum)
            ' The setter sets both radio buttons explicitly rather than relying on group
            ' exclusivity.
            Select Case value
                Case DireccionDeBusquedaEnum.Arriba
                    RadioButtonArriba.IsChecked = True
                    RadioButtonAbajo.IsChecked = False
                Case DireccionDeBusquedaEnum.Abajo
                    RadioButtonArriba.IsChecked = False
                    RadioButtonAbajo.IsChecked = True
            End Select
        End Set
    End Property


    ''' <summary>
    ''' Whitespace-only text reads as empty, and other text is trimmed, so "  foo " becomes "foo".
    ''' Leading or trailing spaces can never be part of the search. The setter normalizes the same
    ''' way, turning Nothing into empty.
    ''' </summary>
    Public Property ZTextoABuscar As String
        Get
            If String.IsNullOrWhiteSpace(TextBoxBuscar.Text) Then
                Return String.Empty
            Else
                Return TextBoxBuscar.Text.Trim
            End If
        End Get
        Set(value As String)
            If String.IsNullOrWhiteSpace(value) Then
                TextBoxBuscar.Text = String.Empty
            Else
                TextBoxBuscar.Text = value.Trim
            End If
        End Set
    End Property


    ''' <summary>
    ''' Same normalization as ZTextoABuscar. Because the replace commands require non-blank
    ''' replacement text, an empty replacement never reaches the host through them.
    ''' </summary>
    Public Property ZTextoAReemplazar As String
        Get
            If String.IsNullOrWhiteSpace(TextBoxReemplazar.Text) Then
                Return String.Empty
            Else
                Return TextBoxReemplazar.Text.Trim
            End If
        End Get
        Set(value As String)
            If String.IsNullOrWhiteSpace(value) Then
                TextBoxReemplazar.Text = String.Empty
            Else
                TextBoxReemplazar.Text = value.Trim
            End If
        End Set
    End Property


    ''' <summary>
    ''' Nullable because CheckBox.IsChecked is; Nothing means the indeterminate state, and callers
    ''' must decide how to treat it.
    ''' </summary>
    Public Property ZCoincidirMayusculasYMinusculas As Boolean?
        Get
            Return CheckBoxCoincidirMayusculasYMinusculas.IsChecked
        End Get
        Set(value As Boolean?)
            CheckBoxCoincidirMayusculasYMinusculas.IsChecked = value
        End Set
    End Property

#Region "Menú:EDICIÓN--------------------------------------------------------------------------------------"
    ''' <summary>
    ''' Only the event is raised and the dialog stays open for repeated searches; Handled stops the
    ''' command routing further.
    ''' </summary>
    Private Sub MenuEdicionBuscarSiguienteCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ZOnButtonBuscarSiguientePulsado()
        e.Handled = True
    End Sub


    Private Sub MenuEdicionBuscarSiguienteCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' WPF re-queries CanExecute as input changes, so the command is enabled only while the
        ' search box holds non-whitespace text.
        e.CanExecute = (Not String.IsNullOrWhiteSpace(TextBoxBuscar.Text))
        e.Handled = True
    End Sub

    Private Sub MenuEdicionReemplazarCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ZOnButtonReemplazarPulsado()
        e.Handled = True
    End Sub


    Private Sub MenuEdicionReemplazarCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Both boxes must hold non-whitespace text; search "a" with replacement " " leaves the
        ' command disabled.
        If Not String.IsNullOrWhiteSpace(TextBoxReemplazar.Text) Then
            If Not String.IsNullOrWhiteSpace(TextBoxBuscar.Text) Then
                e.CanExecute = True
            Else
                e.CanExecute = False
            End If
        Else
            e.CanExecute = False
        End If
        e.Handled = True
    End Sub

    Private Sub MenuEdicionReemplazarTodoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ZOnButtonReemplazarTodoPulsado()
        e.Handled = True
    End Sub


    Private Sub MenuEdicionReemplazarTodoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Same enabling rule as single replace.
        If Not String.IsNullOrWhiteSpace(TextBoxReemplazar.Text) Then
            If Not String.IsNullOrWhiteSpace(TextBoxBuscar.Text) Then
                e.CanExecute = True
            Else
                e.CanExecute = False
            End If
        Else
            e.CanExecute = False
        End If
        e.Handled = True
    End Sub

    Private Sub MenuEdicionCancelarCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' The event fires while the dialog is still visible, then Hide keeps the instance alive
        ' for reuse.
        ZOnButtonCancelarPulsado()
        Me.Hide()
        e.Handled = True
    End Sub


    Private Sub MenuEdicionCancelarCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Always enabled, and unlike most handlers here it leaves Handled unset.
        e.CanExecute = True
    End Sub

    Private Sub MenuEdicionAyudaCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim strTitulo As String = "Ayuda ventana buscar"
        Dim strMensaje As String
        Using strWriter As New StringWriter
            ' {0,-20} left-aligns the action name in 20 characters and {1,10} right-aligns the
            ' shortcut in 10. Longer shortcuts such as " [Alt + F4] [Esc]" simply overflow the
            ' width.
            strWriter.WriteLine("{0,-20} - {1,10}", "Buscar", " [Ctrl + F]")
            strWriter.WriteLine("{0,-20} - {1,10}", "Buscar Siguiente", " [F3]")
            strWriter.WriteLine("{0,-20} - {1,10}", "Buscar anterior", " [Shift + F3]")

            strWriter.WriteLine("{0,-20} - {1,10}", "Reemplazar(uno)", " [Ctrl + H]")
            strWriter.WriteLine("{0,-20} - {1,10}", "Reemplazar todo", " [Ctrl + Shift + H]")

            strWriter.WriteLine("{0,-20} - {1,10}", "Cancelar", " [Alt + F4] [Esc]")
            strWriter.Flush()
            strMensaje = strWriter.ToString
        End Using
        Dim botones As MessageBoxButton = MessageBoxButton.OK
        Dim icono As MessageBoxImage = MessageBoxImage.Information
        Dim resultadoPorDefecto As MessageBoxResult = MessageBoxResult.OK
        Dim opciones As MessageBoxOptions = MessageBoxOptions.None

        Dim resultado As MessageBoxResult = MessageBox.Show(messageBoxText:=strMensaje, caption:=strTitulo, button:=botones, icon:=icono, defaultResult:=resultadoPorDefecto, options:=opciones)

        ' Focus is returned to the dialog after the modal message box closes.
        Me.Focus()
        e.Handled = True
    End Sub


    Private Sub MenuEdicionAyudaCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub
#End Region

End Class
