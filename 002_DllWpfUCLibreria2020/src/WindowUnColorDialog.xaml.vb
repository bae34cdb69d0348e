' A WPF dialog window that hosts the color chooser UC_EligeColor and adds OK and Cancel buttons.
' Its window geometry, Topmost flag and window state persist in an INI file between uses. The
' Initialized handler restores those settings before the window is shown, and the Closing handler
' writes them back. Errors while reading or writing the INI file are shown in a message box and
' then ignored. Three public properties pass straight through to the hosted control, so callers
' can preset the color and read it back around ShowDialog.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini

''' <summary>
''' Lógica de interacción para WindowUnColorDialog.xaml
''' </summary>
Public Class WindowUnColorDialog
    Inherits Window

    ''' <summary>
    ''' InitializeComponent creates the XAML elements, including UC_EligeColor, which all three
    ''' color properties forward to. They cannot be used before it runs.
    ''' </summary>
    Public Sub New()

        ' Llamada necesaria para inicializar los componentes de diseñador.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Initialized fires before the window is displayed, so the geometry read here is already
    ''' applied on first show.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        InicializacionCamposFormulario()
        LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Both buttons end in Close, so this save runs after Accept, Cancel or the title-bar close
    ''' alike.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        GuardarDatosVentanaEnIni()
    End Sub

    Private Sub InicializacionCamposFormulario()

    End Sub

    Private Sub LeerDatosVentanaDeIni()
        Try
            ' The write method derives the file and section the same way, so reads and writes hit
            ' the same keys. For example, a module named Libreria.dll gives file Libreria and
            ' section WindowUnColorDialog.
            Dim file As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim section As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
            Using iniFile = New IniFile(file)
                ' Saved geometry is applied only when a positive Width was stored, wherever the
                ' window was last closed.
                If iniFile.GetDouble(section, "Width", 0) > 0 Then
                    ' Verifica que no sea el formulario principal de la aplicación
                    If WindowStartupLocation <> WindowStartupLocation.CenterOwner Then
                        ' Owner-centered windows skip Left and Top so that WPF's centering over
                        ' the owner is kept.
                        Left = iniFile.GetDouble(section, "Left", 0)
                        Top = iniFile.GetDouble(section, "Top", 0)
                    End If
                    Width = iniFile.GetDouble(section, "Width", 0)
                    ' Height defaults to 0 if only Width was stored.
                    Height = iniFile.GetDouble(section, "Height", 0)
                End If
                Topmost = iniFile.GetBoolean(section, "Topmost", False)
                ' The stored integer is converted implicitly to the enum: 0 is Normal, 1 is
                ' Minimized and 2 is Maximized. A missing key gives Normal.
                WindowState = iniFile.GetInt32(section, "WindowState", 0)
                ' A dialog restored as minimized would open with no visible window, so Minimized
                ' is turned into Normal.
                If WindowState = WindowState.Minimized Then WindowState = WindowState.Normal
            End Using
        Catch ex As Exception
            Dim sCaption = "Error"
            Dim textoError As String
            Using writer As New System.IO.StringWriter
                writer.WriteLine("ERROR EN: >{0}>{1}>{2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                writer.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime())
                writer.WriteLine("Error no previsto.")
                writer.WriteLine("Ocurrió durante el proceso de LECTURA de datos de 'INI' ")
                writer.WriteLine("En principio, se puede ignorar este error ")
                writer.WriteLine("Mensaje de error del sistema:")
                writer.WriteLine("[{0}]", ex.Message)
                writer.WriteLine("/Eof")
                writer.Flush()
                textoError = writer.ToString()
            End Using
            ' The result is not used. Any settings assigned before the failure stay applied, and
            ' the window opens anyway.
            Dim result = MessageBox.Show(textoError, sCaption, MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
            'Informar del error producido
        End Try
    End Sub

    Private Sub GuardarDatosVentanaEnIni()
        Try
            Dim file As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim section As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
            Using iniFile = New IniFile(file)
                ' In Normal state the live bounds are the real size. When maximized, RestoreBounds
                ' holds the pre-maximize size. A dialog maximized from 400x300 therefore stores
                ' 400x300, not the screen size.
                If WindowState = WindowState.Normal Then
                    iniFile.WriteValue(section, "Left", Left)
                    iniFile.WriteValue(section, "Top", Top)
                    iniFile.WriteValue(section, "Width", Width)
                    iniFile.WriteValue(section, "Height", Height)
                Else
                    iniFile.WriteValue(section, "Left", RestoreBounds.Left)
                    iniFile.WriteValue(section, "Top", RestoreBounds.Top)
                    iniFile.WriteValue(section, "Width", RestoreBounds.Width)
                    iniFile.WriteValue(section, "Height", RestoreBounds.Height)
                End If
                iniFile.WriteValue(section, "Topmost", Topmost)
                ' The state is written as integer text, for example Maximized becomes 2, to match
                ' the GetInt32 read.
                iniFile.WriteValue(section, "WindowState", CInt(WindowState).ToString())
                ' Flushing inside the Using block persists the values before the INI object is
                ' disposed.
                iniFile.Flush()
            End Using
        Catch ex As Exception
            Dim sCaption = "Error"
            Dim textoError As String
            Using writer As New System.IO.StringWriter
                writer.WriteLine("ERROR EN: >{0}>{1}>{2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                writer.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime())
                writer.WriteLine("Error no previsto.")
                writer.WriteLine("Ocurrió durante el proceso de ESCRITURA de datos de 'INI' ")
                writer.WriteLine("En principio, se puede ignorar este error ")
                writer.WriteLine("Mensaje de error del sistema:")
                writer.WriteLine("[{0}]", ex.Message)
                writer.WriteLine("/Eof")
                writer.Flush()
                textoError = writer.ToString()
            End Using
            Dim result = MessageBox.Show(textoError, sCaption, MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
        End Try
    End Sub

    Private Sub ButtonAceptar_Click(sender As Object, e As RoutedEventArgs)
        ' A caller using ShowDialog receives True. Closing then still saves the window geometry.
        Me.DialogResult = True
        Me.Close()
    End Sub

    Private Sub ButtonCancelar_Click(sender As Object, e As RoutedEventArgs)
        ' ShowDialog returns False, and any color chosen stays readable through the properties.
        Me.DialogResult = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' There is no storage of its own here; get and set go directly to the hosted control. A value
    ''' set before ShowDialog preselects the color, and a read afterwards returns the control's
    ''' current value.
    ''' </summary>
    Public Property ZValorHexadecimalARGB() As String
        Get
            Return UC_EligeColor.ZValorHexadecimalARGB
        End Get
        Set(obP As String)
            UC_EligeColor.ZValorHexadecimalARGB = obP
        End Set
    End Property

    Public Property ZValorHexadecimalRGB() As String
        Get
            Return UC_EligeColor.ZValorHexadecimalRGB
        End Get
        Set(obP As String)
            UC_EligeColor.ZValorHexadecimalRGB = obP
        End Set
    End Property

    ''' <summary>
    ''' Same pass-through as the hexadecimal properties, but using a Brush instead of text.
    ''' </summary>
    Public Property ZColorBrocha() As Brush
        Get
            Return UC_EligeColor.ZColorBrocha()
        End Get
        Set(valor As Brush)
            UC_EligeColor.ZColorBrocha() = valor
        End Set
    End Property

End Class
