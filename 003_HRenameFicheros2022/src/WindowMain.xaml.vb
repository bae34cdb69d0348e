'ROOT\NAMESPACE PARA ESTE FICHERO
''' <summary>
''' Interaction logic for WindowMain.xaml
''' </summary>
Partial Public Class WindowMain

#Region "Constantes del Formulario"
    ''' <summary>
    ''' These are the key names inside the INI section. Changing one stops the matching saved value
    ''' from being found.
    ''' </summary>
    Private Const WIN_LEFT As String = "Left"
    Private Const WIN_TOP As String = "Top"
    Private Const WIN_WIDTH As String = "Width"
    Private Const WIN_HEIGHT As String = "Height"
    Private Const WIN_TOP_MOST As String = "TopMost"
#End Region

#Region "Ventana Inicializacion y Cierre del formulario - facilita ver hasta donde 'ejecuta' el formulario y recuperar info y mucho mas - Para ayudar a la depuracion"

    ''' <summary>
    ''' Evento de inicializacion de la ventana: inicializa los campos y recupera posicion y tamaño del fichero INI
    ''' </summary>
    Private Sub MainWindow_Initialized(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Initialized
        ' Initialized is raised before the window is shown, so the size and position set by the
        ' INI read apply from the first display. Fields are prepared before the INI values are
        ' applied.
        InicializacionCamposFormulario()
        LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Evento de cierre del formulario, guarda posicion y tamaño en el fichero INI
    ''' </summary>
    Private Sub MainWindow_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Every way of closing ends here, including the menu and the panel's cancel button, so
        ' position and size are saved once per close.
        Call GuardarDatosVentanaEnIni()
    End Sub
#End Region

#Region "UC_00.... eventos click botones+ menus + watermark ....."

    Private Sub InicializacionCamposFormulario()
    End Sub

    ''' <summary>
    ''' Dimensionamiento y posicionamiento de la ventana con datos del fichero INI
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()

        Try

            ' The INI file name comes from this module's file name without its extension, so
            ' "Tool.exe" reads "Tool". Renaming the executable makes the window start from the
            ' defaults below.
            Dim NombreArchivoIniSinExtensión As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            ' The section name is the declaring class name, here WindowMain. Reading and saving
            ' must use the same section, so renaming the class leaves saved values behind.
            Dim nombreseccion As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            '''USINGS Carga de los datos en la instancia del objeto objIni
            Using oIni As Dll_Wpf_UC_Libreria_2020.Util.Ini.IniFile = New Dll_Wpf_UC_Libreria_2020.Util.Ini.IniFile(NombreArchivoIniSinExtensión)  'clase cerrada, cerrado de ficheros asegurado
                ' A stored Left of zero or less counts as "no saved position", which is also the
                ' result when the key is missing. In that case Top is not read either, and the
                ' XAML start position is kept.
                If oIni.GetDouble(nombreseccion, WIN_LEFT, 0) > 0 Then
                    ' A window centered over its owner keeps that placement even when a saved
                    ' position exists.
                    If Not Me.WindowStartupLocation = Windows.WindowStartupLocation.CenterOwner Then
                        Me.Left = oIni.GetDouble(nombreseccion, WIN_LEFT, 0)
                        Me.Top = oIni.GetDouble(nombreseccion, WIN_TOP, 0)
                    End If
                End If
                ' The 450 defaults match the Width and Height set in the XAML, so a missing key
                ' changes nothing.
                Me.Width = oIni.GetDouble(nombreseccion, WIN_WIDTH, 450)
                Me.Height = oIni.GetDouble(nombreseccion, WIN_HEIGHT, 450)
                Me.Topmost = oIni.GetBoolean(nombreseccion, WIN_TOP_MOST, False)
            End Using

        Catch ex As Exception
            ' The report is built in memory and becomes the message of the rethrown exception.
            ' Nothing is written to disk here.
            Dim mensajeError As String
            Using loStWr As New IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                loStWr.WriteLine("----")
                ' "{0,-16}" pads the label to 16 characters, aligned left. "F" is the full date
                ' and time pattern of the current culture.
                loStWr.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                ' GetCurrentMethod is evaluated inside this method, so the module, class and
                ' method names refer to this reader.
                loStWr.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                loStWr.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")

                loStWr.WriteLine("----")
                loStWr.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    loStWr.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        loStWr.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        loStWr.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    loStWr.WriteLine("Message: [{0}]", ex.Message)
                End If
                loStWr.WriteLine("/ Eof")

                loStWr.Flush()
                mensajeError = loStWr.ToString
            End Using
            ' The original exception is kept as InnerException. Callers see a general Exception
            ' whose message is the report above, so the original type and stack trace must be read
            ' from the inner one.
            Throw New Exception(mensajeError, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Almacenamiento de posición y tamaño de la ventana en el fichero INI
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        Try

            Dim NombreArchivoIniSinExtensión As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim nombreseccion As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            '''USINGS Carga de los datos en la instancia del objeto objIni
            Using objIni As Dll_Wpf_UC_Libreria_2020.Util.Ini.IniFile = New Dll_Wpf_UC_Libreria_2020.Util.Ini.IniFile(NombreArchivoIniSinExtensión) 'clase cerrada, cerrado de ficheros asegurado

                ' When the window is maximized or minimized, Left, Top, Width and Height describe
                ' that state. RestoreBounds holds the normal-state rectangle, so the next start
                ' opens at the normal size and place.
                If Me.WindowState = Windows.WindowState.Normal Then
                    objIni.WriteValue(nombreseccion, WIN_LEFT, Me.Left)
                    objIni.WriteValue(nombreseccion, WIN_TOP, Me.Top)
                    objIni.WriteValue(nombreseccion, WIN_WIDTH, Me.Width)
                    objIni.WriteValue(nombreseccion, WIN_HEIGHT, Me.Height)
                Else
                    objIni.WriteValue(nombreseccion, WIN_LEFT, Me.RestoreBounds.Left)
                    objIni.WriteValue(nombreseccion, WIN_TOP, Me.RestoreBounds.Top)
                    objIni.WriteValue(nombreseccion, WIN_WIDTH, Me.RestoreBounds.Width)
                    objIni.WriteValue(nombreseccion, WIN_HEIGHT, Me.RestoreBounds.Height)
                End If
                ' Topmost is saved whatever the window state is.
                objIni.WriteValue(nombreseccion, WIN_TOP_MOST, Me.Topmost)

                ' This is called inside the Using block, so it runs before the INI object is
                ' disposed.
                objIni.Flush()                           'Guarda los cambios en el fichero

            End Using

            Exit Sub
        Catch ex As Exception
            Dim mensajeError As String
            Using loStWr As New IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                loStWr.WriteLine("----")
                loStWr.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                ' The names refer to this writer method, which tells a save failure apart from a
                ' read failure.
                loStWr.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                loStWr.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")

                loStWr.WriteLine("----")
                loStWr.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    loStWr.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        loStWr.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        loStWr.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    loStWr.WriteLine("Message: [{0}]", ex.Message)
                End If
                loStWr.WriteLine("/ Eof")

                loStWr.Flush()
                mensajeError = loStWr.ToString
            End Using
            ' As on reading, the original error stays as InnerException. Because this runs from
            ' Closing, the exception leaves the Closing handler.
            Throw New Exception(mensajeError, ex)
        End Try

    End Sub

#Region "Botones y sus Eventos"

#Region "Eventos---Botones y Paneles -Acciones -Lógica de negocio +++++++++++++++++++++++++++++++++++++++++++"

#Region "PANEL PRINCIPAL GENERAL DE LA APLICACION - Eventos Botones Cancel y OK"

    ''' <summary>
    ''' Cierra el formulario y su Panel de Controles (uc_01) 
    ''' </summary>
    Private Sub ControlMainGeneralAplicacion_ZBotonCancelarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlMainGeneralAplicacion.ZBotonCancelarPulsado
        ' Close raises Closing, which saves the window data. Handled stops this routed event from
        ' bubbling further.
        Me.Close()
        e.Handled = True
    End Sub

#End Region

#End Region

#Region "Métodos y eventos para el Menú Principal de la Aplicación"

#Region "Métodos y eventos para el Menú Principal de la Aplicación y sus propios Comunes y otras acciones de la lógica de negocio"

    ''' <summary>
    ''' Metodo para habilitar ciertas opciones de los menus que siempre deben de estar habilitadas
    ''' </summary>
    Private Sub OpcionMenuSiempreSeEjecutaCmd_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        ' Shared by the bindings that must stay enabled. Handled stops the CanExecute query from
        ' routing to outer elements.
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Metodo para los Menus ( Fichero - Nuevo ...)
    ''' </summary>
    Private Sub MenuFicheroNewCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' New only clears the hosted panel. The window's size, position and Topmost are kept.
        Me.ControlMainGeneralAplicacion.ZClear()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Metodo para los Menus ( Fichero - Abrir )
    ''' </summary>
    Private Sub MenuFicheroOpenCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' The file search dialog belongs to the hosted panel. The window only forwards the menu
        ' command.
        Me.ControlMainGeneralAplicacion.ZOpenBusquedaFicherosDialog()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Metodo para los Menus ( Fichero - Save )
    ''' </summary>
    Private Sub MenuFicheroSaveCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Cierre del formulario
    ''' </summary>
    Private Sub MenuFicheroClose_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' Same path as the cancel button: Closing saves the INI before the window goes.
        Me.Close()
        e.Handled = True
    End Sub

    ''' <summary>
    '''  Poner la ventana como 'Siempre Visible' o no - solo tiene sentido si el tamaño de la ventana es pequeño
    ''' </summary>
    Private Sub MenuVentanaSiempreVisibleCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' The menu item is checkable, so WPF toggles IsChecked before running the command. The
        ' value read here is therefore the new state.
        Me.Topmost = Me.MenuVentanaSiempreVisible.IsChecked
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Menú Principal Herramientas desde la Libreria Comun
    ''' </summary>
    Private Sub MenuHerramientasCalculadoraCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' These tool actions are shared calls in the common library and need no instance or window
        ' reference.
        Dll_Wpf_UC_Libreria_2020.Util.Menus.WpfMenuMisHerramientas.AccionMenuHerramientasCalculadora()
        e.Handled = True
    End Sub
    Private Sub MenuHerramientasNotepadCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Dll_Wpf_UC_Libreria_2020.Util.Menus.WpfMenuMisHerramientas.AccionMenuHerramientasBlokDeNotas()
        e.Handled = True
    End Sub
    Private Sub MenuHerramientasNavegadorCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Dll_Wpf_UC_Libreria_2020.Util.Menus.WpfMenuMisHerramientas.AccionMenuHerramientasNavegador()
        e.Handled = True
    End Sub
    Private Sub MenuHerramientasOpcionesCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Dll_Wpf_UC_Libreria_2020.Util.Menus.WpfMenuMisHerramientas.AccionMenuHerramientasOpciones()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Menú Principal Música en YouTube
    ''' </summary>
    Private Sub MenuMusicaKamakawiwo_Click(sender As Object, e As RoutedEventArgs)
        ' Any error while starting the browser is dropped without a message.
        Try
            'Lanza explorador por defecto del sistema con la pagina
            System.Diagnostics.Process.Start("https://www.youtube.com/watch?v=V1bFr2SWP1I", Nothing)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub MenuMusicaEricClapton_Click(sender As Object, e As RoutedEventArgs)
        Try
            'Lanza explorador por defecto del sistema con la pagina
            System.Diagnostics.Process.Start("https://www.youtube.com/watch?v=zWI4-uLCosU", Nothing)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub MenuMusicaCatStevensFatherAndSon_Click(sender As Object, e As RoutedEventArgs)
        Try
            'Lanza explorador por defecto del sistema con la pagina
            System.Diagnostics.Process.Start("https://www.youtube.com/watch?v=4vHyzGslkWM", Nothing)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' This one goes through the library launcher instead of Process.Start, and any error it raises
    ''' is dropped too.
    ''' </summary>
    Private Sub MenuMusicaAdele_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' ************* PARA SOLUCIONAR EL PROBLEMAS DE LANZAMIENTO DE 'PROCESOS' *********************
            ' Ayuda -- https://www.youtube.com/watch?v=UOnPnxZ4e-I
            Dll_Wpf_UC_Libreria_2020.Util.Lanzar.WpfLanzarLink.TryDobleClick("https://www.youtube.com/watch?v=fh3gQsNXMQU")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Menué Principal Ayuda, nos lleva a la ayuda general de esta Aplicación
    ''' </summary> 
    Private Sub MenuAyudaContenidosCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' A new help object is built with this window for each click and disposed when the call
        ' returns, so no instance stays alive between menu uses.
        Using oAyuda As WpfMenuAyuda = New WpfMenuAyuda(Me)
            oAyuda.AccionMenuAyudaContenidos()
        End Using
    End Sub
    'Menú Principal Ayuda, nos lleva a la informacion disponible de .Net en la Wikipedia y sus posibles y/o probables errores
    Private Sub MenuAyudaWikipediaPaginaInicioCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using oAyuda As WpfMenuAyuda = New WpfMenuAyuda(Me)
            oAyuda.AccionMenuAyudaWikypedia()
        End Using
    End Sub
    ''' <summary>
    '''  Menú Principal Ayuda, informacion relativa a las licencias aplicadas a esta Aplicación
    ''' </summary>
    Private Sub MenuAyudaLicenciaCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using oAyuda As WpfMenuAyuda = New WpfMenuAyuda(Me)
            oAyuda.AccionMenuAyudaLicencia()
        End Using
    End Sub
    ''' <summary>
    ''' Menú Principal Ayuda, informacion relativa soporte Técnico
    ''' </summary>
    Private Sub MenuAyudaSoporteTecnicoCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using oAyuda As WpfMenuAyuda = New WpfMenuAyuda(Me)
            oAyuda.AccionMenuAyudaSoporteTecnico()
        End Using
    End Sub
    ''' <summary>
    ''' Menú Principal Ayuda, informacion relativa a las propiedades de sistema donde se esta ejecutando esta Aplicación
    ''' </summary>
    Private Sub MenuAyudaInformacionSistemaWinInstaladoCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using oAyuda As WpfMenuAyuda = New WpfMenuAyuda(Me)
            oAyuda.WpfLanzarAyudaHerramientaInformacionDelSistema()
        End Using
    End Sub
    ''' <summary>
    ''' Menú Principal Ayuda, Informacion Asociada DirectX
    ''' </summary>
    Private Sub MenuAyudaInformacionSistemaDxDiagCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using oAyuda As WpfMenuAyuda = New WpfMenuAyuda(Me)
            oAyuda.WpfLanzarAyudaHerramientaDiagnosticoDirectX()
        End Using
    End Sub
    ''' <summary>
    ''' Menú Principal Ayuda, informacion de Monitor de Recursos de Todo el PC!!
    ''' </summary>
    Private Sub MenuAyudaMonitorDeRecursosCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using oAyuda As WpfMenuAyuda = New WpfMenuAyuda(Me)
            oAyuda.WpfLanzarAyudaHerramientaMonitorDeRecursos()
        End Using
    End Sub
    ''' <summary>
    ''' Menú Principal Ayuda, informacion del Monitor de Rendimiento de todo el PC y que esta aplicacion genera
    ''' </summary>
    Private Sub MenuAyudaMonitorDeRendimientoCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using oAyuda As WpfMenuAyuda = New WpfMenuAyuda(Me)
            oAyuda.WpfLanzarAyudaHerramientaMonitorDeRendimiento()
        End Using
    End Sub
    ''' <summary>
    '''Menú Principal Ayuda, informacion de herramientas del Sistema con estilo Panel de Control de Windows
    ''' </summary> 
    Private Sub MenuAyudaPanelDeControlCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using oAyuda As WpfMenuAyuda = New WpfMenuAyuda(Me)
            oAyuda.WpfLanzarAyudaHerramientaPanelDeControl()
        End Using
    End Sub
    ''' <summary>
    ''' Menú Principal Ayuda, informacion del Simbolo del Sistema de Windows
    ''' </summary>
    Private Sub MenuAyudaSimboloDelSistemaCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using oAyuda As WpfMenuAyuda = New WpfMenuAyuda(Me)
            oAyuda.WpfLanzarAyudaHerramientaSimboloDelSistema()
        End Using
    End Sub
    ''' <summary>
    ''' Menú Principal Ayuda, Opcion para obtenermas informacion detallada acerca de la version de Windows instalada
    ''' </summary>
    Private Sub MenuAyudaVersionWindowsCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using oAyuda As WpfMenuAyuda = New WpfMenuAyuda(Me)
            oAyuda.WpfLanzarAyudaHerramientaVersionWindows()
        End Using
    End Sub
    ''' <summary>
    ''' Menú Principal Ayuda, informacion relativa para informar errores ...
    ''' </summary>
    Private Sub MenuAyudaInformarErrorCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using oAyuda As WpfMenuAyuda = New WpfMenuAyuda(Me)
            oAyuda.AccionMenuAyudaInformarError()
        End Using
    End Sub
    ''' <summary>
    ''' Menú Principal Ayuda, Proporcionar alguna sugerencia relativa a esta aplicación
    ''' </summary>
    Private Sub MenuAyudaProporcionarSugerenciaCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using oAyuda As WpfMenuAyuda = New WpfMenuAyuda(Me)
            oAyuda.AccionMenuAyudaInformarError()
        End Using
    End Sub
    ''' <summary>
    ''' Menú Principal Ayuda, Acerca de...
    ''' </summary>
    Private Sub MenuAyudaAcercaDeCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using oAyuda As WpfMenuAyuda = New WpfMenuAyuda(Me)
            oAyuda.AccionMenuAyudaAcercaDe()
        End Using
    End Sub


#End Region

#End Region



#End Region

#End Region

End Class
