' A WPF dialog for entering a parent folder path and a new child folder name that closes with
' DialogResult True on accept and False on cancel. When initialized, it restores its position,
' size, topmost flag and window state from an INI file. The file is named after the running module
' without extension, and the section is named after this class. When closing, it writes the same
' keys back to the same place. Any INI failure is rethrown inside an exception whose message adds
' a Spanish context header.
Imports System.IO
Imports System.Reflection
Imports System.Windows

Public Class WindowAddNewFolderDialog
    ''' <summary>
    ''' These key names are shared by LeerDatosVentanaDeIni and GuardarDatosVentanaEnIni, so
    ''' renaming one breaks restoring values that were already saved.
    ''' </summary>
    Private Const CLAVE_LEFT As String = "Left"
    Private Const CLAVE_TOP As String = "Top"
    Private Const CLAVE_WIDTH As String = "Width"
    Private Const CLAVE_HEIGHT As String = "Height"
    Private Const CLAVE_TOP_MOST As String = "TopMost"
    Private Const CLAVE_WINDOW_STATE As String = "WindowState"

#Region "Me.Events"

    ''' <summary>
    ''' Field setup runs before the INI values are applied, so saved settings override XAML
    ''' defaults.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        Call InicializacionCamposFormulario()
        Call LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Both accept and cancel end in Close, so settings are saved however the dialog is dismissed.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Call GuardarDatosVentanaEnIni()
    End Sub


#End Region

#Region "Me.Methods()"

    Private Sub InicializacionCamposFormulario()

    End Sub

    Private Sub LeerDatosVentanaDeIni()
        Try
            ' For a module named "Lib.dll" this gives "Lib". The section below is this class's
            ' name because DeclaringType is taken from the current method.
            Dim zIniFilename = Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim zIniSection = MethodBase.GetCurrentMethod().DeclaringType.Name
            Using ini As New Util.Ini.IniFile(zIniFilename)
                ' Position and size are restored only when the saved Width is positive, so a first
                ' run keeps its XAML size.
                If ini.GetDouble(zIniSection, CLAVE_WIDTH, 0) > 0 Then
                    ' With CenterOwner the saved Left and Top are skipped so WPF still centers the
                    ' dialog on its owner. Only the size is restored.
                    If Not WindowStartupLocation = Windows.WindowStartupLocation.CenterOwner Then
                        Me.Left = ini.GetDouble(zIniSection, CLAVE_LEFT, 0)
                        Me.Top = ini.GetDouble(zIniSection, CLAVE_TOP, 0)
                    End If
                    Me.Width = ini.GetDouble(zIniSection, CLAVE_WIDTH, 0)
                    Me.Height = ini.GetDouble(zIniSection, CLAVE_HEIGHT, 0)
                End If

                ' Topmost and WindowState are read even on a first run, falling back to False and
                ' Normal.
                Me.Topmost = ini.GetBoolean(zIniSection, CLAVE_TOP_MOST, False)
                ' The state is stored as its integer value by GuardarDatosVentanaEnIni, and a
                ' missing key or a saved Minimized gives Normal.
                Dim estadoGuardado = CType(ini.GetInt32(zIniSection, CLAVE_WINDOW_STATE, WindowState.Normal), WindowState)
                Me.WindowState = If(estadoGuardado = WindowState.Minimized, WindowState.Normal, estadoGuardado)

            End Using
        Catch ex As Exception
            ' The original exception stays available as InnerException of the rethrown one.
            Using swError As New StringWriter()
                swError.WriteLine("---")
                swError.WriteLine("Ocurrió durante el proceso de Lectura de datos de 'INI' ")
                swError.WriteLine(ex.Message)
                swError.WriteLine(" /Eof")
                swError.Flush()
                Throw New Exception(swError.ToString(), ex)
            End Using

        End Try

    End Sub

    Private Sub GuardarDatosVentanaEnIni()
        Try
            Dim zIniFilename = Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim zIniSection = MethodBase.GetCurrentMethod().DeclaringType.Name
            Using ini As New Util.Ini.IniFile(zIniFilename)
                ' When Maximized, Left, Top, Width and Height describe the maximized window.
                ' RestoreBounds instead keeps the normal-state bounds so a later restore does not
                ' reopen at full-screen size.
                If Me.WindowState = WindowState.Normal Then
                    ini.WriteValue(zIniSection, CLAVE_LEFT, Me.Left)
                    ini.WriteValue(zIniSection, CLAVE_TOP, Me.Top)
                    ini.WriteValue(zIniSection, CLAVE_WIDTH, Me.Width)
                    ini.WriteValue(zIniSection, CLAVE_HEIGHT, Me.Height)
                Else
                    ini.WriteValue(zIniSection, CLAVE_LEFT, Me.RestoreBounds.Left)
                    ini.WriteValue(zIniSection, CLAVE_TOP, Me.RestoreBounds.Top)
                    ini.WriteValue(zIniSection, CLAVE_WIDTH, Me.RestoreBounds.Width)
                    ini.WriteValue(zIniSection, CLAVE_HEIGHT, Me.RestoreBounds.Height)
                End If
                ini.WriteValue(zIniSection, CLAVE_TOP_MOST, Me.Topmost)
                ' Saved as an integer string, for example Maximized as "2", which
                ' LeerDatosVentanaDeIni casts back with CType.
                ini.WriteValue(zIniSection, CLAVE_WINDOW_STATE, CInt(Me.WindowState).ToString)
                ' Flush is called explicitly before the Using block disposes the ini object.
                ini.Flush()
            End Using
        Catch ex As Exception
            Using swError As New StringWriter()
                swError.WriteLine("---")
                swError.WriteLine("Ocurrió durante el proceso de escritura de datos de 'INI' ")
                swError.WriteLine(ex.Message)
                swError.WriteLine(" /Eof")
                swError.Flush()
                Throw New Exception(swError.ToString(), ex)
            End Using
        End Try
    End Sub

#End Region

#Region "PRIVATE: Methods de Comando (ENLACE.COMANDO): 'COMANDO_COMUNES' de .XAML {botones comunes: .MODAL} "

    ''' <summary>
    ''' Marking the event handled stops the command from routing further up the element tree.
    ''' </summary>
    Private Sub BotonAceptarCommandBinding_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Call AccionBotonAceptar()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Always True, so the bound accept control is never disabled. The cancel binding below behaves
    ''' the same way.
    ''' </summary>
    Private Sub BotonAceptarCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    Private Sub BotonCancelarCommandBinding_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Call AccionBotonCancelar()
        e.Handled = True
    End Sub

    Private Sub BotonCancelarCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    Private Sub MenuAyudaContenidosCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Call AccionMenuAudaContendios()
        e.Handled = True
    End Sub

    Private Sub AccionBotonAceptar()
        ' Setting DialogResult requires the window to have been opened with ShowDialog. Otherwise
        ' WPF throws InvalidOperationException.
        DialogResult = True
        Me.Close()

    End Sub

    Private Sub AccionBotonCancelar()
        DialogResult = False
        Me.Close()
    End Sub


    ''' <summary>
    ''' Only shows the informational box. The returned message text is ignored here.
    ''' </summary>
    Private Sub AccionMenuAudaContendios()
        Call MostrarMensajeError()
    End Sub

#End Region

#Region "PRIVATE: Methods(), 'MessageBox.Show( )' "

    Private Function MostrarMensajeError() As String
        Dim miButtons As MessageBoxButton
        Dim miImage As MessageBoxImage
        Dim miResult As MessageBoxResult
        Dim miOptions As MessageBoxOptions
        Dim miCaption = "Ayuda - Contenidos"
        Dim miMessage As String
        Using swError As New StringWriter()
            swError.WriteLine("DESCRIPCION  : ")
            swError.WriteLine("De momento, no existe una ayuda especifica")
            swError.WriteLine("para esta ventana de dialogo.")
            swError.WriteLine("/Eof")
            swError.Flush()
            miMessage = swError.ToString
        End Using
        miButtons = MessageBoxButton.OK
        miImage = MessageBoxImage.Information
        miResult = MessageBoxResult.OK
        miOptions = MessageBoxOptions.None
        ' miResult is passed as the default result and then replaced by the user's choice, which
        ' with OK alone is always OK.
        miResult = MessageBox.Show(miMessage, miCaption, miButtons, miImage, miResult, miOptions)
        ' Returns the text through assignment to the function name.
        MostrarMensajeError = miMessage
    End Function
#End Region

#Region "PUBLIC: Propierties"

    ''' <summary>
    ''' The getter gives String.Empty when the text box is absent or blank, and otherwise returns
    ''' the text untrimmed. The setter ignores Nothing, leaving the current text unchanged.
    ''' </summary>
    Public Property ZCarpetaPadre() As String
        Get
            If Me.ControlTextBoxPadre Is Nothing Then Return String.Empty
            If String.IsNullOrWhiteSpace(Me.ControlTextBoxPadre.Text) Then Return String.Empty
            Return Me.ControlTextBoxPadre.Text
        End Get
        Set(Value As String)
            If Value Is Nothing Then Return
            Me.ControlTextBoxPadre.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only, so callers read it after ShowDialog returns True. Blank input comes back as
    ''' String.Empty, not Nothing.
    ''' </summary>
    Public ReadOnly Property ZNuevaCarpetaHija() As String
        Get
            If Me.ControlTextBoxHijo Is Nothing Then Return String.Empty
            If String.IsNullOrWhiteSpace(Me.ControlTextBoxHijo.Text) Then Return String.Empty
            Return Me.ControlTextBoxHijo.Text
        End Get
    End Property

#End Region

End Class
