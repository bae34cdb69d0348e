' Dialog window where the user picks background and text colours for a sample TextBox through two
' colour-picker controls. It also remembers its own position, size, topmost flag and window state
' in an INI file. The settings are read when the window is Initialized and written when it is
' Closing. The INI file is named after the module and the section after the class. A caller can
' preset colours through ZTextoBackground and ZTextoForeground, and afterwards read the chosen
' brushes or the pickers' hex strings. Accept and Cancel set DialogResult and then hide the
' window.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Media

Public Class WindowColorTextoDialog

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Initialized fires before the window is shown, so the restored geometry, topmost flag and
    ''' state take effect on first display.
    ''' </summary>
    Private Sub MainWindow_Initialized(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Initialized
        InicializacionCamposFormulario()
        LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Saving on Closing records the geometry and state the window has at the moment it closes.
    ''' </summary>
    Private Sub MainWindow_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        GuardarDatosVentanaEnIni()
    End Sub

    Private Sub InicializacionCamposFormulario()

    End Sub

#Region "leer/grabar fichero INI"

    Private Sub LeerDatosVentanaDeIni()
        Try
            ' The module file name without its extension names the INI file, so "MyLib.dll" gives
            ' "MyLib". The class name is used as the section, which keeps each window's values
            ' apart in a shared file.
            Dim nombreModuloActual As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim nombreClaseActual As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            ' A missing stored Width counts as no saved data, so neither position nor size is
            ' restored. Left and Top are also skipped when centring on the owner.
            Using objIni As New Util.Ini.IniFile(nombreModuloActual)
                'READ: Ventana (posición, tamaño, estado)
                'SECTION - ventana
                If objIni.GetDouble(nombreClaseActual, "Width", 0) > 0 Then
                    'si es distinto de cero, es que tiene que haber los cuatro valores
                    If (Not Me.WindowStartupLocation = WindowStartupLocation.CenterOwner) Then
                        'opcionalmente, comprobará si la posición de la ventana 
                        'es la que indique el fichero inicialización
                        Me.Left = objIni.GetDouble(nombreClaseActual, "Left", 0)
                        Me.Top = objIni.GetDouble(nombreClaseActual, "Top", 0)
                    End If
                    'respecto a las dimensiones, sí se fuerzan al encajado
                    Me.Width = objIni.GetDouble(nombreClaseActual, "Width", 0)
                    Me.Height = objIni.GetDouble(nombreClaseActual, "Height", 0)
                End If

                ' Topmost and WindowState are read even when no Width is stored. When absent they
                ' fall back to False and 0.
                Me.Topmost = objIni.GetBoolean(nombreClaseActual, "Topmost", False)
                ' The stored integer is cast straight to the enum: 0 is Normal, 1 Minimized, 2
                ' Maximized.
                Me.WindowState = CType(
                            objIni.GetInt32(nombreClaseActual, "WindowState", 0),
                            Windows.WindowState
                        )
            End Using

        Catch ex As Exception
            ' Any read failure is only reported in a message box and then swallowed. Values
            ' already applied before the exception stay in place, and the rest keep their XAML
            ' defaults.
            Dim sCaption As String = "Error"
            Dim sMessage As String = String.Empty

            Using sw As New StringWriter()
                sw.WriteLine("ERROR EN: >{0}>{1}>{2}",
                             System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                             System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                             System.Reflection.MethodBase.GetCurrentMethod().Name)
                ' The timestamp is converted to UTC so reports from different machines compare
                ' directly.
                sw.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                sw.WriteLine("Error no previsto.")
                sw.WriteLine("Ocurrió durante el proceso de LECTURA de datos de 'INI' ")
                sw.WriteLine("En principio, se puede ignorar este error ")
                sw.WriteLine("Mensaje de error del sistema:")
                sw.WriteLine("[{0}]", ex.Message)
                sw.WriteLine("/Eof")
                sw.Flush()

                sMessage = sw.ToString
            End Using

            Dim result = MessageBox.Show(sMessage, sCaption,
                                         MessageBoxButton.OK,
                                         MessageBoxImage.Error,
                                         MessageBoxResult.OK,
                                         MessageBoxOptions.None)
        End Try
    End Sub

    Private Sub GuardarDatosVentanaEnIni()
        Try
            Dim nombreModuloActual As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim nombreClaseActual As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using objIni As New Util.Ini.IniFile(nombreModuloActual)
                'WRITE: Ventana (posición, tamaño, estado)
                'SECTION - ventana
                If Me.WindowState = Windows.WindowState.Normal Then
                    'si la ventana está maximizada o minimizada, no coge valores
                    objIni.WriteValue(nombreClaseActual, "Left", Me.Left)
                    objIni.WriteValue(nombreClaseActual, "Top", Me.Top)
                    objIni.WriteValue(nombreClaseActual, "Width", Me.Width)
                    objIni.WriteValue(nombreClaseActual, "Height", Me.Height)
                Else
                    'si se estuviera mostrado como minimizado o maximizado
                    objIni.WriteValue(nombreClaseActual, "Left", Me.RestoreBounds.Left)
                    objIni.WriteValue(nombreClaseActual, "Top", Me.RestoreBounds.Top)
                    objIni.WriteValue(nombreClaseActual, "Width", Me.RestoreBounds.Width)
                    objIni.WriteValue(nombreClaseActual, "Height", Me.RestoreBounds.Height)
                End If
                objIni.WriteValue(nombreClaseActual, "Topmost", Me.Topmost)
                ' Written as an integer string so that GetInt32 in LeerDatosVentanaDeIni can read
                ' it back and cast it to WindowState.
                objIni.WriteValue(nombreClaseActual, "WindowState", CInt(Me.WindowState).ToString)

                objIni.Flush()
            End Using

        Catch ex As Exception
            ' Same report format as the read path. Because the exception is swallowed, the window
            ' still closes when saving fails.
            Dim sCaption As String = "Error"
            Dim sMessage As String = String.Empty

            Using sw As New StringWriter()
                sw.WriteLine("ERROR EN: >{0}>{1}>{2}",
                             System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                             System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                             System.Reflection.MethodBase.GetCurrentMethod().Name)
                sw.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                sw.WriteLine("Error no previsto.")
                sw.WriteLine("Ocurrió durante el proceso de ESCRITURA de datos de 'INI' ")
                sw.WriteLine("En principio, se puede ignorar este error ")
                sw.WriteLine("Mensaje de error del sistema:")
                sw.WriteLine("[{0}]", ex.Message)
                sw.WriteLine("/Eof")
                sw.Flush()

                sMessage = sw.ToString
            End Using

            Dim result = MessageBox.Show(sMessage, sCaption,
                                         MessageBoxButton.OK,
                                         MessageBoxImage.Error,
                                         MessageBoxResult.OK,
                                         MessageBoxOptions.None)
        End Try
    End Sub

#End Region

    Private Sub ButtonAceptar_Click(ByVal sender As Object, ByVal e As Windows.RoutedEventArgs)
        ' True tells the caller of ShowDialog that the user accepted; Cancel reports False the
        ' same way.
        Me.DialogResult = True
        Me.Hide()
    End Sub

    Private Sub ButtonCancelar_Click(ByVal sender As Object, ByVal e As Windows.RoutedEventArgs)
        Me.DialogResult = False
        Me.Hide()
    End Sub

    Private Sub MenuAyudaAyuda_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim tituloAyuda As String = "Ayuda"

        Dim sMensajeAyuda As String = String.Empty
        Using sw As New StringWriter()
            sw.WriteLine("Esta pantalla de dialogo permite cambiar")
            sw.WriteLine("los colores de fondo y del texto de un control TextBox.")
            sw.WriteLine("/Eof")
            sw.Flush()
            sMensajeAyuda = sw.ToString
        End Using

        Dim result = MessageBox.Show(sMensajeAyuda, tituloAyuda,
                                     MessageBoxButton.OK,
                                     MessageBoxImage.Information,
                                     MessageBoxResult.OK,
                                     MessageBoxOptions.None)
    End Sub

    Private Sub ButtonValoresPorDefecto_Click(ByVal sender As Object, ByVal e As Windows.RoutedEventArgs)
        Dim brushFondo = New SolidColorBrush()
        ' The defaults are opaque white for the background and opaque black for the text. Each
        ' picker receives the brush's ToString, "#FFFFFFFF" and "#FF000000", so the picker and the
        ' sample box show the same colour.
        brushFondo.Color = Color.FromArgb(255, 255, 255, 255)
        TextBoxMuestraResultado.Background = brushFondo
        ControlEligeColorFondo.ZValorHexadecimalRGB = brushFondo.ToString

        Dim brushTexto = New SolidColorBrush()
        brushTexto.Color = Color.FromArgb(255, 0, 0, 0)
        TextBoxMuestraResultado.Foreground = brushTexto
        ControlEligeColorTexto.ZValorHexadecimalRGB = brushTexto.ToString
    End Sub

    Private Sub ControlEligeColorFondo_ZValueChanged(ByVal sender As Object, e As Windows.RoutedEventArgs)
        ' Live preview: every value change in the background picker repaints the sample box with
        ' that picker's brush.
        TextBoxMuestraResultado.Background = ControlEligeColorFondo.ZColorBrocha
    End Sub

    Private Sub ControlEligeColorTexto_ZValueChanged(sender As Object, e As Windows.RoutedEventArgs)
        ' Same live preview for the text colour, using the text picker's brush.
        TextBoxMuestraResultado.Foreground = ControlEligeColorTexto.ZColorBrocha
    End Sub

    ''' <summary>
    ''' The setter updates both the sample box and the picker. For a SolidColorBrush, value.ToString
    ''' gives "#AARRGGBB". A Nothing value reaches ToString only after the background has already
    ''' been assigned.
    ''' </summary>
    Public Property ZTextoBackground() As Brush
        Get
            Return TextBoxMuestraResultado.Background
        End Get
        Set(ByVal value As Brush)
            TextBoxMuestraResultado.Background = value
            ControlEligeColorFondo.ZValorHexadecimalRGB = value.ToString
        End Set
    End Property

    ''' <summary>
    ''' Mirrors ZTextoBackground for the text colour and keeps the text picker in step with the
    ''' sample box.
    ''' </summary>
    Public Property ZTextoForeground() As Brush
        Get
            Return TextBoxMuestraResultado.Foreground
        End Get
        Set(ByVal value As Brush)
            TextBoxMuestraResultado.Foreground = value
            ControlEligeColorTexto.ZValorHexadecimalRGB = value.ToString
        End Set
    End Property

    ''' <summary>
    ''' The hex getters read from the pickers, not from the TextBox. They therefore return whatever
    ''' value the picker currently holds.
    ''' </summary>
    Public ReadOnly Property ZColorBackgroundValorHexadecimalARGB As String
        Get
            Return ControlEligeColorFondo.ZValorHexadecimalARGB
        End Get
    End Property

    Public ReadOnly Property ZColorForegroundValorHexadecimalARGB As String
        Get
            Return ControlEligeColorTexto.ZValorHexadecimalARGB
        End Get
    End Property

    Public ReadOnly Property ZColorBackgroundValorHexadecimalRGB As String
        Get
            Return ControlEligeColorFondo.ZValorHexadecimalRGB
        End Get
    End Property

    Public ReadOnly Property ZColorForegroundValorHexadecimalRGB As String
        Get
            Return ControlEligeColorTexto.ZValorHexadecimalRGB
        End Get
    End Property

End Class
