' A modal WPF dialog for one author's data, built around the embedded Uc_EntraUnAutor control,
' which does the actual data handling through ZFromVO and ZToVO. Callers set ZTipoDeAutor, and
' ZFromVO when editing, before ShowDialog, then read ZToVO when the result is True. On Initialized
' the window restores its position, size, Topmost and state from an INI file, and on Closing it
' writes them back, both under a section named after the class. The Accept and Cancel handlers set
' DialogResult, which ends ShowDialog and raises Closing, so the geometry is saved whichever
' button is used.
Imports System.ComponentModel
Imports Dll_Wpf_UC_Libreria_2020.LayerModelo
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini

''' <summary>
''' Lógica de interacción para Uc_Wpf_Autor_WinEntradaDatosDialog.xaml
''' 
''' Clase Dialog de edición. Contiene un 'Uc_Wpf_UnAutor'
''' </summary>
Friend Class Uc_Wpf_Autor_WinEntradaDatosDialog

    ''' <summary>
    ''' InitializeComponent must run before anything touches Uc_EntraUnAutor, because the named
    ''' control is created there; property setters such as ZTipoDeAutor used in a caller's object
    ''' initializer run only after this constructor finishes.
    ''' </summary>
    Public Sub New()

        ' Llamada necesaria para diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

#Region "Procs Bucle clase.vb"

#Region "Initialized"
    ''' <summary>
    ''' Aquì solemos programar instrucciones cuando acaba de inicalizarse la
    ''' clase respectiva. 
    ''' </summary>
    ''' 
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized

        ' De ser necesario, ajustamos en el proceso 'Initialized',
        ' los atributos del objeto
        InicializacionCamposFormulario()

        ' Leer datos de Ini
        LeerDatosVentanaDeIni()

    End Sub 'MainWindow_initialized '

#End Region 'Initialized

#Region "Closing"
    ''' <summary>
    ''' Raised on any close, including the one caused by setting DialogResult in the button
    ''' handlers, so the last geometry is persisted before the window goes away.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        GuardarDatosVentanaEnIni()

    End Sub
#End Region 'Closing

#End Region 'Procs Bucle Clase.vb

    Private Sub InicializacionCamposFormulario()

    End Sub 'InicializacionCamposFormulario



