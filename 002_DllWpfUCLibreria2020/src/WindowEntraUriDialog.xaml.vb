' Backs a WPF dialog in which the user enters an exit address and an arrival address, picks
' Absoluta or Relativa in a combo box, and generates a URI into a text box through
' Util.UtilUnaUri.MakeRelativa. Window bounds, Topmost and state are read from an INI file on
' Initialized and written back on Closing. Two change flags are set by the address controls'
' ZTextChanged events and cleared by the Generar command, and they keep Aceptar disabled until the
' URI is regenerated after an edit. Form contents move to and from UnaUriVO objects for XML
' open/save and for clipboard copy/paste under a custom data format.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Input
Imports Dll_Wpf_UC_Libreria_2020.LayerModelo
Imports Dll_Wpf_UC_Libreria_2020.Util
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini

Public Class WindowEntraUriDialog

    ''' <summary>
    ''' Set by the exit control's ZTextChanged and cleared by Generar; while either flag is True,
    ''' AceptarCommandBinding_CanExecute disables Aceptar, so a URI generated from older text cannot
    ''' be accepted.
    ''' </summary>
    Private campoTxtDireccionSalidaChanged As Boolean
    ''' <summary>
    ''' Same role for the arrival control; ProcesoComboSeleccionChanged also sets it to True on a
    ''' switch to Absoluta, which forces a new Generar after the mode change.
    ''' </summary>
    Private campoTxtDireccionLlegadaChanged As Boolean

#Region "Eventos Ventana"

    ''' <summary>
    ''' Fields are prepared before the INI is read, so any saved bounds and state applied by
    ''' LeerDatosVentanaDeIni are the last to touch the window.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        Me.InicializacionCamposFormulario()
        Me.LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Runs on every close, including through Aceptar and Cancelar, so the bounds are stored
    ''' whichever button ends the dialog.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Me.GuardarDatosVentanaEnIni()
    End Sub

    Private Sub InicializacionCamposFormulario()
    End Sub

    ''' <summary>
    ''' The INI file is named after the running module without its extension, and the section after
    ''' the declaring type, so every instance of this dialog shares one section. Any exception is
    ''' only shown in a message box and is not rethrown, so the window still opens with its XAML
    ''' defaults.
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()
        Try
            Dim nombreFichero As String = Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim seccion As String = MethodBase.GetCurrentMethod().DeclaringType.Name

            Using ini As New IniFile(nombreFichero)
                ' A saved Width above 0 is the only sign that bounds exist, wherever the window
                ' was placed.
                If ini.GetDouble(seccion, "Width", 0.0) > 0.0 Then
                    ' When the window is centred on its owner, the saved Left/Top are skipped so
                    ' the owner-relative placement is kept; only the size is restored.
                    If Not (Me.WindowStartupLocation = System.Windows.WindowStartupLocation.CenterOwner) Then
                        Me.Left = ini.GetDouble(seccion, "Left", 0.0)
                        Me.Top = ini.GetDouble(seccion, "Top", 0.0)
                    End If
                    Me.Width = ini.GetDouble(seccion, "Width", 0.0)
                    Me.Height = ini.GetDouble(seccion, "Height", 0.0)
                End If
                Me.Topmost = ini.GetBoolean(seccion, "Topmost", False)
                ' The state is stored as its integer value; for example, a stored 2 restores
                ' Maximized, and the Width/Height read above become the bounds it returns to.
                Me.WindowState = CType(ini.GetInt32(seccion, "WindowState", 0), System.Windows.WindowState)
                ' A dialog closed while minimized would otherwise reopen minimized; it is brought
                ' back as Normal instead.
                If Me.WindowState = System.Windows.WindowState.Minimized Then Me.WindowState = System.Windows.WindowState.Normal
            End Using
        Catch ex As Exception
            Dim titulo As String = "Error"
            Dim mensaje As String
            Dim botones As MessageBoxButton
            Dim icono As MessageBoxImage
            Dim resultadoDefecto As MessageBoxResult
            Dim opciones As MessageBoxOptions
            Dim resultado As MessageBoxResult

            Using sw As New StringWriter()
                sw.WriteLine("ERROR EN: >{0}>{1}>{2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                sw.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime())
                sw.WriteLine("Error no previsto.")
                sw.WriteLine("Ocurrió durante el proceso de LECTURA de datos de 'INI' ")
                sw.WriteLine("En principio, se puede ignorar este error ")
                sw.WriteLine("Mensaje de error del sistema:")
                sw.WriteLine("[{0}]", ex.Message)
                sw.WriteLine("/Eof")
                sw.Flush()
                mensaje = sw.ToString()
            End Using

            botones = MessageBoxButton.OK
            icono = MessageBoxImage.Hand
            resultadoDefecto = MessageBoxResult.OK
            opciones = MessageBoxOptions.None
            resultado = MessageBox.Show(mensaje, titulo, botones, icono, resultadoDefecto, opciones)
        End Try
    End Sub

    ''' <summary>
    ''' Counterpart of LeerDatosVentanaDeIni, writing the same keys into the same section. Failures
    ''' are reported in a message box and swallowed, so closing is never blocked.
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        Try
            Dim nombreFichero As String = Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim seccion As String = MethodBase.GetCurrentMethod().DeclaringType.Name

            Using ini As New IniFile(nombreFichero)
                ' Outside the Normal state, Left/Top/Width/Height describe the maximized or
                ' minimized window, so RestoreBounds is saved instead; this keeps the normal-size
                ' rectangle for the next open.
                If Me.WindowState = System.Windows.WindowState.Normal Then
                    ini.WriteValue(seccion, "Left", Me.Left)
                    ini.WriteValue(seccion, "Top", Me.Top)
                    ini.WriteValue(seccion, "Width", Me.Width)
                    ini.WriteValue(seccion, "Height", Me.Height)
                Else
                    ini.WriteValue(seccion, "Left", Me.RestoreBounds.Left)
                    ini.WriteValue(seccion, "Top", Me.RestoreBounds.Top)
                    ini.WriteValue(seccion, "Width", Me.RestoreBounds.Width)
                    ini.WriteValue(seccion, "Height", Me.RestoreBounds.Height)
                End If
                ini.WriteValue(seccion, "Topmost", Me.Topmost)
                ' Written as an invariant-culture integer string so that GetInt32 in
                ' LeerDatosVentanaDeIni reads it back regardless of the user's culture.
                ini.WriteValue(seccion, "WindowState", CInt(Me.WindowState).ToString(CultureInfo.InvariantCulture))
                ini.Flush()
            End Using
        Catch ex As Exception
            Dim titulo As String = "Error"
            Dim mensaje As String
            Dim botones As MessageBoxButton
            Dim icono As MessageBoxImage
            Dim resultadoDefecto As MessageBoxResult
            Dim opciones As MessageBoxOptions
            Dim resultado As MessageBoxResult

            Using sw As New StringWriter()
                sw.WriteLine("ERROR EN: >{0}>{1}>{2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                sw.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime())
                sw.WriteLine("Error no previsto.")
                sw.WriteLine("Ocurrió durante el proceso de ESCRITURA de datos de 'INI' ")
                sw.WriteLine("En principio, se puede ignorar este error ")
                sw.WriteLine("Mensaje de error del sistema:")
                sw.WriteLine("[{0}]", ex.Message)
                sw.WriteLine("/Eof")
                sw.Flush()
                mensaje = sw.ToString()
            End Using

            botones = MessageBoxButton.OK
            icono = MessageBoxImage.Hand
            resultadoDefecto = MessageBoxResult.OK
            opciones = MessageBoxOptions.None
            resultado = MessageBox.Show(mensaje, titulo, botones, icono, resultadoDefecto, opciones)
        End Try
    End Sub

#End Region

#Region "Mi propiedad para ver"
    ''' <summary>
    ''' Derived from the combo box text rather than stored in a field: the getter parses the
    ''' selected item as an ETipoDireccion name, and the setter selects the matching index.
    ''' </summary>
    Public Property ZTipoDireccionQueSeGenera() As Dll_Wpf_UC_Libreria_2020.LayerModelo.ETipoDireccion
        Get
            Dim lt As String = Me.ComboBoxAbsolutaRelativa.SelectedItem

            ' With nothing selected, the dialog reports Relativa.
            If lt Is Nothing Then
                Return ETipoDireccion.Relativa
            End If

            ' The item text must match a member name exactly; for example, "Relativa" parses,
            ' while any other text makes Enum.Parse throw.
            Dim err As ETipoDireccion = CType([Enum].Parse(GetType(ETipoDireccion), lt), ETipoDireccion)

            Return err
        End Get
        Set(value As Dll_Wpf_UC_Libreria_2020.LayerModelo.ETipoDireccion)
            ' Index 0 is taken for Absoluta and index 1 for every other value, so the combo's
            ' items are expected in that order.
            Dim valor As String = value.ToString().ToLower().Trim()

            If valor = "absoluta" Then
                Me.ComboBoxAbsolutaRelativa.SelectedIndex = 0
                Return
            End If

            Me.ComboBoxAbsolutaRelativa.SelectedIndex = 1
        End Set
    End Property
#End Region

#Region "PROPIEDAD ParaGuardar"

    ''' <summary>
    ''' Remembered exit address, restored into the exit control when the mode returns to Relativa.
    ''' </summary>
    Friend Property ZUltimaDireccionSalidaUsada As String = String.Empty
#End Region

#Region "Propiedades Vista"

    ''' <summary>
    ''' Reads and writes the exit control's ZText; while that control is not yet created, the getter
    ''' returns an empty string and the setter does nothing.
    ''' </summary>
    Public Property ZDireccionSalida As String
        Get

            If (Me.UcTxtDireccionSalida Is Nothing) Then
                Return String.Empty
            Else
                Return Me.UcTxtDireccionSalida.ZText
            End If

        End Get
        Set(value As String)
            If Me.UcTxtDireccionSalida Is Nothing Then
                Return
            End If

            Me.UcTxtDireccionSalida.ZText = value
            ' Only values longer than one character are remembered, so clearing the field to an
            ' empty string (as the switch to Absoluta and Reset do) leaves the last real address
            ' in ZUltimaDireccionSalidaUsada.
            If value.Length > 1 Then
                Me.ZUltimaDireccionSalidaUsada = value
            End If
        End Set
    End Property

    Public Property ZDireccionllegada As String
        Get

            If (Me.UcTxtDireccionllegada Is Nothing) Then
                Return String.Empty
            Else
                Return Me.UcTxtDireccionllegada.ZText
            End If

        End Get
        Set(value As String)
            If Me.UcTxtDireccionllegada Is Nothing Then
                Return
            End If

            Me.UcTxtDireccionllegada.ZText = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the two address properties, this one uses the plain Text of the generated-URI box.
    ''' The setter is Friend, so code outside the assembly can only read the result.
    ''' </summary>
    Public Property ZUriGenerada As String
        Get

            If (Me.UcTextBoxUriGenerada Is Nothing) Then
                Return String.Empty
            Else
                Return Me.UcTextBoxUriGenerada.Text
            End If

        End Get
        Friend Set(value As String)
            If Me.UcTextBoxUriGenerada Is Nothing Then
                Return
            End If

            Me.UcTextBoxUriGenerada.Text = value
        End Set
    End Property

#End Region

#Region "Funciones Vista"

    ''' <summary>
    ''' Marked handled so the selection change does not bubble further after the mode has been
    ''' applied.
    ''' </summary>
    Private Sub ComboBoxAbsolutaRelativa_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs)
        Me.ProcesoComboSeleccionChanged()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Parses the selected item, writes it back through ZTipoDireccionQueSeGenera so the index
    ''' matches the parsed value, then updates the exit field for that mode.
    ''' </summary>
    Private Sub ProcesoComboSeleccionChanged()

        If (Me.ComboBoxAbsolutaRelativa Is Nothing) Then
            Return
        End If

        Dim lt As String = Me.ComboBoxAbsolutaRelativa.SelectedItem

        If lt Is Nothing Then
            Return
        End If

        Dim err As ETipoDireccion = CType([Enum].Parse(GetType(ETipoDireccion), lt), ETipoDireccion)

        Me.ZTipoDireccionQueSeGenera = err

        Select Case err

            ' In Absoluta mode the exit address is saved, then emptied and hidden. Its flag is
            ' cleared after the field is emptied, and the arrival flag is raised, so only a fresh
            ' Generar re-enables Aceptar.
            Case ETipoDireccion.Absoluta
                Me.ZUltimaDireccionSalidaUsada = Me.ZDireccionSalida
                Me.ZDireccionSalida = String.Empty
                Me.GroupBoxDireccionSalida.IsEnabled = False
                Me.UcTxtDireccionSalida.Visibility = Windows.Visibility.Hidden
                Me.campoTxtDireccionSalidaChanged = False
                Me.campoTxtDireccionLlegadaChanged = True
            ' In Relativa mode the remembered exit address is put back and the group is shown
            ' again; the change flags are not touched here.
            Case ETipoDireccion.Relativa
                Me.ZDireccionSalida = Me.ZUltimaDireccionSalidaUsada
                Me.GroupBoxDireccionSalida.IsEnabled = True
                Me.UcTxtDireccionSalida.Visibility = Windows.Visibility.Visible

            ' Reached for any parsed value other than the two handled above; the exception text
            ' lists module, class, method, enumeration name and value.
            Case Else

                Using swb As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
                    swb.WriteLine()
                    swb.WriteLine(New String("-"c, 50))
                    swb.WriteLine("### ERROR ### ")
                    swb.WriteLine("Hora (UTC) = " + DateTime.UtcNow.ToString("u", CultureInfo.CurrentCulture))
                    swb.WriteLine("Nombre del ensamblado       [{0}] ", MethodBase.GetCurrentMethod().Module.Name)
                    swb.WriteLine("Nombre de la clase          [{0}] ", MethodBase.GetCurrentMethod().DeclaringType.Name)
                    swb.WriteLine("Nombre de la función        [{0}] ", MethodBase.GetCurrentMethod().Name)
                    swb.WriteLine("Nombre de la enumeración    [{0}] ", "ETipoDireccion")
                    swb.WriteLine("Valor constante enumerada   [{0}] ", err)
                    swb.WriteLine("¡¡¡ OJITO !!! Este error (normalmente) se produce  ")
                    swb.WriteLine("porque se a modificado la enumeración y no se han   ")
                    swb.WriteLine("modificado los valores en la función que la utiliza")
                    swb.WriteLine(New String("-"c, 50))
                    swb.Flush()
                    swb.Flush()

                    Throw New InvalidEnumArgumentException(swb.ToString())
                End Using
        End Select

    End Sub

    Private Sub UcTxtDireccionSalida_ZTextChanged(sender As Object, e As RoutedEventArgs) Handles UcTxtDireccionSalida.ZTextChanged
        Me.campoTxtDireccionSalidaChanged = True
    End Sub

    Private Sub UcTxtDireccionllegada_ZTextChanged(sender As Object, e As RoutedEventArgs) Handles UcTxtDireccionllegada.ZTextChanged
        Me.campoTxtDireccionLlegadaChanged = True
    End Sub

    ''' <summary>
    ''' Nuevo clears both addresses and the generated URI through Reset.
    ''' </summary>
    Private Sub NewCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.Reset()
        e.Handled = True
    End Sub

    Private Sub NewCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub


    Private Sub OpenCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ' The value object is created empty and filled by its own XML open dialog; the form is
        ' updated only when loading succeeds, and the object is disposed after its values are
        ' copied.
        Using vo As UnaUriVO = LayerModelo.UnaUriVO.CreateNew()
            Try
                vo.XMLOpenFileDialog()
            Catch ex As Exception
                ' A file that cannot be read, such as malformed XML, leaves the controls as they were.
                MessageBox.Show(ex.Message, "Abrir", MessageBoxButton.OK, MessageBoxImage.Error)
                e.Handled = True
                Return
            End Try
            ZFromUnaUriVO(vo)
        End Using


        e.Handled = True
    End Sub

    Private Sub OpenCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub


    Private Sub SaveCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' The form's current values are packed into a new UnaUriVO, which handles the XML save
        ' dialog itself.
        Using vo As UnaUriVO = ZToUnaUriVO()
            vo.XMLSaveFileDialog()
        End Using
        e.Handled = True
    End Sub

    Private Sub SaveCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub


    Private Sub BarraBotonesCopiarCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.AccionBoton_Copiar()
        e.Handled = True
    End Sub

    Private Sub BarraBotonesCopiarCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    Private Sub BarraBotonesPegarCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.AccionBoton_Pegar()

        e.Handled = True
    End Sub

    Private Sub BarraBotonesPegarCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub


    Private Sub HelpCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        Dim windowAyuda As New WindowAyudaWindowEntraUriDialog With {
            .Owner = Me,
            .WindowStartupLocation = WindowStartupLocation.CenterOwner
        }

        windowAyuda.ShowDialog()
        e.Handled = True
    End Sub

    Private Sub HelpCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub


    ''' <summary>
    ''' The flags are cleared first so that, once a URI is written, Aceptar can become available. In
    ''' Absoluta mode the exit address is empty at this point, and that empty string is what
    ''' MakeRelativa receives.
    ''' </summary>
    Private Sub GenerarCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.campoTxtDireccionSalidaChanged = False
        Me.campoTxtDireccionLlegadaChanged = False

        Me.ZUriGenerada = Util.UtilUnaUri.MakeRelativa(Me.ZDireccionSalida, Me.ZDireccionllegada)
        e.Handled = True
    End Sub

    Private Sub GenerarCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Validate runs whenever WPF re-queries this command, so the error markers on the address
        ' controls refresh as the user types.
        e.CanExecute = Me.Validate()
        e.Handled = True
    End Sub


    ''' <summary>
    ''' DialogResult True reports acceptance to the caller of ShowDialog before the window is hidden
    ''' and closed.
    ''' </summary>
    Private Sub AceptarCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.DialogResult = True
        Me.Hide()
        Me.Close()
        e.Handled = True
    End Sub

    Private Sub AceptarCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Acceptance needs a non-empty generated URI and neither change flag set; for example,
        ' typing in the arrival field after Generar disables Aceptar until Generar runs again.
        Dim flagOk As Boolean = False

        If Not Me.UcTextBoxUriGenerada Is Nothing Then
            If Me.UcTextBoxUriGenerada.Text.Length > 0 Then
                flagOk = True
            End If
        End If
        If Me.campoTxtDireccionSalidaChanged OrElse Me.campoTxtDireccionLlegadaChanged Then
            flagOk = False
        End If
        e.CanExecute = flagOk
        e.Handled = True
    End Sub


    Private Sub CancelarCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.DialogResult = False
        Me.Hide()
        Me.Close()
        e.Handled = True
    End Sub

    Private Sub CancelarCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub


    ''' <summary>
    ''' Cut, Copy, Copiar_Todo, Delete and SelectAll act only on the generated-URI box and are
    ''' enabled only when it has text.
    ''' </summary>
    Private Sub CutCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.UcTextBoxUriGenerada.Cut()
        e.Handled = True
    End Sub

    Private Sub CutCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = Me.AuxValidacionElTextBoxTieneTexto()
        e.Handled = True
    End Sub


    Private Sub CopyCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.UcTextBoxUriGenerada.Copy()
        e.Handled = True
    End Sub

    Private Sub CopyCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = Me.AuxValidacionElTextBoxTieneTexto()
        e.Handled = True
    End Sub


    ''' <summary>
    ''' Copiar_Todo selects the whole generated URI first, so the copy does not depend on the
    ''' current selection.
    ''' </summary>
    Private Sub Copiar_TodoCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.UcTextBoxUriGenerada.SelectAll()
        Me.UcTextBoxUriGenerada.Copy()
        e.Handled = True
    End Sub

    Private Sub Copiar_TodoCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = Me.AuxValidacionElTextBoxTieneTexto()
        e.Handled = True
    End Sub


    Private Sub PasteCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.UcTextBoxUriGenerada.Paste()
        e.Handled = True
    End Sub

    Private Sub PasteCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Paste only requires the box to exist, since the pasted text comes from the clipboard.
        e.CanExecute = Me.UcTextBoxUriGenerada IsNot Nothing
        e.Handled = True
    End Sub


    Private Sub DeleteCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.UcTextBoxUriGenerada.Clear()
        Me.UcTextBoxUriGenerada.Text = String.Empty
        e.Handled = True
    End Sub

    Private Sub DeleteCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = Me.AuxValidacionElTextBoxTieneTexto()
        e.Handled = True
    End Sub


    Private Sub SelectAllCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.UcTextBoxUriGenerada.SelectAll()
        e.Handled = True
    End Sub

    Private Sub SelectAllCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = Me.AuxValidacionElTextBoxTieneTexto()
        e.Handled = True
    End Sub


    ''' <summary>
    ''' Shared CanExecute test: True only when the generated-URI box exists and its text is not
    ''' empty.
    ''' </summary>
    Private Function AuxValidacionElTextBoxTieneTexto() As Boolean

        Dim flag As Boolean = False

        If Not Me.UcTextBoxUriGenerada Is Nothing Then
            If Me.UcTextBoxUriGenerada.Text.Length > 0 Then
                flag = True
            End If
        End If
        Return flag
    End Function

    ''' <summary>
    ''' Going through the properties means the exit setter's length check leaves
    ''' ZUltimaDireccionSalidaUsada unchanged.
    ''' </summary>
    Private Sub Reset()
        Me.ZDireccionSalida = String.Empty
        Me.ZDireccionllegada = String.Empty
        Me.ZUriGenerada = String.Empty
    End Sub

    ''' <summary>
    ''' If any of the four controls is not yet present, the method reports success without touching
    ''' them. The flag accumulates instead of returning early, so an arrival error and an exit error
    ''' can both be shown at once.
    ''' </summary>
    Private Function Validate() As Boolean


        If Me.UcTxtDireccionllegada Is Nothing Then
            Return True
        End If
        If Me.UcTxtDireccionSalida Is Nothing Then
            Return True
        End If
        If Me.UcTextBoxUriGenerada Is Nothing Then
            Return True
        End If
        If Me.ComboBoxAbsolutaRelativa Is Nothing Then
            Return True
        End If

        Dim flagTodoOk As Boolean = True

        If String.IsNullOrWhiteSpace(Me.ZDireccionllegada) Then
            flagTodoOk = False
            Me.UcTxtDireccionllegada.ZSetError("No se permiten cadenas NULL, Empty, o WhiteSpace")
        Else
            Try
                ' The previous error is cleared before parsing, so a value that is now valid loses
                ' its marker.
                Me.UcTxtDireccionllegada.ZResetError()
                Dim lo As New Uri(Me.ZDireccionllegada)
            Catch ex As Exception
                flagTodoOk = False
                Me.UcTxtDireccionllegada.ZSetError(ex.Message)
            End Try
        End If

        ' The exit address is checked only in Relativa mode; in Absoluta mode it is hidden and
        ' empty and needs no check.
        Select Case Me.ZTipoDireccionQueSeGenera
            Case ETipoDireccion.Absoluta
                Exit Select
            Case ETipoDireccion.Relativa

                If String.IsNullOrWhiteSpace(Me.ZDireccionSalida) Then
                    flagTodoOk = False
                    Me.UcTxtDireccionSalida.ZSetError("No se permiten cadenas NULL, Empty, o WhiteSpace")
                Else
                    Try
                        Me.UcTxtDireccionSalida.ZResetError()
                        Dim lo As New Uri(Me.ZDireccionSalida)
                    Catch ex As Exception

                        flagTodoOk = False
                        Me.UcTxtDireccionSalida.ZSetError(ex.Message)
                    End Try
                End If
                Exit Select
        End Select
        Return flagTodoOk
    End Function

#End Region

#Region "AccionesBotones"

    Protected Sub AccionBoton_Copiar()
        ' GetDataFormat registers the "UnaUriVO" name (or returns it if already registered), so
        ' copy and paste agree on the same clipboard format.
        Dim lformat As DataFormat = DataFormats.GetDataFormat("UnaUriVO")
        Dim vo As UnaUriVO = Me.ZToUnaUriVO()

        ' An empty value object is not placed on the clipboard, so whatever the clipboard held
        ' before stays there.
        If Not vo.IsEmpty() Then
            Dim ldo As New DataObject(lformat.Name, vo)
            Clipboard.SetDataObject(ldo)
        End If
    End Sub

    Protected Sub AccionBoton_Pegar()
        Dim fmt As DataFormat = DataFormats.GetDataFormat("UnaUriVO")

        ' Clipboard content in any other format is ignored, and the form stays as it is.
        If ((Clipboard.ContainsData(fmt.Name)) = False) Then
            Return
        End If

        Dim ob As Object = Clipboard.GetData(fmt.Name)
        Dim vo As UnaUriVO = DirectCast(ob, UnaUriVO)

        Me.ZFromUnaUriVO(vo)
    End Sub

#End Region

#Region "Conversores"

    ''' <summary>
    ''' The mode is applied first, so any field clearing or restoring caused by a mode change
    ''' happens before the exit address is written, and the loaded value is what remains. A Nothing
    ''' argument leaves the form unchanged.
    ''' </summary>
    Public Sub ZFromUnaUriVO(pObjVO As UnaUriVO)
        If pObjVO Is Nothing Then
            Return
        End If

        Me.ZTipoDireccionQueSeGenera = pObjVO.ZTipoDireccionQueSeGenera
        Me.ZDireccionSalida = pObjVO.ZDireccionSalida
        Me.ZDireccionllegada = pObjVO.ZDireccionLlegada
        Me.ZUriGenerada = pObjVO.ZUriGenerada
    End Sub

    ''' <summary>
    ''' Builds a new value object from the four view properties; the Copiar, Save and clipboard
    ''' paths each take a fresh copy from here.
    ''' </summary>
    Public Function ZToUnaUriVO() As UnaUriVO
        Dim vo As UnaUriVO = UnaUriVO.CreateNew()
        vo.ZDireccionSalida = Me.ZDireccionSalida
        vo.ZDireccionLlegada = Me.ZDireccionllegada
        vo.ZUriGenerada = Me.ZUriGenerada
        vo.ZTipoDireccionQueSeGenera = Me.ZTipoDireccionQueSeGenera
        Return vo
    End Function

#End Region

End Class
