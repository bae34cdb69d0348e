' Fills a text box with fixed help on the author fields and the button menu, and remembers the
' dialog's position, size, topmost flag and window state between runs in an INI file. On
' initialization the form setup runs and then the saved layout is read. When the window has
' loaded, the help text is built and the caret is placed at its start. On closing, the layout is
' written back. The INI file is named after the module without its extension and the section after
' this class. Read and write failures are reported in an error box and then ignored, so the dialog
' still opens and still closes.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini

Partial Friend Class Uc_Wpf_Autor_WinAyudaDialog

    '''<summary>
    '''UC_AutorAyudaForm_Load
    '''</summary>
    Private Sub UC_AutorAyudaForm_Load(sender As Object, e As EventArgs) Handles Me.Loaded

        ' Loaded is raised after Initialized, so the text is filled in once the saved layout has
        ' already been applied.
        Me.TextBoxAyuda.Text = AyudaContenidosMontarTexto()

        '---- Situar el cursor en el primer carácter de TextBoxAyuda
        Me.TextBoxAyuda.SelectionStart = 0
        Me.TextBoxAyuda.SelectionLength = 0
    End Sub

    '''<summary>
    '''MainWindow_Initialized
    '''</summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        InicializacionCamposFormulario()
        ' The form setup runs before the saved layout is applied, and both run before Loaded, so
        ' the window first appears at its restored size.
        LeerDatosVentanaDeIni()
    End Sub

    '''<summary>
    '''MainWindow_Closing
    '''</summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        GuardarDatosVentanaEnIni()
    End Sub

    Private Sub InicializacionCamposFormulario()
    End Sub

    Private Sub LeerDatosVentanaDeIni()

        Try
            ' For a module named Libreria.dll this gives the file Libreria and the section
            ' Uc_Wpf_Autor_WinAyudaDialog, the same pair GuardarDatosVentanaEnIni writes.
            Dim NombreFichero As String = System.IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim NombreSeccion As String = MethodBase.GetCurrentMethod().DeclaringType.Name

            Using Oini As New IniFile(NombreFichero)
                ' A missing Width skips both position and size, so a first run opens at the XAML
                ' default of 600 by 450.
                If Oini.GetDouble(NombreSeccion, "Width", 0) > 0 Then
                    ' With CenterOwner the stored position is skipped, so the dialog stays centred
                    ' on its owner; the saved size applies either way.
                    If Not Me.WindowStartupLocation = Windows.WindowStartupLocation.CenterOwner Then
                        Me.Left = Oini.GetDouble(NombreSeccion, "Left", 0)
                        Me.Top = Oini.GetDouble(NombreSeccion, "Top", 0)
                    End If
                    Me.Width = Oini.GetDouble(NombreSeccion, "Width", 0)
                    Me.Height = Oini.GetDouble(NombreSeccion, "Height", 0)
                End If
                Me.Topmost = Oini.GetBoolean(NombreSeccion, "Topmost", False)
                ' The state is corrected in a local before it is assigned. A saved 1 (Minimized)
                ' becomes Normal, so the window is never set to Minimized even briefly, while a
                ' saved 2 reopens it maximized.
                Dim EstadoGuardado As WindowState = CType(Oini.GetInt32(NombreSeccion, "WindowState", 0), WindowState)
                If EstadoGuardado = WindowState.Minimized Then EstadoGuardado = WindowState.Normal
                Me.WindowState = EstadoGuardado
            End Using

        Catch ex As Exception
            Dim Caption As String = "Error"
            Dim MessageBoxText As String

            Using sw As New StringWriter()
                ' The header names the module, this class and the failing method, here
                ' LeerDatosVentanaDeIni, followed on the next line by the current time converted
                ' to UTC.
                sw.WriteLine("ERROR EN: >{0}>{1}>{2}",
                         MethodInfo.GetCurrentMethod().Module.Name,
                         MethodBase.GetCurrentMethod().DeclaringType.Name,
                         MethodInfo.GetCurrentMethod().Name)
                sw.WriteLine(" Fecha (UTC) : {0}", DateAndTime.Now.ToUniversalTime)
                sw.WriteLine("Error no previsto.")
                sw.WriteLine("Ocurrió durante el proceso de LECTURA de datos de 'INI' ")
                sw.WriteLine("En principio, se puede ignorar este error ")
                sw.WriteLine("Mensaje de error del sistema:")
                sw.WriteLine("[{0}]", ex.Message)
                sw.WriteLine("/Eof")
                sw.Flush()
                MessageBoxText = sw.ToString
            End Using

            ' The error is shown and not rethrown, so the Initialized handler completes. The
            ' window then opens with the XAML defaults, plus any saved values that were applied
            ' before the failure.
            Dim ResultadoMessageBox As MessageBoxResult = MessageBox.Show(MessageBoxText,
                                         Caption,
                                         MessageBoxButton.OK,
                                         MessageBoxImage.Error,
                                         MessageBoxResult.OK,
                                         MessageBoxOptions.None)
        End Try
    End Sub

    Private Sub GuardarDatosVentanaEnIni()

        Try
            Dim NombreFichero As String = System.IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim NombreSeccion As String = MethodBase.GetCurrentMethod().DeclaringType.Name

            Using Oini As New IniFile(NombreFichero)
                ' In the Normal state the live bounds are saved. Otherwise RestoreBounds supplies
                ' the normal-state rectangle, so a maximized dialog saves its pre-maximize size
                ' with WindowState 2 and is maximized again over that size on the next open.
                If Me.WindowState = WindowState.Normal Then
                    Oini.WriteValue(NombreSeccion, "Left", Me.Left)
                    Oini.WriteValue(NombreSeccion, "Top", Me.Top)
                    Oini.WriteValue(NombreSeccion, "Width", Me.Width)
                    Oini.WriteValue(NombreSeccion, "Height", Me.Height)
                Else
                    Oini.WriteValue(NombreSeccion, "Left", Me.RestoreBounds.Left)
                    Oini.WriteValue(NombreSeccion, "Top", Me.RestoreBounds.Top)
                    Oini.WriteValue(NombreSeccion, "Width", Me.RestoreBounds.Width)
                    Oini.WriteValue(NombreSeccion, "Height", Me.RestoreBounds.Height)
                End If
                Oini.WriteValue(NombreSeccion, "Topmost", Me.Topmost)
                ' The state is stored as its integer, for example Maximized as "2", which is the
                ' form the read path turns back into the enum with GetInt32 and CType.
                Oini.WriteValue(NombreSeccion, "WindowState", CInt(Me.WindowState).ToString)

                Oini.Flush()
            End Using

        Catch ex As Exception
            Dim Caption As String = "Error"
            Dim MessageBoxText As String

            Using sw As New StringWriter()
                sw.WriteLine("ERROR EN: >{0}>{1}>{2}",
                          MethodInfo.GetCurrentMethod().Module.Name,
                          MethodBase.GetCurrentMethod().DeclaringType.Name,
                          MethodInfo.GetCurrentMethod().Name)
                sw.WriteLine(" Fecha (UTC) : {0}", DateAndTime.Now.ToUniversalTime)
                sw.WriteLine("Error no previsto.")
                sw.WriteLine("Ocurrió durante el proceso de ESCRITURA de datos de 'INI' ")
                sw.WriteLine("En principio, se puede ignorar este error ")
                sw.WriteLine("Mensaje de error del sistema:")
                sw.WriteLine("[{0}]", ex.Message)
                sw.WriteLine("/Eof")
                sw.Flush()
                MessageBoxText = sw.ToString
            End Using

            ' This runs inside Closing and e.Cancel is left untouched, so a failed save still lets
            ' the dialog close once the box is dismissed.
            Dim ResultadoMessageBox As MessageBoxResult = MessageBox.Show(MessageBoxText,
                                                   Caption,
                                                   MessageBoxButton.OK,
                                                   MessageBoxImage.Error,
                                                   MessageBoxResult.OK,
                                                   MessageBoxOptions.None)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the help text in order: one section for each author field, then one for each menu
    ''' button. Each field section ends with two blank lines and each button section with one.
    ''' WriteLine ends every line with the platform newline, so the text box shows the sections as
    ''' separate blocks.
    ''' </summary>
    Protected Function AyudaContenidosMontarTexto() As String
        Using sw As New StringWriter
            sw.WriteLine("El autor ( o publicador)")
            sw.WriteLine("=============")
            sw.WriteLine("El autor,  es la persona (o la organización) que crea el documento")
            sw.WriteLine("El publicador,  es la persona (o la organización) que coloca el documento en la Red")
            sw.WriteLine()
            sw.WriteLine()

            sw.WriteLine("Nombre")
            sw.WriteLine("=============")
            sw.WriteLine("El nombre del autor ( o publicador)")
            sw.WriteLine()
            sw.WriteLine()

            sw.WriteLine("Compañía")
            sw.WriteLine("=============")
            sw.WriteLine("La compañía donde trabaja o a la que pertenece el autor")
            sw.WriteLine("Puede dejarse en blanco")
            sw.WriteLine()
            sw.WriteLine()

            sw.WriteLine("Web personal")
            sw.WriteLine("=============")
            sw.WriteLine("La Web personal del autor ( o publicador)")
            sw.WriteLine("Puede dejarse en blanco")
            sw.WriteLine()
            sw.WriteLine()

            sw.WriteLine("Correo")
            sw.WriteLine("=============")
            sw.WriteLine("El correo electrónico del autor ( o publicador)")
            sw.WriteLine("Puede dejarse en blanco")
            sw.WriteLine()
            sw.WriteLine()

            sw.WriteLine("Comentarios")
            sw.WriteLine("=============")
            sw.WriteLine("Algún comentario sobre el autor")
            sw.WriteLine("Por ejemplo:")
            sw.WriteLine(" * Desarrollador 5 estrellas de Microsoft")
            sw.WriteLine(" * Fundador de la agrupación amigos de la música")
            sw.WriteLine("Puede dejarse en blanco")
            sw.WriteLine()
            sw.WriteLine()

            sw.WriteLine("================")
            sw.WriteLine("Menú de botones")
            sw.WriteLine("================")
            sw.WriteLine()

            sw.WriteLine("Nuevo")
            sw.WriteLine("==============")
            sw.WriteLine("Borra TODO, es decir, borra todo el contenido de los cuadros de texto de la pantalla")
            sw.WriteLine()

            sw.WriteLine("Grabar")
            sw.WriteLine("==============")
            sw.WriteLine("Permite guardar en un fichero en disco, los datos del autor.")
            sw.WriteLine("La idea es poder recuperarlos mas adelante")
            sw.WriteLine()

            sw.WriteLine("Abrir ")
            sw.WriteLine("==============")
            sw.WriteLine("Permite acceder a los datos de un autor que estén grabados en un fichero en disco")
            sw.WriteLine()

            sw.WriteLine("Copiar")
            sw.WriteLine("==============")
            sw.WriteLine("Copia el contenido del control en el portapapeles")
            sw.WriteLine()

            sw.WriteLine("Pegar")
            sw.WriteLine("==============")
            sw.WriteLine("Pega el contenido del portapapeles en la ficha")
            sw.WriteLine()

            sw.WriteLine("Ayuda.")
            sw.WriteLine("==============")
            sw.WriteLine("Muestra esta pantalla de ayuda, que estas leyendo ahora mismo.")
            sw.WriteLine()

            sw.Flush()

            Return sw.ToString
        End Using
    End Function

    '''<summary>
    '''CerrarCommandBinding_Executed
    '''</summary>
    Private Sub CloseCommandBinding_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' Close raises Closing, so the layout is saved when the dialog is dismissed through this
        ' command.
        Me.Close()
    End Sub

    '''<summary>
    '''CerrarCommandBinding_PuedeEjecutar
    '''</summary>
    Private Sub CloseCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        ' Always True, so the close command is available at all times.
        e.CanExecute = True
    End Sub
End Class