#Region "Procs  Resize clase.vb"

    Private Sub LeerDatosVentanaDeIni()
        Try

            ' The INI file name is the module name without extension, so a module "Lib.dll" gives
            ' "Lib", and the section is the declaring type name, so every instance of this dialog
            ' reads and writes the same section.
            Dim iniFileWithoutExtension As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim clase_Nombre_Actual As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
            Using inifile As New IniFile(iniFileWithoutExtension)

                ' leemos los valores desde 'iniFile'

                If inifile.GetDouble(clase_Nombre_Actual, "Width", 0.0) > 0.0 Then
                    ' Reaching here means a Width above 0.0 was stored; otherwise the XAML size is
                    ' kept. Left and Top are skipped when the caller asked for CenterOwner, so
                    ' stored coordinates don't override centering on the owner, while the size is
                    ' still restored.
                    If Not (Me.WindowStartupLocation = Windows.WindowStartupLocation.CenterOwner) Then
                        Me.Left = inifile.GetDouble(clase_Nombre_Actual, "Left", 0.0)
                        Me.Top = inifile.GetDouble(clase_Nombre_Actual, "Top", 0.0)
                    End If
                    ' Height falls back to 0.0 if it is absent, even when Width is present.
                    Me.Width = inifile.GetDouble(clase_Nombre_Actual, "Width", 0.0)
                    Me.Height = inifile.GetDouble(clase_Nombre_Actual, "Height", 0.0)
                End If

                Me.Topmost = inifile.GetBoolean(clase_Nombre_Actual, "Topmost", False)
                Me.WindowState = inifile.GetInt32(clase_Nombre_Actual, "WindowState", 0)
                ' A dialog restored as minimized would open out of the user's sight, so Minimized
                ' is turned back into Normal.
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal

            End Using


        Catch ex As Exception
            ' Any failure while reading is reported in a message box and then swallowed, so the
            ' dialog still opens with its XAML defaults.
            Dim info_Message_Error As String
            Dim titulo_Error = "Error"
            Using msgError As New IO.StringWriter
                msgError.WriteLine("ERROR EN: >{0}>{1}>{2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                msgError.WriteLine(" Fecha (UTC) : {0}", Now().ToUniversalTime)
                msgError.WriteLine("Error no previsto.")
                msgError.WriteLine("Ocurrió durante el proceso de LECTURA de datos de 'INI' ")
                msgError.WriteLine("En principio, se puede ignorar este error ")
                msgError.WriteLine("Mensaje de error del sistema:")
                msgError.WriteLine("[{0}]", ex.Message)
                msgError.WriteLine("/Eof")
                msgError.Flush()

                info_Message_Error = msgError.ToString
            End Using

            Dim button As MessageBoxButton = MessageBoxButton.OK
            Dim icon As MessageBoxImage = MessageBoxImage.Error
            Dim defaultResult As MessageBoxResult = MessageBoxResult.OK
            Dim options As MessageBoxOptions = MessageBoxOptions.None
            ' The message box is modal, so window initialization waits until the user presses OK.
            Dim resultMessageBox = MessageBox.Show(info_Message_Error, titulo_Error, button, icon, defaultResult, options)

        End Try

    End Sub 'LeerDatosVentanaDeIni 


    Private Sub GuardarDatosVentanaEnIni()
        Try

            Dim iniFileWithoutExtension As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim clase_Nombre_Actual As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
            Using inifile As New IniFile(iniFileWithoutExtension)

                ' Outside the Normal state the normal-size rectangle is taken from RestoreBounds,
                ' so a 600x400 dialog that was maximized saves 600 and 400 and reopens at that
                ' size.
                If Me.WindowState = Windows.WindowState.Normal Then
                    inifile.WriteValue(clase_Nombre_Actual, "Left", Me.Left)
                    inifile.WriteValue(clase_Nombre_Actual, "Top", Me.Top)
                    inifile.WriteValue(clase_Nombre_Actual, "Width", Me.Width)
                    inifile.WriteValue(clase_Nombre_Actual, "Height", Me.Height)
                Else
                    inifile.WriteValue(clase_Nombre_Actual, "Left", Me.RestoreBounds.Left)
                    inifile.WriteValue(clase_Nombre_Actual, "Top", Me.RestoreBounds.Top)
                    inifile.WriteValue(clase_Nombre_Actual, "Width", Me.RestoreBounds.Width)
                    inifile.WriteValue(clase_Nombre_Actual, "Height", Me.RestoreBounds.Height)
                End If
                inifile.WriteValue(clase_Nombre_Actual, "Topmost", Me.Topmost)
                ' The state is stored as its numeric value, for example 2 for Maximized.
                inifile.WriteValue(clase_Nombre_Actual, "WindowState", CInt(Me.WindowState).ToString)

                ' persistimos los cambios en el archivo 'INI'
                inifile.Flush()
            End Using


        Catch ex As Exception
            ' A write failure is shown and then swallowed, so a problem with the INI file does not
            ' stop the window from closing.
            Dim info_Message_Error As String
            Dim titulo_Error = "Error"
            Using msgError As New IO.StringWriter
                msgError.WriteLine("ERROR EN: >{0}>{1}>{2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                msgError.WriteLine(" Fecha (UTC) : {0}", Now().ToUniversalTime)
                msgError.WriteLine("Error no previsto.")
                msgError.WriteLine("Ocurrió durante el proceso de ESCRITURA de datos de 'INI' ")
                msgError.WriteLine("En principio, se puede ignorar este error ")
                msgError.WriteLine("Mensaje de error del sistema:")
                msgError.WriteLine("[{0}]", ex.Message)
                msgError.WriteLine("/Eof")
                msgError.Flush()

                info_Message_Error = msgError.ToString
            End Using

            Dim button As MessageBoxButton = MessageBoxButton.OK
            Dim icon As MessageBoxImage = MessageBoxImage.Error
            Dim defaultResult As MessageBoxResult = MessageBoxResult.OK
            Dim options As MessageBoxOptions = MessageBoxOptions.None
            Dim resultMessageBox = MessageBox.Show(info_Message_Error, titulo_Error, button, icon, defaultResult, options)

        End Try

    End Sub

#End Region 'Procs Resize clase.vb


#Region "Procs Gestionar clase.vb"


#Region "Botones_Accion"

#Region "BotonAceptar"


    ''' <summary>
    ''' Setting DialogResult ends ShowDialog with True, which the caller checks before reading
    ''' ZToVO; Handled stops the command from routing further.
    ''' </summary>
    Private Sub BotonAceptarCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        DialogResult = True
        Hide()
        e.Handled = True
    End Sub 'BotonAceptarCommandBinding_Executed

    ''' <summary>
    ''' Accept is enabled only while the embedded control reports IsValid; WPF re-queries this as
    ''' the user interacts, so the button stays disabled while the data is invalid.
    ''' </summary>
    Private Sub BotonAceptarCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = Me.Uc_EntraUnAutor.IsValid
        e.Handled = True
    End Sub 'BotonAceptarCommandBinding_CanExecute

#End Region  'BotonAceptar

#Region "BotonCancelar"

    ''' <summary>
    ''' False tells the caller to discard the edit, and ZToVO is not read in that case.
    ''' </summary>
    Private Sub BotonCancelarCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        DialogResult = False
        Hide()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Cancel is always available, even when the entered data is invalid.
    ''' </summary>
    Private Sub BotonCancelarCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

#End Region  'BotonCancelar

#End Region  'Botones_Accion

#End Region 'Procs Gestionar clase.vb


#Region "Propiedades"

    Public Property ZTipoDeAutor() As EnumTipoAutor
        Get
            ' The author type is held by the embedded control, not by the dialog itself.
            Return Uc_EntraUnAutor.ZTipoDeAutor
        End Get
        Set(value As EnumTipoAutor)
            ' The title is built from the group box header after the type is passed on, so this
            ' order matters; for a header "Autor" the title becomes " Datos Autor Dialog ".
            Uc_EntraUnAutor.ZTipoDeAutor = value
            ' Ponemos la leyenda:
            Me.Title = String.Format(" Datos {0} Dialog ", Me.Uc_EntraUnAutor.GroupBoxDatosPersonales.Header)

        End Set
    End Property

#End Region 'Propiedades

#Region "Metodos"

#Region "Convertir_VO"


    ''' <summary>
    ''' Recibe los datos de un componente 'AutorVO' para
    ''' mostrarlos en pantalla, y permitir modificarlos.
    ''' 
    ''' </summary>
    ''' <param name="pObjVO"></param>
    Public Sub ZFromVO(pObjVO As UnAutorVO)
        ' Delegates to the embedded control, which fills its fields from the VO; call it before
        ' ShowDialog so the user sees the existing data.
        Uc_EntraUnAutor.ZFromVO(pObjVO)
    End Sub

    ''' <summary>
    ''' Devuelve los datos que contiene el componente en un objeto 'AutorVO'
    ''' </summary>
    ''' <returns></returns>
    Public Function ZToVO() As UnAutorVO
        ' Returns whatever the embedded control builds from its current fields; callers read it
        ' only after ShowDialog returns True.
        Return Uc_EntraUnAutor.ZToVO
    End Function

#End Region 'Convertir_VO

#End Region  '.Metodos



End Class 'Uc_Wpf_Autor_WinEntradaDatosDialog
