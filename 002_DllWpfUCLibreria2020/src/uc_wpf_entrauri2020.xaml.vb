Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Dll_Wpf_UC_Libreria_2020.LayerModelo
Imports Dll_Wpf_UC_Libreria_2020.Util
Imports Microsoft.Win32

''' <summary>
''' El uc puede : 
'''  - seleccionar la dirección llegada partiendo de la relativa obtenida por el sistema de depositorios
'''  - Introducir la dirección llegada directamente
'''  - seleccionar un directorio en el caso de servicio web sftp
'''  - Introducir la dirección de llegada directamente para servicio web sftp
'''  
''' Entonces el control esta gestionando siempre una uriGenerada y una direccionLlegada total final que puede estar incluida en la uriGenerada
''' Por eso requiere tres campos,  uriGenerada, direccionLlegada y los valores del control ( nombreServicioWeb , nombreDepositorio , direccionSalida , direccionLlegada )
''' 
''' ¡¡ ATENCION !! existen cuatro proyectos variantes de este UC muy similares pero que aportan distintas caracteristicas
'''  - UC_PORTAPAPELES_WPF                que aporta carcateristicas de seleccion para fichero Portapapeles.dat desde la capa de almacen usu 
'''  - Uc_wpf_EntraComandoXmlPasos        que aporta como unica caracteristica que extrae el nombre o el realpath si llega dentro de la uri un xml de pasos.
'''  - Uc_wpf_EntraUriLocal               Que solo acepta busquedas locales de ficheros en el equipo
'''  - Uc_wpf_EntraUri                    que adiciona al resto, la información de los depoitorios y sevicios usuds ( Y por eso no lo pueden usar UC publicos para la generacion de plantillas y solo el alm descargador )
''' </summary>
Partial Public Class Uc_Wpf_EntraUri2020
#Region "Modelo"
    Private objContenidoUnaUri As UnaUriVO = UnaUriVO.CreateNew
    Private UltimoNombreFicheroSeleccionado As String = String.Empty
    Public Property ZTipoDireccionQueSeGenera As ETipoDireccion
        Get
            Return objContenidoUnaUri.ZTipoDireccionQueSeGenera
        End Get
        Set
            objContenidoUnaUri.ZTipoDireccionQueSeGenera = value
        End Set
    End Property
    Public Property ZDireccionSalida As String
        Get
            Return objContenidoUnaUri.ZDireccionSalida
        End Get
        Set
            ' Whitespace-only values are stored as an empty string, so readers only need to test
            ' for empty.
            If (String.IsNullOrWhiteSpace(value)) Then
                value = String.Empty
            End If
            objContenidoUnaUri.ZDireccionSalida = value
        End Set
    End Property
    Public Property ZDireccionllegada As String
        Get
            Return objContenidoUnaUri.ZDireccionLlegada
        End Get
        Set
            If (String.IsNullOrWhiteSpace(value)) Then
                value = String.Empty
            End If
            objContenidoUnaUri.ZDireccionLlegada = value
        End Set
    End Property
    Public Property ZUriGenerada As String
        Get
            ' Reads the box, not the VO, so text typed by hand is what ZToUnaUriVO returns. The
            ' VO's own uri changes only through the setter.
            Return Me.Text
        End Get
        Set(value As String)
            Me.Text = value
        End Set
    End Property
    Public Event ZTextChanged As EventHandler(Of EventArgs)
    ''' <summary>
    ''' Forwards the box's TextChanged, so the sender is the TextBox, not this control.
    ''' </summary>
    Protected Sub OnTextChanged(sender As Object, e As TextChangedEventArgs)
        RaiseEvent ZTextChanged(sender, e)
    End Sub
    ''' <summary>
    ''' Raises ZTextChanged with this control as sender and empty arguments.
    ''' </summary>
    Protected Sub OnTextChanged()
        RaiseEvent ZTextChanged(Me, New EventArgs)
    End Sub
    Public Property Text As String
        Get
            ' Before the box is created the getter returns an empty string.
            If (TextBoxEntraFichero Is Nothing) Then
                Return String.Empty
            Else
                Return TextBoxEntraFichero.Text
            End If
        End Get
        Set(value As String)
            If (String.IsNullOrWhiteSpace(value)) Then
                value = String.Empty
            End If

            ' The value goes both into the VO and into the box. With Absoluta and a blank arrival
            ' address, the arrival address takes this value, while a non-blank one is kept.
            ' Whitespace-only input is stored as an empty string.
            objContenidoUnaUri.ZUriGenerada = value
            TextBoxEntraFichero.Text = value
            If (ZTipoDireccionQueSeGenera = ETipoDireccion.Absoluta) Then
                'direccion absoluta ?  normalmente se pasa de relativa vacio a direccionLlegada
                If (String.IsNullOrWhiteSpace(ZDireccionllegada)) Then
                    ZDireccionllegada = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Definimos un controlador para actualizar de forma facil si queremos que se pueda modificar en pantalla o no
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ZPermitirModificacionesDelTexto As Boolean
        Get
            If (TextBoxEntraFichero Is Nothing) Then
                Return False
            Else
                ' Editable is the reverse of IsReadOnly. Before the box exists the getter reports
                ' False and the setter does nothing.
                Return Not TextBoxEntraFichero.IsReadOnly
            End If
        End Get
        Set(value As Boolean)
            If (TextBoxEntraFichero Is Nothing) Then
                Exit Property
            End If
            TextBoxEntraFichero.IsReadOnly = Not value
        End Set
    End Property
    ''' <summary>
    ''' Creamos un evento para asignar si se pulsa el boton de ayuda
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared ReadOnly ZBotonAyudaPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonAyudaPulsado",
                                                                                                          RoutingStrategy.Bubble,
                                                                                                          GetType(RoutedEventHandler),
                                                                                                          GetType(Uc_Wpf_EntraUri2020))

    Protected Sub OnBotonAyudaPulsado()
        ' Raising goes through UIElement.RaiseEvent here, not through the event's own RaiseEvent
        ' block. The CLR accessors below only attach and detach handlers.
        Me.RaiseEvent(New RoutedEventArgs(ZBotonAyudaPulsadoEventArgs))
    End Sub

    ' Provide CLR accessors for the event 
    Public Custom Event ZBotonAyudaPulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonAyudaPulsadoEventArgs, value)
        End AddHandler

        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonAyudaPulsadoEventArgs, value)
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)

        End RaiseEvent
    End Event
    ''' <summary>
    ''' Creamos un evento para asignar si se pulsa el boton de borrar
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared ReadOnly ZBotonBorrarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonBorrarPulsado",
                                                                                                          RoutingStrategy.Bubble,
                                                                                                          GetType(RoutedEventHandler),
                                                                                                          GetType(Uc_Wpf_EntraUri2020))

    Protected Sub OnBotonBorrarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonBorrarPulsadoEventArgs))
    End Sub

    ' Provide CLR accessors for the event 
    Public Custom Event ZBotonBorrarPulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonBorrarPulsadoEventArgs, value)
        End AddHandler

        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonBorrarPulsadoEventArgs, value)
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)

        End RaiseEvent
    End Event
    ''' <summary>
    ''' Definimos un evento para detectar cuando se ha pulsado el boton de expandir uri
    ''' Se expandira la uriGenerada y se rellenaran las direccionLlegada ,  y las direcciones Salidas.
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared ReadOnly ZBotonExpandirUriPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonExpandirUriPulsado",
                                                                                                          RoutingStrategy.Bubble,
                                                                                                          GetType(RoutedEventHandler),
                                                                                                          GetType(Uc_Wpf_EntraUri2020))

    Protected Sub OnBotonExpandirUriPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonExpandirUriPulsadoEventArgs))
    End Sub

    ' Provide CLR accessors for the event 
    Public Custom Event ZBotonExpandirUriPulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonExpandirUriPulsadoEventArgs, value)
        End AddHandler

        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonExpandirUriPulsadoEventArgs, value)
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)

        End RaiseEvent
    End Event
    ''' <summary>
    ''' # 2023_09_26 y SU SPLIT
    ''' Definimos un evento para detectar cuando se ha pulsado el boton de seleccion de OpenFileDialog
    ''' Se expandira la uriGenerada y se rellenaran las direccionLlegada ,  y las direcciones Salidas.
    ''' Nos puede servir tambien en el caso de split ¿ o no ? no creo que sea nesesario detectarlo diferente.
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared ReadOnly ZBotonOpenFileDialogPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonOpenFileDialogPulsado",
                                                                                                          RoutingStrategy.Bubble,
                                                                                                          GetType(RoutedEventHandler),
                                                                                                          GetType(Uc_Wpf_EntraUri2020))

    Protected Sub OnBotonOpenFileDialogPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonOpenFileDialogPulsadoEventArgs))
    End Sub

    ' Provide CLR accessors for the event 
    Public Custom Event ZBotonOpenFileDialogPulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonOpenFileDialogPulsadoEventArgs, value)
        End AddHandler

        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonOpenFileDialogPulsadoEventArgs, value)
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)

        End RaiseEvent
    End Event
    ''' <summary>
    ''' Definimos un evento para detectar cuando se ha pulsado el boton de check uri
    ''' ¿ Para que optenemos este evento ? para poder capturarlo en vb.NET ya que si no requeriria de ICommand para recivirlo
    ''' Y esto del ICommand no me gusta para crear cientenas de ...Command para cada ocasion
    ''' 
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared ReadOnly ZBotonCheckUriPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonCheckUriPulsado",
                                                                                                          RoutingStrategy.Bubble,
                                                                                                          GetType(RoutedEventHandler),
                                                                                                          GetType(Uc_Wpf_EntraUri2020))

    Protected Sub OnBotonCheckUriPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonCheckUriPulsadoEventArgs))
    End Sub

    ' Provide CLR accessors for the event 
    Public Custom Event ZBotonCheckUriPulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonCheckUriPulsadoEventArgs, value)
        End AddHandler

        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonCheckUriPulsadoEventArgs, value)
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)

        End RaiseEvent
    End Event
#End Region
#Region "UI"
    ''' <summary>
    ''' The type goes back to Relativa first, so clearing the text does not go through the Absoluta
    ''' rule of the Text setter. ZUriGenerada writes through Text, so both end empty.
    ''' </summary>
    Public Sub ZReset()
        ZTipoDireccionQueSeGenera = ETipoDireccion.Relativa
        ZDireccionSalida = String.Empty
        ZDireccionllegada = String.Empty
        ZUriGenerada = String.Empty
        Text = String.Empty

    End Sub

    Private Sub ButtonAyuda_Click(sender As Object, e As RoutedEventArgs)

        Dim objViewLocal As WindowAydaUriDialog = Nothing

        objViewLocal = New WindowAydaUriDialog
        objViewLocal.ShowDialog()



        objViewLocal = Nothing

        ' Raised after the help dialog has closed.
        OnBotonAyudaPulsado()
        e.Handled = True

    End Sub
    ''' <summary>
    ''' 2024_01_15 Momento en el que se puede producir una exception asignar error
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ButtonExpandUri_Click(sender As Object, e As RoutedEventArgs)
        Dim objViewLocal As WindowEntraUriDialog = Nothing
        ResetError()

        Try
            objViewLocal = New WindowEntraUriDialog
            ' The dialog works on a copy, so the control's state changes only when the dialog
            ' returns True.
            objViewLocal.ZFromUnaUriVO(ZToUnaUriVO())
            Dim resultadoDialogo As Nullable(Of Boolean) = objViewLocal.ShowDialog()
            ' ShowDialog returns Nothing or False when closed without accepting, and
            ' GetValueOrDefault turns Nothing into False.
            If (resultadoDialogo.GetValueOrDefault) Then
                ZFromUnaUriVO(objViewLocal.ZToUnaUriVO)
                TextBoxEntraFichero.Text = objContenidoUnaUri.ZUriGenerada
            End If
        Catch ex As Exception
            ' Here the failure is only flagged on the error button, without a message box.
            SetError(ex.Message)
        Finally
            objViewLocal.Close()
            objViewLocal = Nothing
        End Try
        ' Raised whether the dialog was accepted, cancelled or failed, so handlers must read the
        ' control's state rather than assume a change.
        OnBotonExpandirUriPulsado()
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Definimos que si se selecciona por este metodo, se requiere que se expanda en ZDireccionSalida.
    ''' Pero que la ZDireccionLlegada, se Auto genera como lo selecionado.
    ''' así solo re requiere saber el ZTipoDireccionQueSeGenera=Absoluta  para obtener la ZDireccionLlegada=UriGenerada
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ButtonEligeFichero_Click(sender As Object, e As RoutedEventArgs)
        Try

            ResetError()

            ' The last chosen file is the starting point, replaced by the current text when that
            ' is not blank.
            Dim objDialog As New Microsoft.Win32.OpenFileDialog With {.FileName = UltimoNombreFicheroSeleccionado,
                                                                            .Filter = "Todos los ficheros (.*)|*.*"}


            'asignamos si tiene algo
            If (Not String.IsNullOrWhiteSpace(TextBoxEntraFichero.Text)) Then
                objDialog.FileName = TextBoxEntraFichero.Text
            End If
            Dim resultadoDialogo As Nullable(Of Boolean) = objDialog.ShowDialog()

            If (resultadoDialogo.GetValueOrDefault) Then
                'IMPORTANTE Asignamos ?
                objContenidoUnaUri.ZTipoDireccionQueSeGenera = ETipoDireccion.Absoluta
                objContenidoUnaUri.ZDireccionSalida = String.Empty
                objContenidoUnaUri.ZDireccionLlegada = objDialog.FileName
                objContenidoUnaUri.ZUriGenerada = objDialog.FileName
                ZFromUnaUriVO(objContenidoUnaUri)
                UltimoNombreFicheroSeleccionado = objDialog.FileName

            End If

            objDialog = Nothing


        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
            'asignamos el error y no permitimos grabar
            SetError(ex.Message)
        End Try

        ' Raised also when the dialog is cancelled or fails.
        OnBotonOpenFileDialogPulsado()
        e.Handled = True
    End Sub
    Private Sub ButtonCheckUri_Click(sender As Object, e As RoutedEventArgs)
        Try
            If (Not (TextBoxEntraFichero Is Nothing)) Then
                ' An empty box skips the check and leaves any earlier error shown, because
                ' ResetError runs only inside this branch.
                If (TextBoxEntraFichero.Text.Length > 0) Then
                    ResetError()
                    Dim objValidationResult As ValidationResult = ValidationResult.ValidResult
                    objValidationResult = Util.UtilUnaUri.CorregirComprobarURI(TextBoxEntraFichero.Text)
                    ' On a valid result ErrorContent carries the corrected uri, which replaces the
                    ' text. On an invalid one it carries the message shown by the error button.
                    If (objValidationResult.IsValid) Then
                        TextBoxEntraFichero.Text = CStr(objValidationResult.ErrorContent)
                    Else
                        SetError(CStr(objValidationResult.ErrorContent))
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
            'asignamos el error y no permitimos grabar
            SetError(ex.Message)
        End Try

        OnBotonCheckUriPulsado()
        e.Handled = True
    End Sub
    Private Sub ButtonBorraContenido_Click(sender As Object, e As RoutedEventArgs)
        ' Only the box is cleared. The departure and arrival addresses and the type keep their
        ' values. Clearing raises ZTextChanged through the box.
        TextBoxEntraFichero.Clear()
        ResetError()
        OnBotonBorrarPulsado()
        e.Handled = True
    End Sub
#End Region
#Region "VO"
    ''' <summary>
    ''' Order matters. The type is set before the uri, and the arrival address before the uri,
    ''' because the Text setter copies the uri into an empty arrival address only when the type is
    ''' already Absoluta. Example: Absoluta, arrival "", uri "C:\x.txt" ends with arrival
    ''' "C:\x.txt". A Nothing VO leaves the state unchanged.
    ''' </summary>
    Public Sub ZFromUnaUriVO(pObjVO As UnaUriVO)
        If (pObjVO Is Nothing) Then
            Exit Sub
        End If
#Disable Warning IDE0074 ' Usar asignación compuesta
        ZTipoDireccionQueSeGenera = pObjVO.ZTipoDireccionQueSeGenera
#Enable Warning IDE0074 ' Usar asignación compuesta
        ZDireccionSalida = pObjVO.ZDireccionSalida
        ZDireccionllegada = pObjVO.ZDireccionLlegada
        ZUriGenerada = pObjVO.ZUriGenerada
    End Sub
    Public Function ZToUnaUriVO() As UnaUriVO
        Dim lObjVO = UnaUriVO.CreateNew
        lObjVO.ZDireccionSalida = ZDireccionSalida
        lObjVO.ZDireccionLlegada = ZDireccionllegada
        lObjVO.ZUriGenerada = ZUriGenerada
        lObjVO.ZTipoDireccionQueSeGenera = ZTipoDireccionQueSeGenera
        Return lObjVO
    End Function

#End Region
#Region "ContextMenu"
    Private Sub MenuContextualEditarCortar_Click(sender As Object, e As RoutedEventArgs)
        If (AuxValidacionElTextBoxTieneTexto()) Then
            TextBoxEntraFichero.Cut()
        End If
        e.Handled = True
    End Sub
    Private Sub MenuContextualEditarCopiar_Click(sender As Object, e As RoutedEventArgs)
        If (AuxValidacionElTextBoxTieneTexto()) Then
            TextBoxEntraFichero.Copy()
        End If
        e.Handled = True
    End Sub
    Private Sub MenuContextualEditarCopiarTodo_Click(sender As Object, e As RoutedEventArgs)
        If (AuxValidacionElTextBoxTieneTexto()) Then
            TextBoxEntraFichero.SelectAll()
            TextBoxEntraFichero.Copy()
        End If
        e.Handled = True
    End Sub
    ''' <summary>
    ''' No text check here, since pasting into an empty box is allowed.
    ''' </summary>
    Private Sub MenuContextualEditarPegar_Click(sender As Object, e As RoutedEventArgs)
        TextBoxEntraFichero.Paste()
        e.Handled = True
    End Sub
    Private Sub MenuContextualBorrar_Click(sender As Object, e As RoutedEventArgs)
        TextBoxEntraFichero.Clear()
        ResetError()
        OnBotonBorrarPulsado()
        e.Handled = True
    End Sub
    Private Sub MenuContextualSeleccionarTodo_Click(sender As Object, e As RoutedEventArgs)
        TextBoxEntraFichero.SelectAll()
        e.Handled = True
    End Sub
    Private Function AuxValidacionElTextBoxTieneTexto() As Boolean
        Dim tieneTexto = False
        If (Not TextBoxEntraFichero Is Nothing) Then
            If (TextBoxEntraFichero.Text.Length > 0) Then
                tieneTexto = True
            End If
        End If
        Return tieneTexto
    End Function
