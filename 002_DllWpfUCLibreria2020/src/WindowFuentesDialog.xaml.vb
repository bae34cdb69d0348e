' A WPF font-picker dialog that fills list boxes with the installed font families, three font
' styles and ten weights, and restyles a sample text box on every selection change. The Z
' properties connect callers to the dialog: their setters select list entries, which restyle the
' sample through the SelectionChanged handlers, and their getters read the sample back. Window
' position, size, topmost flag and state are read from an INI file when the window initializes and
' are written back when it closes. The Aceptar and Cancelar buttons set DialogResult and close the
' window.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Controls
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini
Imports Dll_Wpf_UC_Libreria_2020.Util.Lanzar

Public Class WindowFuentesDialog

    Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        CargaListBox_Fuentes()

    End Sub

    ''' <summary>
    ''' Each default selection set here raises SelectionChanged, so the sample text box starts with
    ''' Courier New (when installed), Normal style and Normal weight.
    ''' </summary>
    Private Sub CargaListBox_Fuentes()

        ListBox_Fuentes.Items.Clear()
        For Each fontFamily As FontFamily In Fonts.SystemFontFamilies
            ListBox_Fuentes.Items.Add(fontFamily)
        Next
        ' Selects Courier New if it is installed. Otherwise nothing is selected and nothing is
        ' scrolled into view.
        ListBox_Fuentes.SelectedItem = New FontFamily("Courier New")
        ' When Courier New is not installed, SelectedIndex is -1, and GetItemAt(-1) would throw,
        ' so this guard is required.
        If ListBox_Fuentes.SelectedIndex >= 0 Then ListBox_Fuentes.ScrollIntoView(ListBox_Fuentes.Items.GetItemAt(ListBox_Fuentes.SelectedIndex))

        ' Maximizo ListBox_FontStyle
        ListBox_FontStyle.Items.Clear()
        ' Only these three styles are listed, so ZFontStyle can only match one of them.
        ListBox_FontStyle.Items.Add(FontStyles.Normal)
        ListBox_FontStyle.Items.Add(FontStyles.Italic)
        ListBox_FontStyle.Items.Add(FontStyles.Oblique)
        ListBox_FontStyle.SelectedItem = FontStyles.Normal
        ' Normal was just added at index 0, so SelectedIndex is valid here and GetItemAt cannot
        ' fail.
        ListBox_FontStyle.ScrollIntoView(ListBox_FontStyle.Items.GetItemAt(ListBox_FontStyle.SelectedIndex))

        'maximizo ListBox_FontWeights
        ListBox_FontWeight.Items.Clear()
        ' The ten weights are added from thinnest to heaviest, and that order is the order shown
        ' to the user.
        ListBox_FontWeight.Items.Add(FontWeights.Thin)
        ListBox_FontWeight.Items.Add(FontWeights.ExtraLight)
        ListBox_FontWeight.Items.Add(FontWeights.Light)
        ListBox_FontWeight.Items.Add(FontWeights.Normal)
        ListBox_FontWeight.Items.Add(FontWeights.Medium)
        ListBox_FontWeight.Items.Add(FontWeights.DemiBold)
        ListBox_FontWeight.Items.Add(FontWeights.Bold)
        ListBox_FontWeight.Items.Add(FontWeights.ExtraBold)
        ListBox_FontWeight.Items.Add(FontWeights.Black)
        ListBox_FontWeight.Items.Add(FontWeights.ExtraBlack)
        ListBox_FontWeight.SelectedItem = FontWeights.Normal
        ' Normal is the fourth item added (index 3), so the index passed to GetItemAt is always
        ' valid.
        ListBox_FontWeight.ScrollIntoView(ListBox_FontWeight.Items.GetItemAt(ListBox_FontWeight.SelectedIndex))

    End Sub

    ''' <summary>
    ''' Restores the saved window geometry and state before the dialog is displayed.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        'Acciones a ejecutar durante la inicialización del objeto  

        'Inicializacion de los campos del formulario
        InicializacionCamposFormulario()

        'I N I   F I L E
        'Acciones para leer los datos de la ventana del fichero INI
        LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Both buttons call Close, so the geometry is saved whether the dialog is accepted or
    ''' cancelled.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        'Acciones a ejecutar al cerrar el formulario
        GuardarDatosVentanaEnIni()
    End Sub

    Private Sub InicializacionCamposFormulario()
        'Inicializacion de los campos del formulario
    End Sub

    Private Sub LeerDatosVentanaDeIni()
        Try

            ' The INI object is opened with the module file name minus its extension (a module
            ' named Lib.dll gives Lib). The class name is the first argument of every read and
            ' write, followed by value names such as Left, Top, Width and Height.
            Dim nombreSeccion As String = System.IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim nombreClave As String = MethodBase.GetCurrentMethod().DeclaringType.Name
            Using objIniFile As New IniFile(nombreSeccion)

                ' A saved Width greater than 0 is the only sign that data exists, wherever the
                ' window was last saved.
                If objIniFile.GetDouble(nombreClave, "Width", 0.0) > 0 Then
                    ' Left and Top are not restored when the window is centered on its owner, so
                    ' the saved position does not override that centering.
                    If Not (WindowStartupLocation = Windows.WindowStartupLocation.CenterOwner) Then
                        Me.Left = objIniFile.GetDouble(nombreClave, "Left", 0.0)
                        Me.Top = objIniFile.GetDouble(nombreClave, "Top", 0.0)
                    End If
                    Me.Width = objIniFile.GetDouble(nombreClave, "Width", 0.0)
                    Me.Height = objIniFile.GetDouble(nombreClave, "Height", 0.0)

                End If

                Me.Topmost = objIniFile.GetBoolean(nombreClave, "Topmost", False)
                ' The stored integer is cast straight to WindowState: 0 is Normal, 1 is Minimized
                ' and 2 is Maximized. A missing value gives the default 0, which is Normal.
                Me.WindowState = CType(objIniFile.GetInt32(nombreClave, "WindowState", 0), WindowState)
                ' A saved Minimized state is turned into Normal so the dialog never reopens
                ' minimized.
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal

            End Using
        Catch ex As Exception
            ' Any failure while reading, including a missing or malformed INI value, only produces
            ' this message box. Values already applied stay in place and the rest keep their
            ' defaults.
            Dim errorMsg As String = "Error"
            Dim errorText As String
            Dim botones As MessageBoxButton
            Dim icono As MessageBoxImage
            Dim resultadoDefecto As MessageBoxResult
            Dim opciones As MessageBoxOptions
            Dim resp As MessageBoxResult
            Using sw As New StringWriter
                ' GetCurrentMethod called inside the Catch still refers to this method, so the
                ' header reads module>class>method.
                sw.WriteLine("ERROR EN: >{0}>{1}>{2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                sw.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                sw.WriteLine("Error no previsto.")
                sw.WriteLine("Ocurrió durante el proceso de LECTURA de datos de 'INI' ")
                sw.WriteLine("En principio, se puede ignorar este error ")
                sw.WriteLine("Mensaje de error del sistema:")
                sw.WriteLine("[{0}]", ex.Message)
                sw.WriteLine("/Eof")
                sw.Flush()
                errorText = sw.ToString
            End Using
            botones = MessageBoxButton.OK
            icono = MessageBoxImage.Error
            resultadoDefecto = MessageBoxResult.OK
            opciones = MessageBoxOptions.None
            resp = MessageBox.Show(errorText, errorMsg, botones, icono, resultadoDefecto, opciones)
        End Try
    End Sub

    Private Sub GuardarDatosVentanaEnIni()

        Try


            Dim nombreSeccion As String = System.IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim nombreClave As String = MethodBase.GetCurrentMethod().DeclaringType.Name
            Using objIniFile As New IniFile(nombreSeccion)

                ' Outside the Normal state, RestoreBounds holds the normal-state geometry, so a
                ' maximized window does not save the screen size as its Width and Height.
                If Me.WindowState = WindowState.Normal Then
                    objIniFile.WriteValue(nombreClave, "Left", Me.Left)
                    objIniFile.WriteValue(nombreClave, "Top", Me.Top)
                    objIniFile.WriteValue(nombreClave, "Width", Me.Width)
                    objIniFile.WriteValue(nombreClave, "Height", Me.Height)
                Else
                    objIniFile.WriteValue(nombreClave, "Left", Me.RestoreBounds.Left)
                    objIniFile.WriteValue(nombreClave, "Top", Me.RestoreBounds.Top)
                    objIniFile.WriteValue(nombreClave, "Width", Me.RestoreBounds.Width)
                    objIniFile.WriteValue(nombreClave, "Height", Me.RestoreBounds.Height)
                End If
                objIniFile.WriteValue(nombreClave, "Topmost", Me.Topmost)
                ' The state is saved as integer text (Maximized becomes "2"), which matches the
                ' GetInt32 read in LeerDatosVentanaDeIni.
                objIniFile.WriteValue(nombreClave, "WindowState", CInt(Me.WindowState).ToString)

                objIniFile.Flush()

            End Using
        Catch ex As Exception
            ' This is the same report as the read path, except that the text names the writing
            ' step.
            Dim errorMsg As String = "Error"
            Dim errorText As String
            Dim botones As MessageBoxButton
            Dim icono As MessageBoxImage
            Dim resultadoDefecto As MessageBoxResult
            Dim opciones As MessageBoxOptions
            Dim resp As MessageBoxResult
            Using sw As New StringWriter
                sw.WriteLine("ERROR EN: >{0}>{1}>{2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                sw.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                sw.WriteLine("Error no previsto.")
                sw.WriteLine("Ocurrió durante el proceso de ESCRITURA de datos de 'INI' ")
                sw.WriteLine("En principio, se puede ignorar este error ")
                sw.WriteLine("Mensaje de error del sistema:")
                sw.WriteLine("[{0}]", ex.Message)
                sw.WriteLine("/Eof")
                sw.Flush()
                errorText = sw.ToString
            End Using
            botones = MessageBoxButton.OK
            icono = MessageBoxImage.Error
            resultadoDefecto = MessageBoxResult.OK
            opciones = MessageBoxOptions.None
            resp = MessageBox.Show(errorText, errorMsg, botones, icono, resultadoDefecto, opciones)
        End Try

    End Sub

    ''' <summary>
    ''' A True DialogResult is the value ShowDialog returns, and it tells the caller the Z
    ''' properties hold the accepted choice.
    ''' </summary>
    Private Sub ButtonAceptar_Click(sender As Object, e As RoutedEventArgs)
        Me.DialogResult = True
        Me.Close()
    End Sub

    Private Sub ButtonCancelar_Click(sender As Object, e As RoutedEventArgs)
        'Devuelve el control a la aplicación.
        'Además de cerrar la ventana retorna el valor de "DialogResult = False".
        Me.DialogResult = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' The defaults go through the Z setters, so the lists change selection and the handlers
    ''' restyle the sample. A size of 12 selects the first size entry whose value is 12 or more.
    ''' </summary>
    Private Sub ButtonValorPorDefecto_Click(sender As Object, e As RoutedEventArgs)
        Me.ZFontFamily = New FontFamily("Segoe UI")
        Me.ZFontStyle = FontStyles.Normal
        Me.ZFontWeight = FontWeights.Normal
        Me.ZFontSize = 12.0
    End Sub

    ''' <summary>
    ''' The help text is built in a StringWriter and handed to WpfLanzarNotepad.MostarTextoToNotePad
    ''' as one string.
    ''' </summary>
    Private Sub MenuAyudaAyuda_Click(sender As Object, e As RoutedEventArgs)
        Using sw As New StringWriter
            sw.WriteLine("")
            sw.WriteLine(" '   ----------------------- ")
            sw.WriteLine(" '   [Ayuda para el usuario] ")
            sw.WriteLine(" '   ----------------------- ")
            sw.WriteLine(" ' ")
            sw.WriteLine(" ' Esta ventana de dialogo, permite cambiar la fuente y sus valores ")
            sw.WriteLine(" ' asociados (tamaño, grosor, estilos) de un TextBox.")
            sw.WriteLine(" ' ")
            sw.WriteLine(" ' Para ello, cuando se instancia se muestran (en el dialogo) los valores ")
            sw.WriteLine(" ' iniciales del TextBox. Después se pueden modificar, y por último,")
            sw.WriteLine(" ' al pulsar [Aceptar], los valores seleccionados, se mueven al TextBox inicial")
            sw.WriteLine(" ' ")
            sw.WriteLine(" ' /Eof ")

            sw.Flush()

            WpfLanzarNotepad.MostarTextoToNotePad(sw.ToString)

        End Using
    End Sub

#Region "PLox y Fxs para Referencias"

    ''' <summary>
    ''' The getter returns the sample text box's family, which the list handler last set, not the
    ''' list item itself.
    ''' </summary>
    Public Property ZFontFamily() As System.Windows.Media.FontFamily
        Get
            Return TextBoxMuestra.FontFamily
        End Get
        Set(ByVal value As System.Windows.Media.FontFamily)
            ' A fresh FontFamily built from the name is compared by equality with the system
            ' families. A family that is not among them is added to the list so it can be selected.
            Dim familia As New FontFamily(value.ToString)
            ' If value is Nothing, value.ToString throws before this check. A family not found in
            ' the list is appended as the caller's own object, so that object becomes the
            ' selection.
            If Not ListBox_Fuentes.Items.Contains(familia) Then
                ListBox_Fuentes.Items.Add(value)
                familia = value
            End If
            ListBox_Fuentes.SelectedItem = familia
            ' After a possible Add, the selection always exists in the list, so SelectedIndex is
            ' at least 0 here.
            ListBox_Fuentes.ScrollIntoView(ListBox_Fuentes.Items.GetItemAt(ListBox_Fuentes.SelectedIndex))
        End Set
    End Property

    Public Property ZFontStyle() As System.Windows.FontStyle
        Get
            Return TextBoxMuestra.FontStyle
        End Get
        Set(ByVal value As System.Windows.FontStyle)
            ' FontStyle is compared by value against the three listed styles. The sample changes
            ' only if a different item actually becomes selected.
            ListBox_FontStyle.SelectedItem = value
            ListBox_FontStyle.ScrollIntoView(ListBox_FontStyle.Items.GetItemAt(ListBox_FontStyle.SelectedIndex))
        End Set
    End Property

    Public Property ZFontWeight() As FontWeight
        Get
            Return TextBoxMuestra.FontWeight
        End Get
        Set(ByVal value As System.Windows.FontWeight)
            ' Only the ten weights added in CargaListBox_Fuentes can be matched here.
            ListBox_FontWeight.SelectedItem = value
            ListBox_FontWeight.ScrollIntoView(ListBox_FontWeight.Items.GetItemAt(ListBox_FontWeight.SelectedIndex))
        End Set
    End Property

    Public Property ZFontSize() As Double
        Get
            Return TextBoxMuestra.FontSize
        End Get
        Set(ByVal value As Double)
            ' Selects the first item, in list order, whose numeric Content is at least value. With
            ' items 10, 12 and 14, a value of 11 selects 12.
            Dim elementoEncontrado As Boolean = False
            For Each valorListBox As Object In ListBox_Tamaño.Items
                ' Every entry of ListBox_Tamaño must be a ListBoxItem whose Content converts to
                ' Double; otherwise the cast throws.
                Dim itemListBox As ListBoxItem = CType(valorListBox, ListBoxItem)
                Dim valorTamañoPropuesto As Double = CDbl(itemListBox.Content)
                If valorTamañoPropuesto >= value Then
                    itemListBox.IsSelected = True
                    elementoEncontrado = True
                    Exit For
                End If
            Next
            'Establecemos uno por defecto
            If elementoEncontrado = False Then
                ' When no entry is large enough, the second entry (index 1) is chosen, which
                ' requires the list to have at least two items.
                ListBox_Tamaño.SelectedIndex = 1
            End If
            ListBox_Tamaño.ScrollIntoView(ListBox_Tamaño.Items.GetItemAt(ListBox_Tamaño.SelectedIndex))
        End Set
    End Property

#End Region

#Region "Eventos"

    ''' <summary>
    ''' The null checks skip events raised before the named elements exist, such as selections made
    ''' while the XAML is still loading.
    ''' </summary>
    Private Sub ListBox_Fuentes_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If TextBoxMuestra Is Nothing Then Exit Sub
        If TextBoxFuentes Is Nothing Then Exit Sub
        Dim listBox As ListBox = CType(sender, ListBox)
        Dim fontFamily As FontFamily = CType(listBox.SelectedItem, FontFamily)
        ' The sample gets a new FontFamily rebuilt from the name, while TextBoxFuentes shows the
        ' family's Source and is drawn in the selected family itself.
        TextBoxMuestra.FontFamily = New FontFamily(fontFamily.ToString)
        TextBoxFuentes.Text = fontFamily.Source
        TextBoxFuentes.FontFamily = CType(listBox.SelectedItem, FontFamily)
    End Sub

    Private Sub ListBox_FontStyle_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        If TextBoxMuestra Is Nothing Then Exit Sub
        If TextBoxFontStyle Is Nothing Then Exit Sub

        Dim listBox As ListBox = CType(sender, ListBox)
        'DESIMPLIFICAMOS ESTO:
        Dim fontStyleParm As Object = listBox.SelectedItem
        ' When nothing is selected, VB's Nothing gives the FontStyle structure's default value
        ' instead of failing the cast.
        Dim fontStyle As FontStyle = If(fontStyleParm Is Nothing, Nothing, CType(fontStyleParm, FontStyle))
        'FIN: DESIMPLIFICAMOS ESTO:
        Dim fontStyleString As String = fontStyle.ToString
        TextBoxMuestra.FontStyle = fontStyle
        TextBoxFontStyle.Text = fontStyle.ToString
    End Sub

    Private Sub ListBox_FontWeight_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        If TextBoxMuestra Is Nothing Then Exit Sub
        If TextBoxFontWeight Is Nothing Then Exit Sub

        Dim listBox As ListBox = CType(sender, ListBox)
        'DESIMPLIFICAMOS ESTO:
        Dim fontWeightParm As Object = listBox.SelectedItem
        ' The same Nothing-to-default conversion as the style handler, applied to the FontWeight
        ' structure.
        Dim fontWeight As FontWeight = If(fontWeightParm Is Nothing, Nothing, CType(fontWeightParm, FontWeight))
        'FIN: DESIMPLIFICAMOS ESTO:
        Dim fontWeightString As String = fontWeight.ToString
        TextBoxMuestra.FontWeight = fontWeight
        TextBoxFontWeight.Text = fontWeight.ToString
    End Sub

    Private Sub ListBox_Tamaño_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If TextBoxMuestra Is Nothing Then Exit Sub
        If TextBoxTamaño Is Nothing Then Exit Sub
        Dim listBox As ListBox = CType(sender, ListBox)
        ' The selected item must be a ListBoxItem whose Content is numeric text. Only the sample's
        ' size changes here; no text box is updated.
        Dim listBoxItem As ListBoxItem = CType(listBox.SelectedItem, ListBoxItem)
        Dim strTamaño As String = CStr(listBoxItem.Content)
        ' Double.Parse uses the current culture, so text like "10.5" is read according to the
        ' system's decimal separator.
        Dim valorTamaño As Double = Double.Parse(strTamaño)
        TextBoxMuestra.FontSize = valorTamaño

    End Sub

#End Region

End Class
