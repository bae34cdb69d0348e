' Saves and restores this help window's position, size, Topmost flag and WindowState in an INI
' file. The settings are read when the window is initialized and written when it is closing. Read
' and write must build the same file name, section and keys: the file name is the module's file
' name without extension, the section is the class name, and the keys come from NameOf of each
' property. Failures in either step are shown in a message box and swallowed, so the window still
' opens and closes.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini


Public Class WindowAyudaWindowEntraUriDialog

#Region "Constructor "

    Public Sub New()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        ' Mejor no crear nada antes de InitializeComponent().
    End Sub

    ''' <summary>
    ''' Empezamos con todas las variables, en este instante ya se puede acceder a los controles
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' Initialized fires after InitializeComponent and before the window is shown, so the
        ' restored geometry applies before the first layout.
        InicializacionCamposFormulario()

        LeerDatosVentanaDeIni()

    End Sub

    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        GuardarDatosVentanaEnIni()
    End Sub

#End Region

#Region "Métodos privados utilizados en iniciación del formulario"

    Private Sub InicializacionCamposFormulario()
    End Sub

    ''' <summary>
    ''' Aquí se acomete la lectura ajustable de ficheros 'INI' 
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()
        Dim prefijoClave As String
        Dim NombreClase As String
        Try
            'Info del programador. Codificar igual en INI
            prefijoClave = Path.GetFileNameWithoutExtension(MethodInfo.GetCurrentMethod.Module.Name)
            NombreClase = MethodInfo.GetCurrentMethod.DeclaringType.Name


            'Que codigos sean iguales tanto al escribir / leer INI
            Using Fichero As New IniFile(prefijoClave)

                ' A missing key reads as 0.0, so position and size are restored only when the
                ' saved Width is above zero. A first run keeps the XAML size of 500x450.
                If Fichero.GetDouble(NombreClase, NameOf(Me.Width), 0.0) > 0 Then
                    ' With CenterOwner the saved Left and Top are ignored, so the centering wins
                    ' and only the size is restored.
                    If Me.WindowStartupLocation = WindowStartupLocation.CenterOwner Then


                    Else
                        Me.Left = Fichero.GetDouble(NombreClase, NameOf(Me.Left), 0.0)
                        Me.Top = Fichero.GetDouble(NombreClase, NameOf(Me.Top), 0.0)
                    End If
                    Me.Width = Fichero.GetDouble(NombreClase, NameOf(Me.Width), 0.0)
                    Me.Height = Fichero.GetDouble(NombreClase, NameOf(Me.Height), 0.0)

                End If

                Me.Topmost = Fichero.GetBoolean(NombreClase, NameOf(Me.Topmost), False)
                ' The state is stored as an integer, which is why the saving method writes
                ' CInt(WindowState). If no value is stored it defaults to Normal.
                Me.WindowState = Fichero.GetInt32(NombreClase, NameOf(Me.WindowState), WindowState.Normal)
                ' A saved Minimized state is turned back into Normal so the dialog never opens
                ' minimized.
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal

            End Using

        Catch ex As Exception
            Dim MiTextoCabecera As String = "Error"
            Dim MiMensaje = New StringWriter
            MiMensaje.WriteLine("ERROR EN: >{0}>{1}>{2}", MethodInfo.GetCurrentMethod.Module.Name, MethodInfo.GetCurrentMethod.DeclaringType.Name, MethodInfo.GetCurrentMethod.Name)
            MiMensaje.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
            MiMensaje.WriteLine("Error no previsto.")
            MiMensaje.WriteLine("Ocurrió durante el proceso de LECTURA de datos de 'INI' ")
            MiMensaje.WriteLine("En principio, se puede ignorar este error ")
            MiMensaje.WriteLine("Mensaje de error del sistema:")
            MiMensaje.WriteLine("[{0}]", ex.Message)
            MiMensaje.WriteLine("/Eof")
            MiMensaje.Flush()
            ' The error is only reported, not rethrown, so the window opens with its XAML
            ' defaults.
            Dim result As MessageBoxResult = MessageBox.Show(MiMensaje.ToString, MiTextoCabecera, MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Aquí se acomete la escritura ajustable de ficheros 'INI' 
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        Dim prefijoClave As String
        Dim NombreClase As String
        Try
            'Info del programador. Codificar igual en INI
            prefijoClave = Path.GetFileNameWithoutExtension(MethodInfo.GetCurrentMethod.Module.Name)
            NombreClase = MethodInfo.GetCurrentMethod.DeclaringType.Name


            'Que codigos sean iguales tanto al escribir / leer INI
            Using Fichero As New IniFile(prefijoClave)
                ' When maximized or minimized, Left, Top, Width and Height describe that state, so
                ' RestoreBounds is saved instead. The next Normal opening then gets the user's
                ' normal size.
                If Me.WindowState = WindowState.Normal Then
                    Fichero.WriteValue(NombreClase, NameOf(Me.Left), Me.Left)
                    Fichero.WriteValue(NombreClase, NameOf(Me.Top), Me.Top)
                    Fichero.WriteValue(NombreClase, NameOf(Me.Width), Me.Width)
                    Fichero.WriteValue(NombreClase, NameOf(Me.Height), Me.Height)
                Else
                    Fichero.WriteValue(NombreClase, NameOf(Me.Left), Me.RestoreBounds.Left)
                    Fichero.WriteValue(NombreClase, NameOf(Me.Top), Me.RestoreBounds.Top)
                    Fichero.WriteValue(NombreClase, NameOf(Me.Width), Me.RestoreBounds.Width)
                    Fichero.WriteValue(NombreClase, NameOf(Me.Height), Me.RestoreBounds.Height)
                End If

                Fichero.WriteValue(NombreClase, NameOf(Me.Topmost), Me.Topmost)
                Fichero.WriteValue(NombreClase, NameOf(Me.WindowState), CInt(Me.WindowState).ToString)
                ' Flush runs inside the Using block so the values are written before the file
                ' object is disposed.
                Fichero.Flush()
            End Using

        Catch ex As Exception
            Dim MiTextoCabecera As String = "Error"
            Dim MiMensaje = New StringWriter
            MiMensaje.WriteLine("ERROR EN: >{0}>{1}>{2}", MethodInfo.GetCurrentMethod.Module.Name, MethodInfo.GetCurrentMethod.DeclaringType.Name, MethodInfo.GetCurrentMethod.Name)
            MiMensaje.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
            MiMensaje.WriteLine("Error no previsto.")
            MiMensaje.WriteLine("Ocurrió durante el proceso de ESCRITURA de datos de 'INI' ")
            MiMensaje.WriteLine("En principio, se puede ignorar este error ")
            MiMensaje.WriteLine("Mensaje de error del sistema:")
            MiMensaje.WriteLine("[{0}]", ex.Message)
            MiMensaje.WriteLine("/Eof")
            MiMensaje.Flush()
            Dim result As MessageBoxResult = MessageBox.Show(MiMensaje.ToString, MiTextoCabecera, MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)

        Finally

        End Try
    End Sub


#End Region

#Region "Métodos privados utilizados en los eventos"

    Private Sub ButtonCerrarVentana_Click(sender As Object, e As RoutedEventArgs)
        ' Close raises Closing, which saves the window settings.
        Me.Close()
    End Sub


#End Region


End Class