#End Region
#Region "Operaciones Generales"
    ''' <summary>
    ''' True for any text of one or more characters, whitespace included, so "  " passes here while
    ''' IsEmpty also reports it as empty.
    ''' </summary>
    Public Function IsValid() As Boolean
        Return AuxValidacionElTextBoxTieneTexto()
    End Function
    Public Function IsEmpty() As Boolean
        Return String.IsNullOrWhiteSpace(Me.Text)
    End Function
#End Region
#Region "Errores"
    Private Sub ButtonError_Click(sender As Object, e As RoutedEventArgs)

        MessageBox.Show(DescripcionDelError, "ERROR", MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
        e.Handled = True
    End Sub
    Private Property DescripcionDelError As String


    Public ReadOnly Property ZHayErrores As Boolean
        Get
            Return Not String.IsNullOrWhiteSpace(DescripcionDelError)
        End Get
    End Property
    Public Sub SetError(mensaje As String)
        DescripcionDelError = mensaje
        ButtonError.ToolTip = mensaje
        ButtonError.Visibility = Visibility.Visible
    End Sub
    Public Sub ResetError()
        DescripcionDelError = String.Empty
        ' Restores the same default tooltip text the markup sets.
        ButtonError.ToolTip = "[Error] El nombre de fichero tiene algún error [Normalmente esta vacío]"
        ButtonError.Visibility = Visibility.Collapsed
    End Sub

#End Region
#Region "Drag And Drop"
    ''' <summary>
    ''' Handling the preview events keeps the TextBox's own drag handling from running, so the
    ''' effect chosen in EventoPreviewDragEnter and the text set on drop are what the user gets.
    ''' </summary>
    Private Sub EventoPreviewDragOver(sender As Object, args As DragEventArgs)
        If (Not (String.IsNullOrWhiteSpace(GetFicheroArrastrado(args)))) Then
            args.Effects = DragDropEffects.Copy
        Else
            args.Effects = DragDropEffects.None
        End If
        args.Handled = True
    End Sub
    Private Sub EventoPreviewDragEnter(sender As Object, args As DragEventArgs)
        If (Not (String.IsNullOrWhiteSpace(GetFicheroArrastrado(args)))) Then
            args.Effects = DragDropEffects.Copy
        Else
            args.Effects = DragDropEffects.None
        End If
        args.Handled = True
    End Sub
    Private Sub EventoPreviewDrop(sender As Object, args As DragEventArgs)
        Dim strFicheroArrastrado As String = GetFicheroArrastrado(args)
        If (Not (String.IsNullOrWhiteSpace(strFicheroArrastrado))) Then
            ' Nothing is inserted when the drop does not name an existing file, and the current
            ' text stays.
            TextBoxEntraFichero.Text = strFicheroArrastrado
        End If
        args.Handled = True
    End Sub
    Private Function GetFicheroArrastrado(args As DragEventArgs) As String
        Dim strFichero As String = String.Empty
        Dim strFicheroDevuelto As String
        ' Only a drop of exactly one file is taken. Several files fall through to the text format,
        ' which is also accepted only if it names an existing file.
        If (args.Data.GetDataPresent(DataFormats.FileDrop, True)) Then
            Dim arrNombreFichero() As String = TryCast(args.Data.GetData(DataFormats.FileDrop, True), String())
            If (arrNombreFichero.Length = 1) Then
                strFichero = arrNombreFichero(0)
            End If
        End If
        If (String.IsNullOrWhiteSpace(strFichero)) Then
            If (args.Data.GetDataPresent(DataFormats.Text, True)) Then
                strFichero = TryCast(args.Data.GetData(DataFormats.Text, True), String)
            End If
        End If
        strFicheroDevuelto = Nothing
        strFicheroDevuelto = AuxExtraerNombreFichero(strFichero)
        Return strFicheroDevuelto
    End Function
    ''' <summary>
    ''' Returns the full path only for a file that exists now. Anything else, including a folder, a
    ''' malformed path or a too-long path, gives an empty string. A relative name is resolved
    ''' against the current directory, e.g. "a.txt" with current directory C:\w gives "C:\w\a.txt".
    ''' </summary>
    Private Function AuxExtraerNombreFichero(textorecibido As String) As String
        Dim strFicheroDevuelto As String = String.Empty
        If (Not String.IsNullOrWhiteSpace(textorecibido)) Then
            Try
                Dim objFileInfo As New FileInfo(textorecibido)
                ' Refresh reloads the file state, so Exists reflects the disk at this moment.
                objFileInfo.Refresh()
                If (objFileInfo.Exists) Then
                    strFicheroDevuelto = objFileInfo.FullName
                End If
            Catch ex As ArgumentException
            Catch ex As NotSupportedException
            Catch ex As PathTooLongException
            End Try
        End If
        Return strFicheroDevuelto
    End Function

#End Region


End Class
