' Keeps an options dialog's position, size, topmost flag and window state in an INI file between
' runs, and closes the dialog with an accept or cancel result. Settings are read when the window
' is initialized, before it is shown. They are written when it is closing, so accept, cancel or
' the title-bar button all save them. Both paths name the file after the code's module without its
' extension and the section after this class. A failure in either path is wrapped in a new
' exception, with the original kept as its inner exception, and rethrown.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini

Public Class WindowMenuHerramientasOpciones

    '''<summary>
    '''MainWindow_Initialized
    '''</summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        LeerDatosVentanaDeIni()
    End Sub

    '''<summary>
    '''MainWindow_Closing
    '''</summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        GuardarDatosVentanaEnIni()
    End Sub

    Private Sub LeerDatosVentanaDeIni()

        Try
            ' For a module named Libreria.dll this gives the file name Libreria and the section
            ' WindowMenuHerramientasOpciones. The save path builds the same pair, so what is
            ' written on close is found here on the next open.
            Dim NombreFichero As String = System.IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim NombreSeccion As String = MethodBase.GetCurrentMethod().DeclaringType.Name

            Using Oini As New IniFile(NombreFichero)
                ' A missing key or a saved Width of 0 counts as no saved data, so the XAML size of
                ' 450 by 300 is kept.
                If Oini.GetDouble(NombreSeccion, "Width", 0) > 0 Then
                    ' When the window is centred on its owner the saved Left and Top are not
                    ' applied, so WPF's centring wins while the saved size still applies.
                    If Not Me.WindowStartupLocation = Windows.WindowStartupLocation.CenterOwner Then
                        Me.Left = Oini.GetDouble(NombreSeccion, "Left", 0)
                        Me.Top = Oini.GetDouble(NombreSeccion, "Top", 0)
                    End If
                    Me.Width = Oini.GetDouble(NombreSeccion, "Width", 0)
                    Me.Height = Oini.GetDouble(NombreSeccion, "Height", 0)
                End If
                Me.Topmost = Oini.GetBoolean(NombreSeccion, "Topmost", False)
                ' The stored integer maps to the enum as 0 Normal, 1 Minimized and 2 Maximized. A
                ' window closed while minimized was saved as 1 and is reopened as Normal by the
                ' next line.
                Me.WindowState = CType(Oini.GetInt32(NombreSeccion, "WindowState", 0), WindowState)
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal

            End Using

        Catch ex As Exception
            Using sw As New StringWriter()
                sw.WriteLine("---")
                sw.WriteLine("Ocurrió durante el proceso de Lectura de datos de 'INI' ")
                sw.WriteLine(ex.Message)
                sw.WriteLine(" /Eof")
                sw.Flush()
                ' The wrapped exception propagates out of the Initialized handler to the code that
                ' creates the window.
                Throw New Exception(sw.ToString, ex)
            End Using

        End Try

    End Sub

    Private Sub GuardarDatosVentanaEnIni()

        Try
            Dim NombreFichero As String = System.IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim NombreSeccion As String = MethodBase.GetCurrentMethod().DeclaringType.Name

            Using Oini As New IniFile(NombreFichero)
                ' Only in the Normal state do the live bounds equal the restorable size. When
                ' maximized, RestoreBounds gives the normal-state rectangle, so a dialog maximized
                ' from a 450-wide size saves Width 450 rather than the screen width, plus
                ' WindowState 2.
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
                Oini.WriteValue(NombreSeccion, "WindowState", CInt(Me.WindowState).ToString)

                Oini.Flush()
            End Using

        Catch ex As Exception
            Using sw As StringWriter = New StringWriter()
                sw.WriteLine("---")
                sw.WriteLine("Ocurrió durante el proceso de escritura de datos de 'INI' ")
                sw.WriteLine(ex.Message)
                sw.WriteLine(" /Eof")
                sw.Flush()
                Throw New Exception(sw.ToString, ex)
            End Using

        End Try

    End Sub

    '''<summary>
    '''BotonAceptarCommandBinding_Executed
    '''</summary>
    Private Sub BotonAceptarCommandBinding_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' DialogResult is the value ShowDialog hands back to the caller; Closing still runs, so
        ' the layout is saved on accept as well as on cancel.
        Me.DialogResult = True
        Close()
    End Sub

    '''<summary>
    '''BotonAceptarCommandBinding_PuedeEjecutar
    '''</summary>
    Private Sub BotonAceptarCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        ' Always True, so the accept command is never disabled; the cancel command below behaves
        ' the same.
        e.CanExecute = True
    End Sub


    '''<summary>
    '''BotonCancelarCommandBinding_Executed
    '''</summary>
    Private Sub BotonCancelarCommandBinding_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Me.DialogResult = False
        Close()
    End Sub

    '''<summary>
    '''BotonCancelarCommandBinding_PuedeEjecutar
    '''</summary>
    Private Sub BotonCancelarCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

End Class
