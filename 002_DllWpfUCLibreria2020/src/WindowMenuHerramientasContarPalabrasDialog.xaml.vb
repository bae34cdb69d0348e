' Shows word-count statistics for a text in a WPF dialog, and keeps the dialog's size, position,
' topmost flag and state between runs in an INI file. Initialization reads the window values from
' the INI file and closing writes them back. Both steps use the same file name, the module name
' without extension, and the same section, this class's name. Callers fill the dialog through
' either public overload. The String overload wraps the text in an unshown TextBox and forwards it
' to the TextBox overload, which computes the counts and writes them into the window's named text
' boxes.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Windows.Controls
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini

Public Class WindowMenuHerramientasContarPalabrasDialog
    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    ''' <summary>
    ''' Runs on Initialized, before the window is first shown, so the restored size, position and
    ''' state apply to its first display.
    ''' </summary>
    Private Sub MainWindow_Initialized(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Initialized
        InicializacionCamposFormulario()
        LeerDatosVentanaDeIni()
    End Sub

    Private Sub MainWindow_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        GuardarDatosVentanaEnIni()
    End Sub

    Private Sub InicializacionCamposFormulario()

    End Sub

    Private Sub LeerDatosVentanaDeIni()
        Try
            Dim NombrePrograma As String = IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim NombreGrupoReferenciado As String = MethodBase.GetCurrentMethod().DeclaringType.Name
            Using archivoINI As New IniFile(NombrePrograma)
                ' A saved Width above zero is the sign that data exists, wherever the window was
                ' placed. A first run keeps its XAML size and position.
                If archivoINI.GetDouble(NombreGrupoReferenciado, "Width", 0) > 0 Then
                    ' With CenterOwner, WPF places the window relative to its owner, so saved Left
                    ' and Top are skipped and only the size is restored.
                    If WindowStartupLocation <> WindowStartupLocation.CenterOwner Then
                        Left = archivoINI.GetDouble(NombreGrupoReferenciado, "Left", 0)
                        Top = archivoINI.GetDouble(NombreGrupoReferenciado, "Top", 0)
                    End If
                    Width = archivoINI.GetDouble(NombreGrupoReferenciado, "Width", 0)
                    Height = archivoINI.GetDouble(NombreGrupoReferenciado, "Height", 0)
                End If

                ' Topmost and state are read even on a first run, where the defaults give False
                ' and 0, which is WindowState.Normal.
                Topmost = archivoINI.GetBoolean(NombreGrupoReferenciado, "Topmost", False)
                ' The stored integer maps onto the WindowState enum, where 0 is Normal, 1 is
                ' Minimized and 2 is Maximized.
                WindowState = archivoINI.GetInt32(NombreGrupoReferenciado, "WindowState", 0)
                ' A window saved while minimized reopens as Normal, so it is not hidden from view
                ' when it opens.
                If WindowState = WindowState.Minimized Then WindowState = WindowState.Normal
            End Using

        Catch ex As Exception
            Dim mensaje As String
            Using MiStrWriter As New StringWriter
                MiStrWriter.WriteLine("ERROR EN: >{0}>{1}>{2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                MiStrWriter.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                MiStrWriter.WriteLine("Error no previsto.")
                MiStrWriter.WriteLine("Ocurrió durante el proceso de LECTURA de datos de 'INI' ")
                MiStrWriter.WriteLine("En principio, se puede ignorar este error ")
                MiStrWriter.WriteLine("Mensaje de error del sistema:")
                MiStrWriter.WriteLine("[{0}]", ex.Message)
                MiStrWriter.WriteLine("/Eof")
                MiStrWriter.Flush()
                mensaje = MiStrWriter.ToString
            End Using

            ' The error is only reported. The method then returns normally, so the window still
            ' opens with whatever values were applied before the failure.
            Dim resp As MessageBoxResult = MessageBox.Show(mensaje, "Error", MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
        End Try
    End Sub

    ''' <summary>
    ''' Called from Closing, so each close overwrites the section read by LeerDatosVentanaDeIni.
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()

        Try
            Dim NombrePrograma As String = IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim NombreGrupoReferenciado As String = MethodBase.GetCurrentMethod().DeclaringType.Name
            Using archivoINI As New IniFile(NombrePrograma)
                ' When maximized or minimized, Left, Top, Width and Height describe that state.
                ' RestoreBounds gives the Normal-state rectangle, so a maximized window reopens
                ' maximized but un-maximizes to its earlier normal size.
                If WindowState = WindowState.Normal Then
                    archivoINI.WriteValue(NombreGrupoReferenciado, "Left", Left)
                    archivoINI.WriteValue(NombreGrupoReferenciado, "Top", Top)
                    archivoINI.WriteValue(NombreGrupoReferenciado, "Width", Width)
                    archivoINI.WriteValue(NombreGrupoReferenciado, "Height", Height)
                Else
                    archivoINI.WriteValue(NombreGrupoReferenciado, "Left", RestoreBounds.Left)
                    archivoINI.WriteValue(NombreGrupoReferenciado, "Top", RestoreBounds.Top)
                    archivoINI.WriteValue(NombreGrupoReferenciado, "Width", RestoreBounds.Width)
                    archivoINI.WriteValue(NombreGrupoReferenciado, "Height", RestoreBounds.Height)
                End If

                archivoINI.WriteValue(NombreGrupoReferenciado, "Topmost", Topmost)
                ' Stored as integer text so that GetInt32 can read it back on the next open.
                archivoINI.WriteValue(NombreGrupoReferenciado, "WindowState", CInt(WindowState).ToString())

                ' Flushes before the Using block disposes the file, so the values are written
                ' while the window is closing.
                archivoINI.Flush()
            End Using

        Catch ex As Exception
            ' The exception is swallowed and Closing is not cancelled, so the window still closes
            ' even when saving fails.
            Dim mensaje As String
            Using MiStrWriter As New StringWriter
                MiStrWriter.WriteLine("ERROR EN: >{0}>{1}>{2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                MiStrWriter.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                MiStrWriter.WriteLine("Error no previsto.")
                MiStrWriter.WriteLine("Ocurrió durante el proceso de ESCRITURA de datos de 'INI' ")
                MiStrWriter.WriteLine("En principio, se puede ignorar este error ")
                MiStrWriter.WriteLine("Mensaje de error del sistema:")
                MiStrWriter.WriteLine("[{0}]", ex.Message)
                MiStrWriter.WriteLine("/Eof")
                MiStrWriter.Flush()
                mensaje = MiStrWriter.ToString
            End Using
            Dim resp As MessageBoxResult = MessageBox.Show(mensaje, "Error", MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
        End Try
    End Sub

    ''' <summary>
    ''' Closing raises the Closing event, which saves the window values before the dialog goes away.
    ''' </summary>
    Private Sub ButtonAceptar_Click(sender As Object, e As RoutedEventArgs)
        Close()
        Return

    End Sub

    ''' <summary>
    ''' Leaves the display unchanged if any target box has not been created, and otherwise derives
    ''' six counts from the text of the given TextBox.
    ''' </summary>
    Public Sub ZAccionMenuHerramientasContarPalabras(ByVal paramTextoBoxParaAnalizar As TextBox)

        If TextBoxPáginas Is Nothing Then Return
        If TextBoxPalabras Is Nothing Then Return
        If TextBoxCaracteresConEspacios Is Nothing Then Return
        If TextBoxCaracteresSinEspacios Is Nothing Then Return
        If TextBoxParrafos Is Nothing Then Return
        If TextBoxLineas Is Nothing Then Return

        ' Length counts every character, including spaces, tabs and line breaks, so each CR LF
        ' pair adds 2.
        Dim CaracteresConEspacios As Integer = paramTextoBoxParaAnalizar.Text.Length

        Dim miArrDeCaracteres() As Char = {" "c, ","c, "."c}
        Dim miArrDeFinDeLinea() As String = {Environment.NewLine}

        ' Counts runs of letters, digits and underscores, so "don't-stop 42" gives don, t, stop
        ' and 42, which is 4 words.
        Dim mcArrPalabras As MatchCollection = Regex.Matches(paramTextoBoxParaAnalizar.Text, "[\w]+")
        Dim Palabras As Integer = mcArrPalabras.Count


        ' Empty pieces are dropped, so "a" CR LF CR LF "b" gives 2 paragraphs. A line holding only
        ' spaces still counts as one.
        Dim miArrParrafos() As String = paramTextoBoxParaAnalizar.Text.Split(miArrDeFinDeLinea, StringSplitOptions.RemoveEmptyEntries)
        Dim Parrafos As Integer = miArrParrafos.Length

        ' The \s pattern matches spaces, tabs, CR and LF. For "a b" CR LF "c", the length is 6 and
        ' there are 3 whitespace matches, which leaves 3.
        Dim mcArrCaracteresSinEspacios As MatchCollection = Regex.Matches(paramTextoBoxParaAnalizar.Text, "[\s]")
        Dim CaracteresSinEspacios As Integer = CaracteresConEspacios - mcArrCaracteresSinEspacios.Count

        ' LineCount depends on layout. The temporary TextBox from the String overload is never
        ' shown, so WPF reports -1 for it, and its lines are then counted by their line breaks.
        Dim Lineas As Integer = paramTextoBoxParaAnalizar.LineCount
        ' Empty pieces are kept here, so a text ending in CR LF has one more line than it has
        ' visible rows, and an empty text gives 1.
        If Lineas < 0 Then Lineas = paramTextoBoxParaAnalizar.Text.Split(miArrDeFinDeLinea, StringSplitOptions.None).Length

        ' No page calculation is made, so Pages always shows 0.
        Dim Paginas As Integer
        Paginas = 0

        TextBoxPáginas.Text = String.Format("{0}", Paginas)
        TextBoxPalabras.Text = String.Format("{0}", Palabras)
        TextBoxCaracteresConEspacios.Text = String.Format("{0}", CaracteresConEspacios)

        TextBoxCaracteresSinEspacios.Text = String.Format("{0}", CaracteresSinEspacios)
        TextBoxParrafos.Text = String.Format("{0}", Parrafos)
        TextBoxLineas.Text = String.Format("{0}", Lineas)


    End Sub

    ''' <summary>
    ''' Null, empty or whitespace-only text returns at once, so the values from the previous count
    ''' stay on screen.
    ''' </summary>
    Public Sub ZAccionMenuHerramientasContarPalabras(ByVal paramTextoParaAnalizar As String)

        If String.IsNullOrWhiteSpace(paramTextoParaAnalizar) Then Return

        Dim miTextBoxTemporal As TextBox = New TextBox With {.Text = paramTextoParaAnalizar}
        ZAccionMenuHerramientasContarPalabras(miTextBoxTemporal)

    End Sub

End Class
