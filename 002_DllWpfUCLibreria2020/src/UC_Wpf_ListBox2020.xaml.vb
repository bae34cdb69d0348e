Option Explicit On
Option Strict On


Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls


Partial Public Class Uc_Wpf_ListBox2020

    ''' <summary>
    ''' Raised only from AccionBoton_Añadir when the add button is clicked. The control adds nothing
    ''' by itself, so the list changes only if a listener adds an item, for example through ZAdd or
    ''' ZAddSinRepetidos.
    ''' </summary>
    Public Event ZEventoDarDeAlta As EventHandler(Of System.EventArgs)
    Public Event ZEventoBotonAyudaPulsado As EventHandler(Of System.EventArgs)
    ''' <summary>
    ''' Raised by AccionBoton_Modificar when exactly one item is selected. It carries that item's
    ''' index and the item read from Items, so a handler can edit it and write it back, for example
    ''' through ZReemplazar or the ZItem setter.
    ''' </summary>
    Public Event ZEventoModificar As EventHandler(Of Uc_Wpf_listboxEventArgs)
    ''' <summary>
    ''' Raised by the save command handler only when ZSoapSaveFileDialog throws. The exception
    ''' itself is not passed on; listeners receive an empty EventArgs.
    ''' </summary>
    Public Event ZEventoSaveFileSoap As EventHandler(Of System.EventArgs)
    ''' <summary>
    ''' Same pattern for the open command: it is raised when ZSoapOpenFileDialog throws, instead of
    ''' letting the exception leave the command handler.
    ''' </summary>
    Public Event ZEventoLoadFileSoap As EventHandler(Of System.EventArgs)


    '*********************************************************************************
    '******************************* SECCION CONTROL DE VENTOS (2)**********************
    '*********************************************************************************
    '---------------- permite modificar por DOBLECK en List listbox -- '
    Private Sub ListBoxDatos_MouseDoubleClick(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        '--- permite modificar por DOBLECK en el list box -- '
        AccionBoton_Modificar()
        ' Marks the double click as handled, so it does not bubble to ancestor elements after the
        ' edit request has been raised.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Each navigation Executed handler delegates to one reorder routine. Each CanExecute handler
    ''' enables its command only while something is selected, so WPF disables the bound buttons when
    ''' the selection is empty.
    ''' </summary>
    Private Sub NavigationFirstPageCommandBinding_Executed(sender As Object, e As Windows.Input.ExecutedRoutedEventArgs)
        AccionBoton_Primero()
    End Sub

    Private Sub NavigationFirstPageCommandBinding_CanExecute(sender As Object, e As Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = HayElementosSeleccionados()
    End Sub

    Private Sub NavigationPreviousPageCommandBinding_Executed(sender As Object, e As Windows.Input.ExecutedRoutedEventArgs)
        AccionBoton_Anterior()
    End Sub

    Private Sub NavigationPreviousPageCommandBinding_CanExecute(sender As Object, e As Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = HayElementosSeleccionados()
    End Sub

    Private Sub NavigationNextPageCommandBinding_Executed(sender As Object, e As Windows.Input.ExecutedRoutedEventArgs)
        AccionBoton_Siguiente()
    End Sub

    Private Sub NavigationNextPageCommandBinding_CanExecute(sender As Object, e As Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = HayElementosSeleccionados()
    End Sub

    ''' <summary>
    ''' Sends the selected item to the end of the list. Its enabling check is
    ''' NavigationLastPageCommandBinding_CanExecute below.
    ''' </summary>
    Private Sub NavigationNextLastCommandBinding_Executed(sender As Object, e As Windows.Input.ExecutedRoutedEventArgs)
        AccionBoton_Ultimo()
    End Sub


    Private Sub NavigationLastPageCommandBinding_CanExecute(sender As Object, e As Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = HayElementosSeleccionados()
    End Sub
    ''' <summary>
    ''' Shared by the navigation, replace and delete CanExecute handlers. It returns True when at
    ''' least one item is selected, so those commands stay enabled with several items selected, even
    ''' though the move and edit routines then only show an error. It returns False when
    ''' ListBoxDatos is Nothing, so the handlers never dereference a missing list.
    ''' </summary>
    Private Function HayElementosSeleccionados() As Boolean
        '--- en esta funcion nos servira para activar o desactivar los botones y comandos que funcionan 
        '--- en estos momentos es con el UNCo elemeto seleccionado
        Dim resultado_ As Boolean = False
        If Me.ListBoxDatos IsNot Nothing Then
            If Me.ListBoxDatos.SelectedItems.Count > 0 Then
                resultado_ = True
            End If
        End If
        Return resultado_
    End Function
    ''' <summary>
    ''' The add button only raises ZEventoDarDeAlta; the item list is not touched here.
    ''' </summary>
    Private Sub ButtonAddDocumento_Click(sender As Object, e As RoutedEventArgs)
        AccionBoton_Añadir()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The New command is accepted and marked handled without changing the list, which stops it
    ''' from routing further up the element tree.
    ''' </summary>
    Private Sub FileNewCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        e.Handled = True
    End Sub


    Private Sub FileNewCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Replace follows the same edit path as a double click on the list.
    ''' </summary>
    Private Sub FileReplaceCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        AccionBoton_Modificar()
        e.Handled = True
    End Sub

    Private Sub FileReplaceCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = Me.HayElementosSeleccionados()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Delete asks for confirmation inside AccionBoton_Borrar before removing anything.
    ''' </summary>
    Private Sub FileDeleteCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        AccionBoton_Borrar()
        e.Handled = True
    End Sub


    Private Sub FileDeleteCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = Me.HayElementosSeleccionados()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Any exception from the dialog, the file read or the ArrayList cast is caught here. It is
    ''' reported only by raising ZEventoLoadFileSoap, and the wrapped message built in
    ''' ZSoapOpenFileDialog is not passed on.
    ''' </summary>
    Private Sub FileOpenCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Try
            ZSoapOpenFileDialog()
        Catch ex As Exception
            RaiseEvent ZEventoLoadFileSoap(Me, New System.EventArgs)
        End Try
        e.Handled = True
    End Sub


    Private Sub FileOpenCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub


    Private Sub FileSaveCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Dim resultado_ As MessageBoxResult
        Try
            ' The item count is checked again here as well as in CanExecute; with an empty list a
            ' warning box is shown and no dialog opens.
            If Me.ListBoxDatos.Items.Count > 0 Then
                ZSoapSaveFileDialog()
            Else
                resultado_ = MessageBox.Show(
                                    MessageBoxText:="No hay datos para grabar, La lista esta vacía",
                                    caption:="PROBLEMA",
                                    button:=MessageBoxButton.OK,
                                    icon:=MessageBoxImage.Exclamation,
                                    defaultResult:=MessageBoxResult.OK,
                                    options:=MessageBoxOptions.None
                                   )
            End If
        Catch ex As Exception
            ' The wrapped exception from ZSoapSaveFileDialog ends here; listeners learn of the
            ' failure only through the event.
            RaiseEvent ZEventoSaveFileSoap(Me, New System.EventArgs)
        End Try
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Save is enabled whenever the list holds at least one item, selected or not, unlike the
    ''' navigation commands, which need a selection.
    ''' </summary>
    Private Sub FileSaveCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        Dim resultado_ As Boolean = False
        If Me.ListBoxDatos IsNot Nothing Then
            If Me.ListBoxDatos.Items.Count > 0 Then
                resultado_ = True
            End If
        End If
        e.CanExecute = resultado_
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Opens the help window modally; ShowDialog blocks until it closes. With
    ''' WindowStartupLocation.Manual the window appears at its own Left and Top values, since none
    ''' are set here.
    ''' </summary>
    Private Sub AyudaHelpCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Dim ventana_ As WindowAyudaUc_Wpf_ListBox2020
        ventana_ = New WindowAyudaUc_Wpf_ListBox2020()
        ventana_.WindowStartupLocation = WindowStartupLocation.Manual
        ventana_.ShowDialog()

        e.Handled = True
    End Sub


    Private Sub AyudaHelpCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Moves the single selected item to index 0. Zero or several selected items show an error box,
    ''' and an item already at 0 triggers a beep and a message. Example with [A,B,C,D] and C
    ''' selected: C is removed and reinserted at 0, giving [C,A,B,D].
    ''' </summary>
    Private Sub AccionBoton_Primero()
        Dim indiceSeleccionado_ As Integer
        Dim indiceInsertar_ As Integer
        Dim itemMovible_ As Object
        Select Case Me.ListBoxDatos.SelectedItems.Count
            Case 0
                Accion_MensajeErrorNINGUNElementoSeleccionado()
            Case 1
                '--- se puede mover 
                If Me.ListBoxDatos.SelectedIndex > 0 Then
                    indiceSeleccionado_ = Me.ListBoxDatos.SelectedIndex
                    indiceInsertar_ = 0
                    ' The item is captured by index before removal, because removing it shifts
                    ' every later item and changes SelectedIndex.
                    itemMovible_ = Me.ListBoxDatos.Items.Item(indiceSeleccionado_)
                    Me.ListBoxDatos.Items.Remove(itemMovible_)
                    Me.ListBoxDatos.Items.Insert(indiceInsertar_, itemMovible_)
                    Me.ListBoxDatos.SelectedIndex = indiceInsertar_
                Else
                    '--SONIDO
                    Dim player = New Microsoft.VisualBasic.Devices.Audio
                    player.PlaySystemSound(System.Media.SystemSounds.Beep)

                    '--- no se puede subir, esta en la primera posicion de la tabla 
                    Using sw As New IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                        sw.WriteLine("Problema: ")
                        sw.WriteLine("No se puede mover, ya esta en la primera posición")
                        sw.Flush()
                        Dim resultado As MessageBoxResult
                        resultado = MessageBox.Show(
                                                MessageBoxText:=sw.ToString,
                                                caption:=" ¡¡¡ PROBLEMA !!! ",
                                                button:=MessageBoxButton.OK,
                                                icon:=MessageBoxImage.Information,
                                                defaultResult:=MessageBoxResult.OK,
                                                options:=MessageBoxOptions.None
                                               )
                    End Using ' SW 
                    Me.ListBoxDatos.SelectedIndex = -1
                End If
            Case Else
                Accion_MensajeErrorMuchosElementosSeleccionados()
        End Select
        ' Runs after every branch, so the selection is cleared whenever this routine returns,
        ' including after a successful move.
        Me.ListBoxDatos.SelectedIndex = -1
    End Sub
    ''' <summary>
    ''' Moves the single selected item up one place. Example with [A,B,C] and C selected at 2: the
    ''' target is 1, removal gives [A,B], insertion gives [A,C,B], and index 1 is selected, so
    ''' repeating the command keeps moving the same item.
    ''' </summary>
    Private Sub AccionBoton_Anterior()
        Dim indiceSeleccionado_ As Integer
        Dim indiceInsertar_ As Integer
        Select Case Me.ListBoxDatos.SelectedItems.Count
            Case 0
                Accion_MensajeErrorNINGUNElementoSeleccionado()
            Case 1
                '--- se puede mover 
                If Me.ListBoxDatos.SelectedIndex > 0 Then
                    indiceSeleccionado_ = Me.ListBoxDatos.SelectedIndex
                    indiceInsertar_ = indiceSeleccionado_ - 1
                    '--- puede estar en el primero y se queda hay
                    If indiceInsertar_ <= 0 Then indiceInsertar_ = 0
                    ' The target index is computed before removal; after Remove, every later item
                    ' shifts down by one, so positions read afterward would differ.
                    Dim itemMovible_ As Object = Me.ListBoxDatos.Items(indiceSeleccionado_)
                    Me.ListBoxDatos.Items.Remove(itemMovible_)
                    Me.ListBoxDatos.Items.Insert(indiceInsertar_, itemMovible_)
                    Me.ListBoxDatos.SelectedIndex = indiceInsertar_
                Else
                    '--SONIDO
                    Dim player = New Microsoft.VisualBasic.Devices.Audio
                    ' An item already at the top gets a beep, an information box and a cleared
                    ' selection, and the list is left unchanged.
                    player.PlaySystemSound(System.Media.SystemSounds.Beep)
                    '--- no se puede subir, esta en la primera posicion de la tabla 
                    Using sw As New IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                        sw.WriteLine("Problema: ")
                        sw.WriteLine("No se puede mover, ya esta en la primera posición")
                        sw.Flush()
                        Dim resultado As MessageBoxResult
                        resultado = MessageBox.Show(
                                                MessageBoxText:=sw.ToString,
                                                caption:=" ¡¡¡ PROBLEMA !!! ",
                                                button:=MessageBoxButton.OK,
                                                icon:=MessageBoxImage.Information,
                                                defaultResult:=MessageBoxResult.OK,
                                                options:=MessageBoxOptions.None
                                               )
                    End Using ' SW 
                    Me.ListBoxDatos.SelectedIndex = -1
                End If
            Case Else
                Accion_MensajeErrorMuchosElementosSeleccionados()
        End Select
    End Sub

    ''' <summary>
    ''' Moves the selected item down one place. Example with [A,B,C] and A selected: the target is
    ''' 1, removal gives [B,C], insertion gives [B,A,C], and A stays selected at index 1.
    ''' </summary>
    Private Sub AccionBoton_Siguiente()
        Dim indiceSeleccionado_ As Integer
        Dim indiceInsertar_ As Integer
        Select Case Me.ListBoxDatos.SelectedItems.Count
            Case 0
                Accion_MensajeErrorNINGUNElementoSeleccionado()
            Case 1
                '--- se puede mover 
                If Me.ListBoxDatos.SelectedIndex < Me.ListBoxDatos.Items.Count - 1 Then
                    indiceSeleccionado_ = Me.ListBoxDatos.SelectedIndex
                    indiceInsertar_ = indiceSeleccionado_ + 1
                    '-- SI ESTOY EN EL ULTMIO ELEMENTO NO PUEDO AVANZAR 
                    If indiceInsertar_ > (Me.ListBoxDatos.Items.Count - 1) Then
                        indiceInsertar_ = (Me.ListBoxDatos.Items.Count - 1)
                    End If

                    Dim itemMovible_ As Object = Me.ListBoxDatos.Items(indiceSeleccionado_)
                    Me.ListBoxDatos.Items.Remove(itemMovible_)
                    Me.ListBoxDatos.Items.Insert(indiceInsertar_, itemMovible_)
                    Me.ListBoxDatos.SelectedIndex = indiceInsertar_
                Else
                    '--SONIDO
                    Dim player = New Microsoft.VisualBasic.Devices.Audio
                    player.PlaySystemSound(System.Media.SystemSounds.Beep)
                    '--- no se puede bajar, esta en la ultima posicion de la tabla 
                    Using sw As New IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                        sw.WriteLine("Problema: ")
                        sw.WriteLine("No se puede mover, ya esta en la ultima posición")
                        sw.Flush()
                        Dim resultado As MessageBoxResult
                        resultado = MessageBox.Show(
                                                MessageBoxText:=sw.ToString,
                                                caption:=" ¡¡¡ PROBLEMA !!! ",
                                                button:=MessageBoxButton.OK,
                                                icon:=MessageBoxImage.Information,
                                                defaultResult:=MessageBoxResult.OK,
                                                options:=MessageBoxOptions.None
                                               )
                    End Using ' SW 
                    Me.ListBoxDatos.SelectedIndex = -1
                End If
            Case Else
                Accion_MensajeErrorMuchosElementosSeleccionados()
        End Select

    End Sub


    ''' <summary>
    ''' Sends the selected item to the end. The target Count - 1 is computed before removal: with
    ''' [A,B,C,D,E] and B selected it is 4, removal leaves four items, and Insert(4) appends B,
    ''' giving [A,C,D,E,B].
    ''' </summary>
    Private Sub AccionBoton_Ultimo()
        Dim indiceSeleccionado_ As Integer
        Dim indiceInsertar_ As Integer
        Dim itemMovible_ As Object
        Select Case Me.ListBoxDatos.SelectedItems.Count
            Case 0
                Accion_MensajeErrorNINGUNElementoSeleccionado()

            Case 1
                '--- se puede mover 
                If Me.ListBoxDatos.SelectedIndex < Me.ListBoxDatos.Items.Count - 1 Then
                    indiceSeleccionado_ = Me.ListBoxDatos.SelectedIndex
                    indiceInsertar_ = Me.ListBoxDatos.Items.Count - 1
                    itemMovible_ = Me.ListBoxDatos.Items.Item(indiceSeleccionado_)
                    Me.ListBoxDatos.Items.Remove(itemMovible_)
                    Me.ListBoxDatos.Items.Insert(indiceInsertar_, itemMovible_)
                Else
                    '--SONIDO
                    Dim player = New Microsoft.VisualBasic.Devices.Audio
                    player.PlaySystemSound(System.Media.SystemSounds.Beep)
                    '--- no se puede bajar, esta en la ultima posicion de la tabla 
                    Using sw As New IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                        sw.WriteLine("Problema: ")
                        sw.WriteLine("No se puede mover, ya esta en la ultima posición")
                        sw.Flush()
                        Dim resultado As MessageBoxResult
                        resultado = MessageBox.Show(
                                                MessageBoxText:=sw.ToString,
                                                caption:=" ¡¡¡ PROBLEMA !!! ",
                                                button:=MessageBoxButton.OK,
                                                icon:=MessageBoxImage.Information,
                                                defaultResult:=MessageBoxResult.OK,
                                                options:=MessageBoxOptions.None
                                               )
                    End Using ' SW 
                    Me.ListBoxDatos.SelectedIndex = -1
                End If
            Case Else
                Accion_MensajeErrorMuchosElementosSeleccionados()
        End Select
        ' As in AccionBoton_Primero, the selection is cleared on every path. Unlike Anterior and
        ' Siguiente, the moved item is not left selected.
        Me.ListBoxDatos.SelectedIndex = -1
    End Sub
    ''' <summary>
    ''' Removes every selected item after a Yes/No/Cancel prompt. Only Yes deletes; No, Cancel or
    ''' closing the box leave the list unchanged. Unlike the move and edit routines, several
    ''' selected items are allowed here.
    ''' </summary>
    Private Sub AccionBoton_Borrar()
        '--- borrado de elementos de el listbox 
        '--- en primer lugar averiguemos cuantos elementos hay seleccionados 
        Dim totalElementosSeleccionados_ As Integer = Me.ListBoxDatos.SelectedItems.Count
        Select Case totalElementosSeleccionados_
            Case 0
                Me.Accion_MensajeErrorNINGUNElementoSeleccionado()
            Case Else
                Dim respuestaMessageBox_ As MessageBoxResult = MessageBoxResult.Cancel
                Using sw As New IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                    ' The prompt wording depends only on whether one item or several are selected.
                    If Me.ListBoxDatos.SelectedItems.Count > 1 Then
                        sw.WriteLine("Selección multiple realizada")
                        sw.WriteLine("¿Estas seguro de que quieres borrar todos esos elementos ?")
                    Else
                        sw.WriteLine("¿Estas seguro de que quieres borrar ese elemento ?")
                    End If
                    respuestaMessageBox_ = MessageBox.Show(
                                                    MessageBoxText:=sw.ToString,
                                                    caption:="¡¡¡Borrado de información!!!",
                                                    button:=MessageBoxButton.YesNoCancel,
                                                    icon:=MessageBoxImage.Information,
                                                    defaultResult:=MessageBoxResult.Cancel,
                                                    options:=MessageBoxOptions.None)
                End Using ' SW
                If respuestaMessageBox_ = MessageBoxResult.Yes Then
                    '--- borrado de elementos de el listbox 
                    For index As Integer = Me.ListBoxDatos.SelectedItems.Count - 1 To 0 Step -1
                        ' A failure on one item is ignored, and the loop continues with the rest.
                        Try
                            Dim obj As Object
                            obj = Me.ListBoxDatos.SelectedItems(index)
                            Me.ListBoxDatos.Items.Remove(obj)
                        Catch ex As Exception

                        End Try
                    Next

                End If
        End Select
        ' Clears any selection that remains, for example after No or Cancel.
        Me.ListBoxDatos.SelectedIndex = -1
    End Sub


    Private Sub AccionBoton_Añadir()
        RaiseEvent ZEventoDarDeAlta(Me, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' Raises the edit event for exactly one selected item. An empty list returns silently with no
    ''' message; a non-empty list with zero or several items selected shows the matching error box.
    ''' </summary>
    Private Sub AccionBoton_Modificar()
        If Me.ListBoxDatos.Items.Count > 0 Then
            Select Case Me.ListBoxDatos.SelectedItems.Count
                Case 0
                    Accion_MensajeErrorNINGUNElementoSeleccionado()
                Case 1
                    Dim indiceSeleccionado_ As Integer = Me.ListBoxDatos.SelectedIndex
                    RaiseEvent ZEventoModificar(Me, New Uc_Wpf_listboxEventArgs(indiceSeleccionado_, Me.ListBoxDatos.Items.Item(indiceSeleccionado_)))
                Case Else
                    Accion_MensajeErrorMuchosElementosSeleccionados()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Beeps and shows a modal warning. It is used whenever an operation that needs exactly one
    ''' selected item finds more than one.
    ''' </summary>
    Private Sub Accion_MensajeErrorMuchosElementosSeleccionados()
        '--SONIDO
        Dim player = New Microsoft.VisualBasic.Devices.Audio
        player.PlaySystemSound(System.Media.SystemSounds.Beep)
        Using sw As New IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
            sw.WriteLine("Error: ")
            sw.WriteLine("Muchos elementos seleccionados")
            sw.WriteLine("Por diseño, solo puede estar seleccionado un elemento")
            sw.WriteLine("Problema:")
            sw.WriteLine("Hay demasiados elementos seleccionados para poder realizar esta operación")
            sw.Flush()
            Dim resultado As MessageBoxResult
            resultado = MessageBox.Show(
                                    MessageBoxText:=sw.ToString,
                                    caption:=" ¡¡¡ PROBLEMA !!! ",
                                    button:=MessageBoxButton.OK,
                                    icon:=MessageBoxImage.Exclamation,
                                    defaultResult:=MessageBoxResult.OK,
                                    options:=MessageBoxOptions.None
                                   )
        End Using ' SW 
    End Sub

    ''' <summary>
    ''' Counterpart used when no item is selected. Both messages are built line by line in a
    ''' StringWriter that uses the current culture.
    ''' </summary>
    Private Sub Accion_MensajeErrorNINGUNElementoSeleccionado()
        '--SONIDO
        Dim player = New Microsoft.VisualBasic.Devices.Audio
        player.PlaySystemSound(System.Media.SystemSounds.Beep)
        Using sw As New IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
            sw.WriteLine("Problema: ")
            sw.WriteLine("Ningún elemento seleccionado")
            sw.WriteLine("Solución:")
            sw.WriteLine("Por diseño, para realizar esta operación debe haber un único elemento seleccionado")
            sw.Flush()
            Dim resultado As MessageBoxResult
            resultado = MessageBox.Show(
                                    MessageBoxText:=sw.ToString,
                                    caption:=" ¡¡¡ PROBLEMA !!! ",
                                    button:=MessageBoxButton.OK,
                                    icon:=MessageBoxImage.Exclamation,
                                    defaultResult:=MessageBoxResult.OK,
                                    options:=MessageBoxOptions.None
                                   )
        End Using ' SW 
    End Sub

    '*********************************************************************************
    '******************************* SECCION CONTROL DE MENSAJES EN LA CABECERA ******'
    '*********************************************************************************
    ' ESTAS PROPEDADES SON LAS USADAS PARA EL MENSAJE DE PARTE DEL USUARIO en la primera fila 
    '*********************************************************************************
    Public Property ZTituloMensaje As String
        Get
            ' Reads and writes the title text box directly, without a stored copy, so the value is
            ' always what the box currently shows.
            Return TextBoxTitulo.Text
        End Get
        Set(value As String)
            TextBoxTitulo.Text = value
        End Set
    End Property
    Public Property ZTituloVisible As Visibility
        Get
            ' Collapsed also removes the box from layout, while Hidden keeps its space.
            Return TextBoxTitulo.Visibility
        End Get
        Set(value As Visibility)
            TextBoxTitulo.Visibility = value
        End Set
    End Property
    '---------------- PROPEDAD QUE INDICA QUE NO TIENE NADA 
    <Category("Z_DelControl"), Description("Hay algún texto, o esta vació EMPTY")>
    Public Function ZIsEmpty() As Boolean
        Dim Resultado_ As Boolean
        ' True only when the list holds no items; the selection plays no part.
        If Me.ListBoxDatos.Items.Count = 0 Then
            Resultado_ = True
        Else
            Resultado_ = False
        End If
        Return Resultado_
    End Function
    <Category("Z_DelControl"), Description("Poner el control con el valor  por defecto (vació EMPTY)")>
    Public Sub ZClear()
        ' ZClear and ZEmpty both remove all items, which also drops any selection.
        Me.ListBoxDatos.Items.Clear()
    End Sub
    <Category("Z_DelControl"), Description("Poner el control con el valor vació EMPTY")>
    Public Sub ZEmpty()
        Me.ListBoxDatos.Items.Clear()
    End Sub
    '---------------------- 
    <Browsable(False)> Friend Property ZAccesoListBox As ListBox
        Get
            ' Friend access lets code in the same assembly read the internal list or replace the
            ' field. A replacement becomes the target of every member of this class, while the
            ' list already placed in the visual tree stays where it is.
            Return Me.ListBoxDatos
        End Get
        Set(value As ListBox)
            Me.ListBoxDatos = value
        End Set
    End Property
    ReadOnly Property AccesoAlListBoxInterno() As ListBox
        Get
            ' Public read-only view of the same internal list. Changes made through it bypass the
            ' null and duplicate checks of ZAdd and ZAddSinRepetidos.
            Return Me.ListBoxDatos
        End Get
    End Property
    <Browsable(False)> Public Function ZSelectedIndex() As Integer
        ' Returns -1 when nothing is selected; with several items selected, WPF returns the index
        ' of the first item in the current selection.
        Return Me.ListBoxDatos.SelectedIndex
    End Function
    <Browsable(False)> Public Property ZSelectionMode() As System.Windows.Controls.SelectionMode
        Get
            ' Single limits the user to one selected item, matching the one-item rule of the move
            ' and edit routines. Multiple or Extended makes the multi-item delete path reachable.
            Return Me.ListBoxDatos.SelectionMode
        End Get
        Set(value As System.Windows.Controls.SelectionMode)
            Me.ListBoxDatos.SelectionMode = value
        End Set
    End Property
    <Browsable(False)> Public Function ZSelectedItem() As Object
        ' Returns Nothing when no item is selected.
        Return ListBoxDatos.SelectedItem
    End Function

    <Browsable(False)> Public Function ZCount() As Integer
        Return Me.ListBoxDatos.Items.Count
    End Function

    <Browsable(False)> Public Function ZHayAlgunElemento() As Boolean
        ' Equivalent to ZCount() > 0. Any exception is rethrown as a plain Exception whose message
        ' names the module, declaring type and method, then gives the original message and "/Eof";
        ' the original is kept as InnerException. The public members below use this same wrapping.
        Try
            If ZCount() > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Using sw As New IO.StringWriter
                sw.Write("ERROR EN:")
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex.Message)
                sw.WriteLine("/Eof")
                sw.Flush()
                Throw New Exception(sw.ToString, ex)
            End Using
        End Try
    End Function

    Private Sub ControlParametroObjeto(ByRef unObjeto As Object)
        ' Throws ArgumentNullException for Nothing. Callers invoke it before their Try blocks, so
        ' this exception reaches the caller unwrapped.
        If unObjeto Is Nothing Then Throw New System.ArgumentNullException("unObjeto", "no se permiten objetos nulos (Nothing)")
    End Sub

    <Browsable(False)> Public Sub ZAdd(unObjeto As Object)
        ControlParametroObjeto(unObjeto) '<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<< OJO 
        Try
            ' Appends at the end of Items. An exception from the ItemCollection itself, such as
            ' when ItemsSource is in use, is wrapped with the location message.
            Me.ListBoxDatos.Items.Add(unObjeto)
        Catch ex As Exception
            Using sw As New IO.StringWriter
                sw.Write("ERROR EN:")
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex.Message)
                sw.WriteLine("/Eof")
                sw.Flush()
                Throw New Exception(sw.ToString, ex)
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' Adds the object only when no existing item has the same ToString text, and returns True when
    ''' added. A duplicate shows a modal warning and returns False, so callers without a user
    ''' present still get a message box.
    ''' </summary>
    <Browsable(False)> Public Function ZAddSinRepetidos(unObjeto As Object) As Boolean
        ControlParametroObjeto(unObjeto) '<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<< OJO 
        Dim resultado_ As Boolean
        resultado_ = False
        Try
            ' Duplicate detection goes through ZExiste and ZBuscar, which compare text, so two
            ' different objects with equal ToString output count as repeats.
            If Not ZExiste(unObjeto) Then
                ZAdd(unObjeto)
                resultado_ = True
            Else
                resultado_ = False
                Dim resultado As MessageBoxResult
                resultado = MessageBox.Show(
                    MessageBoxText:="Ese objeto ya existe en el control. No se admiten repetidos",
                    caption:="Repetido",
                    button:=MessageBoxButton.OK,
                    icon:=MessageBoxImage.Exclamation,
                    defaultResult:=MessageBoxResult.OK,
                    options:=MessageBoxOptions.None
                   )
            End If
        Catch ex As Exception
            Using sw As New IO.StringWriter
                sw.Write("ERROR EN:")
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex.Message)
                sw.WriteLine("/Eof")
                sw.Flush()
                Throw New Exception(sw.ToString, ex)
            End Using
        End Try
        Return resultado_
    End Function

    <Browsable(False)> Public Function ZMirarUltimo() As Object
        '-> Aqui no en estas proviniendo de un biblioteca de clases
        '   ya no lanzas la exception , el que use la biblioteca tendra que procesar la exception 
        Try
            ' Returns the last item, or Nothing when the list is empty: ZCount() - 1 is then -1,
            ' which ZMirar rejects as out of range.
            Return ZMirar(ZCount() - 1)
        Catch ex As Exception
            Using sw As New IO.StringWriter
                sw.Write("ERROR EN:")
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex.Message)
                sw.WriteLine("/Eof")
                sw.Flush()
                Throw New Exception(sw.ToString, ex)
            End Using
        End Try
    End Function
    ''' <summary>
    ''' Returns Nothing for an empty list or for any index outside 0 to Count - 1, instead of
    ''' throwing.
    ''' </summary>
    <Browsable(False)> Public Function ZMirar(indice As Integer) As Object
        Dim resultado_ As Object = Nothing
        Try
            If ZHayAlgunElemento() Then
                ' And evaluates both sides; that is harmless here, because neither comparison can
                ' fail.
                If indice >= 0 And indice < ZCount() Then
                    resultado_ = New Object
                    resultado_ = Me.ListBoxDatos.Items.Item(indice)
                End If
            End If
        Catch ex As Exception
            Using sw As New IO.StringWriter
                sw.Write("ERROR EN:")
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex.Message)
                sw.WriteLine("/Eof")
                sw.Flush()
                Throw New Exception(sw.ToString, ex)
            End Using
        End Try
        Return resultado_
    End Function

    ''' <summary>
    ''' This is the default property, so callers can write control(2). Reading behaves like ZMirar.
    ''' Writing replaces the item at that position and ignores an out-of-range index, so nothing is
    ''' ever appended. Inside the accessors, GetCurrentMethod reports get_ZItem or set_ZItem in the
    ''' wrapped message.
    ''' </summary>
    <Browsable(False)> Default Public Property ZItem(indice As Integer) As Object
        Get
            Try
                Return ZMirar(indice)
            Catch ex As Exception
                Using sw As New IO.StringWriter
                    sw.Write("ERROR EN:")
                    sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Module.Name)
                    sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name)
                    sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Name)
                    sw.WriteLine(".")
                    sw.WriteLine("MENSAJE DEL SISTEMA: ")
                    sw.WriteLine(ex.Message)
                    sw.WriteLine("/Eof")
                    sw.Flush()
                    Throw New Exception(sw.ToString, ex)
                End Using
            End Try
        End Get
        Set(value As Object)
            Try
                If indice >= 0 And indice < ZCount() Then
                    Me.ListBoxDatos.Items.Item(indice) = value
                End If
            Catch ex As Exception
                Using sw As New IO.StringWriter
                    sw.Write("ERROR EN:")
                    sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Module.Name)
                    sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name)
                    sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Name)
                    sw.WriteLine(".")
                    sw.WriteLine("MENSAJE DEL SISTEMA: ")
                    sw.WriteLine(ex.Message)
                    sw.WriteLine("/Eof")
                    sw.Flush()
                    Throw New Exception(sw.ToString, ex)
                End Using
            End Try
        End Set
    End Property
    '----------------- 
    <Browsable(False)> Public Function ZExtraerUltimo() As Object
        '-> Aqui no en estas proviniendo de un biblioteca de clases
        '   ya no lanzas la exception , el que use la biblioteca tendra que procesar la exception 
        Try
            ' Removes and returns the last item, which makes the list usable as a stack with ZAdd
            ' as push. Example: [A,B,C] returns C and leaves [A,B]. On an empty list the index is
            ' -1, the result is Nothing and nothing changes.
            Return ZExtraer(ZCount() - 1)
        Catch ex As Exception
            Using sw As New IO.StringWriter
                sw.Write("ERROR EN:")
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex.Message)
                sw.WriteLine("/Eof")
                sw.Flush()
                Throw New Exception(sw.ToString, ex)
            End Using
        End Try
    End Function
    ''' <summary>
    ''' Follows the same bounds rules as ZMirar, but also removes the item at the index with
    ''' RemoveAt, which shifts later items down by one.
    ''' </summary>
    <Browsable(False)> Public Function ZExtraer(indice As Integer) As Object
        Dim resultado_ As Object = Nothing
        Try
            If ZHayAlgunElemento() Then
                If indice >= 0 And indice < ZCount() Then
                    resultado_ = New Object
                    resultado_ = Me.ListBoxDatos.Items.Item(indice)
                    Me.ListBoxDatos.Items.RemoveAt(indice)
                End If
            End If
        Catch ex As Exception
            Using sw As New IO.StringWriter
                sw.Write("ERROR EN:")
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex.Message)
                sw.WriteLine("/Eof")
                sw.Flush()
                Throw New Exception(sw.ToString, ex)
            End Using
        End Try
        Return resultado_
    End Function
    Public Overrides Function ToString() As String
        Try
            ' Reports the count, for example "Hay 3 elementos en la colección" for three items.
            Return "Hay " & ZCount() & " elementos en la colección"
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Linear search by text. It returns the index of the first item whose ToString equals that of
    ''' unObjeto, compared ordinally and case-sensitively, or -1 if there is none. Example: items
    ''' with text "a", "b", "b" searched with "b" give 1.
    ''' </summary>
    <Browsable(False)> Public Function ZBuscar(unObjeto As Object) As Integer
        ControlParametroObjeto(unObjeto) '<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<< OJO 
        Dim resultado_ As Integer
        Dim encontrado_ As Boolean = False
        Dim indice As Integer = ZCount() - 1
        Dim item As String
        Dim buscar = unObjeto.ToString()
        Try
            ' The loop variable is the return value itself, so on a match Exit For leaves it at
            ' the matching index.
            For resultado_ = 0 To indice
                item = Me.ListBoxDatos.Items.Item(resultado_).ToString()
                If String.Equals(item, buscar) Then
                    encontrado_ = True
                    Exit For
                End If
            Next
            ' Without this line, a miss would return Count, the value the loop variable holds
            ' after running past indice. On an empty list indice is -1, the body never runs, and
            ' -1 is set here as well.
            If encontrado_ = False Then resultado_ = -1
        Catch ex As Exception
            Dim ms As String
            Using sw As New IO.StringWriter
                sw.Write("ERROR EN:")
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex.Message)
                sw.WriteLine("/Eof")
                sw.Flush()
                ms = sw.ToString
            End Using
            Throw New Exception(ms, ex)
        End Try
        Return resultado_
    End Function

    <Browsable(False)> Public Function ZExiste(unObjeto As Object) As Boolean
        ControlParametroObjeto(unObjeto) '<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<< OJO 
        Dim resultado_ As Boolean
        '-- asumamos la exitencia el caso mas probable (necesario por eficiencia)
        '-- no lo busquemos , comencemos por el caso mas probable 
        resultado_ = True
        '---- busco 
        Try
            ' Starts as True and becomes False only when ZBuscar returns -1. Exceptions from the
            ' search are wrapped a second time, so the message nests both locations.
            If ZBuscar(unObjeto) = -1 Then resultado_ = False
        Catch ex As Exception
            Using sw As New IO.StringWriter
                sw.Write("ERROR EN:")
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex.Message)
                sw.WriteLine("/Eof")
                sw.Flush()
                Throw New Exception(sw.ToString, ex)
            End Using
        End Try
        Return resultado_
    End Function
    '--- caso que reemplazamos un elemento por otro , el nuevo debe ir en la misma 
    '--- posicion  
    <Browsable(False)> Public Sub ZReemplazar(unObjetoViejo As Object, unObjetoNuevo As Object)
        ' Replaces the first item whose text matches unObjetoViejo, so the new item keeps the same
        ' position; with no match, the new item is appended instead. Example: [A,B,C] with B
        ' replaced by X finds index 1, removal gives [A,C], insertion gives [A,X,C], and index 1
        ' is selected.
        ControlParametroObjeto(unObjetoViejo) '<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<< OJO 
        ControlParametroObjeto(unObjetoNuevo) '<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<< OJO 
        Try
            Dim indice_ As Integer = ZBuscar(unObjetoViejo)
            If indice_ = -1 Then
                ZAdd(unObjetoNuevo)
            Else
                ' Remove works by object equality, while indice_ came from the text match in
                ' ZBuscar.
                Me.ListBoxDatos.Items.Remove(unObjetoViejo)
                ' Once the only item is removed, the list is empty and ZAdd appends the new one;
                ' no selection is set in this branch.
                If Me.ListBoxDatos.Items.Count = 0 Then
                    ZAdd(unObjetoNuevo)
                Else
                    Me.ListBoxDatos.Items.Insert(indice_, unObjetoNuevo)
                    Me.ListBoxDatos.SelectedIndex = indice_
                End If ' INNER
            End If ' FIRST
        Catch ex As Exception
            Using sw As New IO.StringWriter
                sw.Write("ERROR EN:")
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex.Message)
                sw.WriteLine("/Eof")
                sw.Flush()
                Throw New Exception(sw.ToString, ex)
            End Using
        End Try
    End Sub
    ''' <summary>
    ''' Copies the items in display order into a new ArrayList, which is empty when the list is
    ''' empty. It walks with the ItemCollection's current-item pointer, so after the call that
    ''' pointer sits past the last item.
    ''' </summary>
    <Browsable(False)> Public Function ZToArrayList() As ArrayList
        Dim resultado_ As ArrayList
        Try
            resultado_ = New ArrayList
            '*******************************************************
            ' 1- ponme de forma explicita el current al primero 
            '*******************************************************
            If Me.ListBoxDatos.Items.MoveCurrentToFirst() Then
                resultado_.Add(Me.ListBoxDatos.Items.CurrentItem) '<--primero 
                ' MoveCurrentToNext returns False once the pointer moves beyond the last item,
                ' which ends the loop.
                Do While Me.ListBoxDatos.Items.MoveCurrentToNext '<<-- coge el current y hazlo currente al proximo
                    resultado_.Add(Me.ListBoxDatos.Items.CurrentItem)
                Loop
            End If
        Catch ex As Exception
            Using sw As New IO.StringWriter
                sw.Write("ERROR EN:")
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex.Message)
                sw.WriteLine("/Eof")
                sw.Flush()
                Throw New Exception(sw.ToString, ex)
            End Using
        End Try
        Return resultado_
    End Function

    '--- carga en el control una arraylist 
    <Browsable(False)> Public Sub ZFromArrayList(unArrayList As ArrayList)
        Dim iterador_ As IEnumerator = Nothing
        Try
            ' Nothing or an empty ArrayList leaves the current items in place. Only a non-empty
            ' list clears the control and loads its elements in their original order.
            If unArrayList IsNot Nothing Then
                If unArrayList.Count > 0 Then
                    Me.ListBoxDatos.Items.Clear()
                    iterador_ = unArrayList.GetEnumerator()
                    ' Reset places the enumerator before the first element, the same state a new
                    ' enumerator starts in, so the first MoveNext yields element 0.
                    iterador_.Reset()
                    Do While (iterador_.MoveNext())
                        Me.ListBoxDatos.Items.Add(iterador_.Current)
                    Loop
                End If
            End If
        Catch ex As Exception
            Using sw As New IO.StringWriter
                sw.Write("ERROR EN:")
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex.Message)
                sw.WriteLine("/Eof")
                sw.Flush()
                Throw New Exception(sw.ToString, ex)
            End Using
        Finally
            If iterador_ IsNot Nothing Then
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Overridable, so a derived control can change how the list is saved. It asks for a file name;
    ''' only when the dialog returns True are the items copied with ZToArrayList and handed to the
    ''' serializer for the chosen file.
    ''' </summary>
    <Browsable(False)> Public Overridable Sub ZSoapSaveFileDialog()
        Try
            Using FileDialog As New Util.NomFic.NombreDeFicheroSaveFileDialog2021()
                '--- la extensio tiene que estar entre comillas si quieres que ponga el punto antes de la extension
                FileDialog.DefaultExtension = ".soap"
                '--- rellenar el file dialog 
                FileDialog.DefaultTituloVentanaFileDialog = "Serializar (save) en formato soap"
                ' ShowDialog is matched against True, False and Nothing; only True leads to
                ' writing, and False or Nothing does nothing.
                Select Case FileDialog.ShowDialog()
                    Case True
                        '--- crear el serializador 
                        Using miLibreriaSerializasoap As New Util.IO.Soap.SerializaSoap(FileDialog.NombreFicheroFileInfo)
                            '--- mete en la propiedad el objeto que se va a almacenar 
                            miLibreriaSerializasoap.ObjetoQueSeSerializa = Me.ZToArrayList()
                            '--- ejecuta el trabajo con el objeto 
                            miLibreriaSerializasoap.ExecuteTrabajo()
                        End Using
                    Case False, Nothing
                        '--- bueno estoy parado, estoy a la espera 
                End Select
            End Using
        Catch ex As Exception
            Using sw As New IO.StringWriter
                sw.Write("ERROR EN:")
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex.Message)
                sw.WriteLine("/Eof")
                sw.Flush()
                Throw New Exception(sw.ToString, ex)
            End Using
        End Try


    End Sub
    ''' <summary>
    ''' The reverse of ZSoapSaveFileDialog: after a confirmed file choice, the stored object is
    ''' read, must be an ArrayList, and its elements replace the list through ZFromArrayList. A file
    ''' holding an empty ArrayList leaves the current items untouched.
    ''' </summary>
    <Browsable(False)> Public Overridable Sub ZSoapOpenFileDialog()
        Dim ArraySerializado_ As New ArrayList

        Try
            Using FileDialog As New Util.NomFic.NombreDeFicheroOpenFileDialog2021()
                FileDialog.DefaultTituloVentanaFileDialog = "Deserializar (load) un objeto grabado en formato SOAP"
                FileDialog.DefaultExtension = ".soap"

                Select Case FileDialog.ShowDialog()
                    Case True
                        '--- crear el serializador 
                        Using miLibreriaSerializasoap As New Util.IO.Soap.DeserializaSoap(FileDialog.NombreFicheroFileInfo)
                            '--- ejecuta el trabajo con el objeto 
                            miLibreriaSerializasoap.ExecuteTrabajo()
                            ' CType throws InvalidCastException when the read object is not an
                            ' ArrayList. That is wrapped by the Catch below and, through the open
                            ' command, ends as ZEventoLoadFileSoap.
                            ArraySerializado_ = CType(miLibreriaSerializasoap.ObjetoQueSeDeserializa, ArrayList)
                        End Using
                        '--- carga en el control lo leido 
                        Me.ZFromArrayList(ArraySerializado_)
                    Case False, Nothing
                        '--- bueno estoy parado, estoy a la espera 
                End Select
            End Using
        Catch ex As Exception
            Using sw As New IO.StringWriter
                sw.Write("ERROR EN:")
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", Reflection.MethodInfo.GetCurrentMethod().Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex.Message)
                sw.WriteLine("/Eof")
                sw.Flush()
                Throw New Exception(sw.ToString, ex)
            End Using
        End Try
    End Sub

End Class
