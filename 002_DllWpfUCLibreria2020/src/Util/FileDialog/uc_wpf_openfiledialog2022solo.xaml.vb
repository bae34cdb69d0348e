Imports System.Windows
Imports System.Windows.Controls
Imports System.IO

Namespace Util.FileDialog

    <Obsolete("Hay que actualizarla como esta [Uc_Wpf_OpenFileDialog2020] para poder hacer un bindin y la posición de los botones ")>
    Public Class Uc_Wpf_OpenFileDialog2022Solo
        Inherits UserControl

        'Estos dos valores almacenan cierto estado de las variables
        Private UltimoNombreFicheroSeleccionado As String = String.Empty 'Sirve para saber que último fichero hemos seleccionada.


        Public Sub New()
            ' Llamada necesaria al Diseñador.
            InitializeComponent()
            'Vamos a inicializar los controles para terminar de ajustar la vista.
            'Escondemos el botón de Error, así sólo pasa a visible cuando hay algún error.
            ButtonError.Visibility = Visibility.Hidden
            ' Spell checking is off by default, since file paths would otherwise be underlined.
            ZSpellCheck = False
            ZResetError()
        End Sub


        Public Sub ZClear()
            ControlLocalTextBox.Clear()
        End Sub


        ''' <summary>
        ''' Every resize moves the caret to the end of the text and takes keyboard focus.
        ''' </summary>
        Private Sub Uc_Wpf_OpenFileDialog2022Solo_SizeChanged(ByVal sender As Object, ByVal e As SizeChangedEventArgs) Handles Me.SizeChanged
            'Pasa el foco al textbox que no tiene borde
            ControlLocalTextBox.SelectionStart = ControlLocalTextBox.Text.Length
            ControlLocalTextBox.SelectionLength = 0
            ControlLocalTextBox.Focus()
        End Sub


        Private Sub TextBoxEntraDirectorio_TextChanged(sender As Object, e As TextChangedEventArgs) Handles ControlLocalTextBox.TextChanged
            OnZTextChanged()
            ' Marking the inner TextChanged as handled keeps ancestors from also receiving the
            ' TextBox's own event; the host should listen to ZTextChanged instead.
            e.Handled = True
        End Sub


        ''' <summary>
        ''' Handlers are stored on the routed event rather than in a delegate field, so the empty
        ''' RaiseEvent block is never used; raising always goes through the matching OnZ... method
        ''' and MyBase.RaiseEvent.
        ''' </summary>
        Public Custom Event ZTextChanged As RoutedEventHandler
            AddHandler(ByVal value As RoutedEventHandler)
                Me.AddHandler(ZTextChangedEventArgs, value)
            End AddHandler
            RemoveHandler(ByVal value As RoutedEventHandler)
                Me.RemoveHandler(ZTextChangedEventArgs, value)
            End RemoveHandler
            RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            End RaiseEvent
        End Event
        ''' <summary>
        ''' This event bubbles, so a parent element can handle ZTextChanged for any number of these
        ''' controls.
        ''' </summary>
        Private Shared ReadOnly ZTextChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZTextChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_OpenFileDialog2022Solo))
        Protected Sub OnZTextChanged()
            MyBase.RaiseEvent(New RoutedEventArgs(ZTextChangedEventArgs))
        End Sub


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
        Private Shared ReadOnly ZBotonBorrarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonBorrarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_OpenFileDialog2022Solo))
        Protected Sub OnZBotonBorrarPulsado()
            MyBase.RaiseEvent(New RoutedEventArgs(ZBotonBorrarPulsadoEventArgs))
        End Sub


        Public Custom Event ZBotonShowDialogPulsadoStarting As RoutedEventHandler
            AddHandler(ByVal value As RoutedEventHandler)
                Me.AddHandler(ZBotonShowDialogPulsadoStartingEventArgs, value)
            End AddHandler
            RemoveHandler(ByVal value As RoutedEventHandler)
                Me.RemoveHandler(ZBotonShowDialogPulsadoStartingEventArgs, value)
            End RemoveHandler
            RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            End RaiseEvent
        End Event
        Private Shared ReadOnly ZBotonShowDialogPulsadoStartingEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonShowDialogPulsadoStarting", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_OpenFileDialog2022Solo))
        Protected Sub OnZBotonShowDialogPulsadoStarting()
            MyBase.RaiseEvent(New RoutedEventArgs(ZBotonShowDialogPulsadoStartingEventArgs))
        End Sub


        Public Custom Event ZBotonShowDialogPulsadoCompleted As RoutedEventHandler
            AddHandler(ByVal value As RoutedEventHandler)
                Me.AddHandler(ZBotonShowDialogPulsadoCompletedEventArgs, value)
            End AddHandler
            RemoveHandler(ByVal value As RoutedEventHandler)
                Me.RemoveHandler(ZBotonShowDialogPulsadoCompletedEventArgs, value)
            End RemoveHandler
            RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            End RaiseEvent
        End Event
        Private Shared ReadOnly ZBotonShowDialogPulsadoCompletedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonShowDialogPulsadoCompleted", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_OpenFileDialog2022Solo))
        Protected Sub OnZBotonShowDialogPulsadoCompleted()
            MyBase.RaiseEvent(New RoutedEventArgs(ZBotonShowDialogPulsadoCompletedEventArgs))
        End Sub


        'Si se activa esto de manera ESTATICA el control muestra lineas rojas debajo de las palabras mal escritas.
        Public Property ZSpellCheck As Boolean
            Get
                Return Me.ControlLocalTextBox.SpellCheck.IsEnabled
            End Get
            Set(value As Boolean)
                Me.ControlLocalTextBox.SpellCheck.IsEnabled = value
            End Set
        End Property


        'Propiedad que se implementa para "Acotar" el concepto de Text hacia los usuarios de este control
        'Hay que tener cuidado con los punteros, por ejemplo tiene que tenerse en cuenta que Mi_Clase.Text = "hola" || Dim temp as String = Mi_Clase.Text: temp = "otro valor" sin embargo el valor de Mi_Clase.Text = "hola" eso pasa ya que no se entrega un puntero a la variable de texto sino que se entrega el valor "solo" y por tanto ya no hay compartición de una misma variable de texto como ocurre con otros datos como los campos de listas
        Public Property ZText As String
            Get
                ' Returns an empty string or False when the inner TextBox is absent, instead of
                ' throwing.
                Return If(ControlLocalTextBox Is Nothing, String.Empty, ControlLocalTextBox.Text)
            End Get
            Set(value As String)
                If (Not ControlLocalTextBox Is Nothing) Then
                    ControlLocalTextBox.Text = value
                End If
            End Set
        End Property

        '''<summary>Si esta marcada la IsReadOnly la caja de texto no se puede borrar es como decir que tiene un protegido contra borrado, por defecto esta funciona descativada</summary>
        Public Property ZIsReadOnly As Boolean
            Get
                Return If(ControlLocalTextBox Is Nothing, False, ControlLocalTextBox.IsReadOnly)
            End Get
            Set(value As Boolean)
                If (Not ControlLocalTextBox Is Nothing) Then
                    ControlLocalTextBox.IsReadOnly = value
                End If
            End Set
        End Property


        Private Sub OpcionMenuSiempreSeEjecutaCmd_CanExecute(ByVal sender As Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
            If ControlLocalTextBox Is Nothing Then
                e.CanExecute = False
            Else
                e.CanExecute = True
            End If
            e.Handled = True
        End Sub


        ''' <summary>
        ''' Delete is enabled only when the box holds at least one character. Whitespace alone still
        ''' counts as text here.
        ''' </summary>
        Private Sub OpcionMenuDebeHaberAlgunTextoEnElTextBox_CanExecute(ByVal sender As Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
            If ControlLocalTextBox Is Nothing Then
                e.CanExecute = False
            Else
                If ControlLocalTextBox.Text.Length > 0 Then
                    e.CanExecute = True
                Else
                    e.CanExecute = False
                End If
            End If
            e.Handled = True
        End Sub


        Private Sub MenuFicheroOpenCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
            OnZBotonShowDialogPulsadoStarting()
            ' The remembered name is only a fallback. Text in the box, even if typed or dropped,
            ' takes precedence when it is not blank.
            Dim dlg As New Microsoft.Win32.OpenFileDialog With {.FileName = UltimoNombreFicheroSeleccionado, .Filter = "Todos los ficheros (.*)|*.*"}
            If Not String.IsNullOrWhiteSpace(ControlLocalTextBox.Text) Then
                dlg.FileName = ControlLocalTextBox.Text
            End If
            ' ShowDialog returns a nullable Boolean. Cancel or close gives False or Nothing, which
            ' leaves the text and the remembered name unchanged.
            If dlg.ShowDialog() = True Then
                ' Setting Text here raises ZTextChanged before ZBotonShowDialogPulsadoCompleted.
                ControlLocalTextBox.Text = dlg.FileName
                ControlLocalTextBox.SelectionStart = ControlLocalTextBox.Text.Length
                ControlLocalTextBox.SelectionLength = 0
                ControlLocalTextBox.Focus()
                UltimoNombreFicheroSeleccionado = dlg.FileName
            End If
            ' Completed is raised whether or not a file was chosen, so every Starting is paired
            ' with one Completed.
            OnZBotonShowDialogPulsadoCompleted()
            e.Handled = True
        End Sub


        Private Sub MenuEdicionDeleteCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
            ControlLocalTextBox.Clear()
            ' Forgetting the last name makes the next dialog open with no preset file name.
            UltimoNombreFicheroSeleccionado = String.Empty
            OnZBotonBorrarPulsado()
            e.Handled = True
        End Sub


        Public Function ZIsEmpty() As Boolean
            ' Text made only of spaces counts as empty.
            Return String.IsNullOrWhiteSpace(Me.ZText)
        End Function


        'Prueba de impresión de datos tipo MesageBox
        'Vamos a mostrar el texto del botón en una ventana, en el click de ese botón.
        Private Sub ButtonError_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
            MessageBox.Show(Me.DescripcionDelError, "ERROR", MessageBoxButton.OK, MessageBoxImage.Hand, MessageBoxResult.OK, MessageBoxOptions.None)
            e.Handled = True
        End Sub


        '''<summary>Nos muestra una descripción del error.</summary>
        Private Property DescripcionDelError As String

        '''<summary>Nos indica que el control tiene errores.</summary>
        Public ReadOnly Property ZHayErrores As Boolean
            Get
                ' ZSetError with a blank message still shows the error button, but this property
                ' then reports no errors.
                Return Not String.IsNullOrWhiteSpace(Me.DescripcionDelError)
            End Get
        End Property

        Public Sub ZSetError(ByVal mensaje As String)
            DescripcionDelError = mensaje
            ButtonError.ToolTip = mensaje
            ButtonError.Visibility = Visibility.Visible
        End Sub

        Public Sub ZResetError()
            DescripcionDelError = String.Empty
            ' This tooltip is set while the button is hidden and is replaced by the next ZSetError
            ' message.
            Me.ButtonError.ToolTip = "[Error] El nombre de fichero tiene algún error [Normalmente esta vacío]"
            ButtonError.Visibility = Visibility.Hidden
        End Sub


        ''' <summary>
        ''' Handling DragOver here stops the TextBox's built-in text drag handling from acting on
        ''' the file drag.
        ''' </summary>
        Private Sub EventoPreviewDragOver(ByVal sender As Object, ByVal args As DragEventArgs)
            args.Effects = If(String.IsNullOrWhiteSpace(GetFicheroArrastrado(args)), DragDropEffects.None, DragDropEffects.Copy)
            args.Handled = True
        End Sub


        Private Sub EventoPreviewDragEnter(ByVal sender As Object, ByVal args As DragEventArgs)
            ' The drop cursor shows Copy only when the dragged data resolves to an existing file.
            If String.IsNullOrWhiteSpace(GetFicheroArrastrado(args)) Then
                args.Effects = DragDropEffects.None
            Else
                args.Effects = DragDropEffects.Copy
            End If
            args.Handled = True
        End Sub


        Private Sub EventoPreviewDrop(ByVal sender As Object, ByVal args As DragEventArgs)
            Dim probablefichero = GetFicheroArrastrado(args)
            ' A drop that does not resolve to a file leaves the current text untouched.
            If Not String.IsNullOrWhiteSpace(probablefichero) Then
                ZText = probablefichero
            End If
            args.Handled = True
        End Sub


        Private Function GetFicheroArrastrado(ByVal args As DragEventArgs) As String
            Dim ficherorecibido As String = String.Empty
            Dim ficherodevuelto As String

            If args.Data.GetDataPresent(DataFormats.FileDrop, True) Then
                Dim fileNames As String() = TryCast(args.Data.GetData(DataFormats.FileDrop, True), String())
                ' A drop of several files is rejected. The code then falls through to the text
                ' format.
                If fileNames.Length = 1 Then
                    ficherorecibido = fileNames(0)
                End If
            End If
            ' Dragged plain text is accepted when it names an existing file. An example is a path
            ' selected in another editor.
            If String.IsNullOrWhiteSpace(ficherorecibido) Then
                If args.Data.GetDataPresent(DataFormats.Text, True) Then
                    ficherorecibido = TryCast(args.Data.GetData(DataFormats.Text, True), String)
                End If
            End If
            ficherodevuelto = AuxExtraerNombreFichero(ficherorecibido)
            Return ficherodevuelto
        End Function


        Private Function AuxExtraerNombreFichero(ByVal textorecibido As String) As String
            Dim ficherodevuelto As String = String.Empty
            If Not String.IsNullOrWhiteSpace(textorecibido) Then
                ' A relative name is resolved against the current directory, so FullName returns
                ' an absolute path. For example, "a.txt" with a current directory of C:\w gives
                ' C:\w\a.txt. Text that is no valid path yields an empty string too.
                Try
                    Dim InfoFicheroRecibido As New FileInfo(textorecibido)
                    InfoFicheroRecibido.Refresh()
                    ' Exists is False for directories and missing files, so either one yields an
                    ' empty string and is ignored by the callers.
                    If InfoFicheroRecibido.Exists = True Then
                        ficherodevuelto = InfoFicheroRecibido.FullName
                    End If
                Catch ex As ArgumentException
                Catch ex As NotSupportedException
                Catch ex As PathTooLongException
                End Try
            End If
            Return ficherodevuelto
        End Function


        Public Function ZValidate() As ValidationResult
            If (ControlLocalTextBox Is Nothing) Then
                Return New ValidationResult(False, "El control (ControlLocalTextBox) tiene un valor NULL")
            Else
                ' The rule is disposed after each call, and validation uses the current UI
                ' culture.
                Using ConvertToFileInfoValidationRule As New StringConvertToFileInfoValidationRule
                    Return ConvertToFileInfoValidationRule.Validate(Me.ControlLocalTextBox.Text, Globalization.CultureInfo.CurrentCulture)
                End Using
            End If
        End Function


        Public ReadOnly Property ZIsValid As Boolean
            Get
                ' Each read runs the validation again. Nothing is cached between reads.
                Return ZValidate().IsValid
            End Get
        End Property

    End Class

End Namespace
