Option Strict On
Option Explicit On
Option Infer Off

Imports System.IO
Imports System.Windows
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini

''' <summary>
''' Help window that keeps its Left, Top, Width, Height, Topmost and WindowState in an INI file
''' between sessions, restoring them on start and saving them on close.
''' </summary>
Public Class WindowAyudaUc_Wpf_ListBox2020

    ''' <summary>
    ''' Initialized runs before the window is first shown, so the stored position and size apply
    ''' before it appears.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        Call InicializacionCamposFormulario()

        Call LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' State is saved only when the window closes normally; if the process ends without closing it,
    ''' the last values are not written.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Call GuardarDatosVentanaEnIni()
    End Sub

    Private Sub InicializacionCamposFormulario()

    End Sub


    Private Sub LeerDatosVentanaDeIni()
        Try
            ' The INI file name is the module name without its extension, and the section is the
            ' class name. Renaming either one starts from an empty file or section, so the stored
            ' values are lost.
            Dim NombreArchivoSinExtension As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim NombreClase As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            '###########################################################################
            '######### LO HE CREADO PARA COMPROBAR QUE ES ESTABLE ######################
            '#### LO HE CREADO PARA COMPROBAR QUE ES ESTABLE ##########################
            '########################################################################
            Using ImagenArchivoIniContext As New Util.Ini.IniFile(NombreArchivoSinExtension)

                '###########################################################################
                '######### LO HE CREADO PARA COMPROBAR QUE ES ESTABLE ######################
                '#### LO HE CREADO PARA COMPROBAR QUE ES ESTABLE ##########################
                '########################################################################

                If ImagenArchivoIniContext.GetDouble(NombreClase, "Width", 0) > 0 Then
                    '####################################################################
                    '####### No ejecutar cuando la ventana ha aparecido centrado_a_la_pantalla
                    '###################################################################
                    '### Porque provoca que cuando aparece centrada la venta, es decir
                    '### con la siguiente Propiedad
                    '#### WindowStartupLocation="CenterScreen"
                    '### El valor del 'Left  y el Top  es 0 el cual provoca que el STARTUP_POSITION LOCATION no funcione como info.superfluo
                    '### Por lo tanto con esta comprobación NO ejecutar evitamos que el "STARTUP_POSITION LOCATION"
                    '#### se COMPORTE COMO ALGO SUPERFLUO
                    '#########################################################################


                    If Me.WindowStartupLocation <> Windows.WindowStartupLocation.CenterOwner Then

                        '15/04/2016
                        'Si el calor del 'Left' y el 'Top' son 0 ejecutar este bloque provocaría:
                        'que la posición de la ventana principal en la pantalla estaría ENCIMA_A_LA_IZQUIERDA
                        'por eso, porque los dos valores son 0, saldría en la pantalla encima a la izquierda.

                        '11/10/2019
                        'Cuando la ventana principal es maximizada, es decir cubre toda la pantalla
                        'El valor de 'Left' y 'Top' valdrían tambien '0' por lo tanto
                        'al volver a arrancar el programa no saldría la ventana principal
                        'en tamaño original.
                        'Por lo tanto sólo ejecuto el siguiente bloque de código cuando los valores
                        'de 'Left' y 'Top' son mayores que '0'


                        Me.Left = ImagenArchivoIniContext.GetDouble(NombreClase, "Left", 0)
                        Me.Top = ImagenArchivoIniContext.GetDouble(NombreClase, "Top", 0)

                    End If

                    ' Width and Height are restored only when the stored Width is above 0. When
                    ' there is no stored value, the default 0 fails that test and the 800x600 from
                    ' the XAML is kept.
                    Me.Width = ImagenArchivoIniContext.GetDouble(NombreClase, "Width", 0)
                    Me.Height = ImagenArchivoIniContext.GetDouble(NombreClase, "Height", 0)
                End If

                ' With no stored key the window is not topmost.
                Me.Topmost = ImagenArchivoIniContext.GetBoolean(NombreClase, "Topmost", False)

                ' The stored number is cast to WindowState, and the default 0 is Normal.
                Me.WindowState = CType(ImagenArchivoIniContext.GetInt32(NombreClase, "WindowState", 0), System.Windows.WindowState)
                If Me.WindowState = System.Windows.WindowState.Minimized Then Me.WindowState = System.Windows.WindowState.Normal

            End Using


        Catch ex As Exception

            ' A read failure is only reported in a message box and not rethrown. The window still
            ' opens, keeping whatever values were applied before the error.
            Dim Msg As String = ""
            Using Writer As New IO.StringWriter
                Writer.WriteLine("ERROR EN: >{0}>{1}>{2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                Writer.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                Writer.WriteLine("Error no previsto.")
                Writer.WriteLine("Ocurrió durante el proceso de LECTURA de datos de 'INI' ")
                Writer.WriteLine("En principio, se puede ignorar este error ")
                Writer.WriteLine("Mensaje de error del sistema:")
                Writer.WriteLine("[{0}]", ex.Message)
                Writer.WriteLine("/Eof")

                Writer.Flush()
                Msg = Writer.ToString
            End Using
            Dim Result As MessageBoxResult = MessageBox.Show(Msg, "Error", MessageBoxButton.OK,
                                                                   MessageBoxImage.Error,
                                                                   MessageBoxResult.OK,
                                                                   MessageBoxOptions.None)

        End Try

    End Sub


    ''' <summary>
    ''' Saves the window's geometry and state under the same file and section that
    ''' LeerDatosVentanaDeIni reads.
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()

        Try
            'You could just use It in the constructor To load the initial state of your window.Then you can use the following to save state during the Unloaded, Closing, Or StateChanged events :

            '###########################################################################
            '######### LO HE CREADO PARA COMPROBAR QUE ES ESTABLE ######################
            '#### LO HE CREADO PARA COMPROBAR QUE ES ESTABLE ##########################
            '########################################################################

            Dim NombreArchivoSinExtension As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim NombreClase As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            '###########################################################################
            '######### LO HE CREADO PARA COMPROBAR QUE ES ESTABLE ######################
            '#### LO HE CREADO PARA COMPROBAR QUE ES ESTABLE ##########################
            '########################################################################
            Using ImageINIContext As New Util.Ini.IniFile(NombreArchivoSinExtension)

                '###########################################################################
                '######### LO HE CREADO PARA COMPROBAR QUE ES ESTABLE ######################
                '#### LO HE CREADO PARA COMPROBAR QUE ES ESTABLE ##########################
                '########################################################################

                If Me.WindowState = Windows.WindowState.Normal Then
                    ' In Normal state the live bounds are the real ones. Otherwise RestoreBounds
                    ' is used, so maximized or minimized geometry is never stored.
                    ImageINIContext.WriteValue(NombreClase, "Left", Me.Left)
                    ImageINIContext.WriteValue(NombreClase, "Top", Me.Top)
                    ImageINIContext.WriteValue(NombreClase, "Width", Me.Width)
                    ImageINIContext.WriteValue(NombreClase, "Height", Me.Height)
                Else
                    'This prevents saving the size of the minimized window(You can still easily change this code to store the Normal Or Maximized sizes
                    '(when the window state Is changed))
                    ImageINIContext.WriteValue(NombreClase, "Left", Me.RestoreBounds.Left)
                    ImageINIContext.WriteValue(NombreClase, "Top", Me.RestoreBounds.Top)
                    ImageINIContext.WriteValue(NombreClase, "Width", Me.RestoreBounds.Width)
                    ImageINIContext.WriteValue(NombreClase, "Height", Me.RestoreBounds.Height)
                End If

                ImageINIContext.WriteValue(NombreClase, "Topmost", Me.Topmost)

                ImageINIContext.WriteValue(NombreClase, "WindowState", CInt(Me.WindowState).ToString)


                ImageINIContext.Flush()
            End Using


        Catch ex As Exception

            Dim Msg As String = ""
            Using Writer As New IO.StringWriter
                Writer.WriteLine("ERROR EN: >{0}>{1}>{2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                Writer.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                Writer.WriteLine("Error no previsto.")
                Writer.WriteLine("Ocurrió durante el proceso de ESCRITURA de datos de 'INI' ")
                Writer.WriteLine("En principio, se puede ignorar este error ")
                Writer.WriteLine("Mensaje de error del sistema:")
                Writer.WriteLine("[{0}]", ex.Message)
                Writer.WriteLine("/Eof")

                Writer.Flush()
                Msg = Writer.ToString
            End Using
            Dim Result As MessageBoxResult = MessageBox.Show(Msg, "Error", MessageBoxButton.OK,
                                                                   MessageBoxImage.Error,
                                                                   MessageBoxResult.OK,
                                                                   MessageBoxOptions.None)

        End Try

    End Sub

    Private Sub ButtonCerrarVentana_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub


End Class
