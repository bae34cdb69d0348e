Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports Dll_Wpf_UC_Libreria_2020.LayerModelo
Imports Dll_Wpf_UC_Libreria_2020.Util.FileDialog
Imports Microsoft.Win32

Public Class Uc_Wpf_OpenFileDialog2020
    Implements IMyTextBox

#Region "CREACION DE EVENTOS DE LA CLASE"

    ''' <summary>
    ''' Routed events are registered once per owner type, and each name must be unique for that
    ''' owner.
    ''' </summary>
    Private Shared ReadOnly ZTextChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZTextChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_OpenFileDialog2020))
    Private Shared ReadOnly ZBotonBorrarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonBorrarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_OpenFileDialog2020))
    Private Shared ReadOnly ZBotonShowDialogPulsadoStartingEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonShowDialogPulsadoStarting", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_OpenFileDialog2020))
    Private Shared ReadOnly ZBotonShowDialogPulsadoCompletedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonShowDialogPulsadoCompleted", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_OpenFileDialog2020))
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_OpenFileDialog2020))

    'Evento cuando se cambia el texto
    Public Custom Event ZTextChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZTextChangedEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZTextChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        End RaiseEvent
    End Event

    'Lanza el evento cuando se cambia el texto
    Protected Sub OnZTextChanged()
        Me.RaiseEvent(New RoutedEventArgs(ZTextChangedEventArgs))
    End Sub

    'Evento cuando se pulsó el boton de borrar del textBox
    Public Custom Event ZBotonBorrarPulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonBorrarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonBorrarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        End RaiseEvent
    End Event

    'Evento cuando se pulsó el boton de borrar del textBox
    Protected Sub OnZBotonBorrarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonBorrarPulsadoEventArgs))
    End Sub

    'Evento cuando se pulsó el boton de showdialog para mostrar la pantalla de busqueda
    Public Custom Event ZBotonShowDialogPulsadoStarting As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonShowDialogPulsadoStartingEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonShowDialogPulsadoStartingEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        End RaiseEvent
    End Event

    'Evento cuando se pulsó el boton de showdialog para mostrar la pantalla de busqueda
    Protected Sub OnZBotonShowDialogPulsadoStarting()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonShowDialogPulsadoStartingEventArgs))
    End Sub

    'Evento cuando se pulsó el boton de showdialog para mostrar la pantalla de busqueda
    Public Custom Event ZBotonShowDialogPulsadoCompleted As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonShowDialogPulsadoCompletedEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonShowDialogPulsadoCompletedEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        End RaiseEvent
    End Event

    'Evento cuando se pulsó el boton de showdialog para mostrar la pantalla de busqueda
    Protected Sub OnZBotonShowDialogPulsadoCompleted()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonShowDialogPulsadoCompletedEventArgs))
    End Sub

    'Evento cuando se cambia el valor del UC
    Public Shadows Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        End RaiseEvent
    End Event

    'Evento cuando se cambia el valor del UC
    Protected Sub OnValueChanged()
        Me.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub

    ''' <summary>
    ''' The inner event is marked handled so it stops bubbling, and ZValueChanged is raised again
    ''' with this control as its source.
    ''' </summary>
    Private Sub ControlLocalTextBox_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlLocalTextBox.ZValueChanged
        e.Handled = True
        OnValueChanged()
    End Sub

#End Region

    'Esta variable sirve para guardar el ultimo nombre abierto por el OpenFileDialog
    Private UltimoNombreFicheroSeleccionado As String = String.Empty

    ''' <summary>
    ''' Constructor del UserControlWidthControls
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        ' --- Usuario
        ButtonError.Visibility = Visibility.Collapsed

        'Solo deja correcciones de ortográficas cuando lo estableces
        ZSpellCheck = False

        'Pone el estado normal del Control
        ZResetError()

    End Sub

#Region "CUSTOM EVENTS DE LOS CONTROLES HIJOS"

    'Cada vez que cambia el valor del TextBox hay que generar el text completo
    Private Sub TextBoxEntraDirectorio_TextChanged(sender As Object, e As TextChangedEventArgs) Handles ControlLocalTextBox.TextChanged
        ' The inner TextChanged is replaced by ZTextChanged; marking it handled stops it bubbling
        ' past this control.
        OnZTextChanged()
        e.Handled = True
    End Sub

#End Region

#Region "CUSTOM PROPIEDADES IMytextbox"

    ''' <summary>
    ''' Obtiene o establece un valor que indica si la revisión ortográfica de WPF está habilitada en un control de TextBox.  (los comandos del menú contextual son los que no se visualizan en el TextBox si se deshabilita el SpellCheck)
    ''' </summary>
    ''' <command>Object.ZSpellCheck = value</command>
    Public Property ZSpellCheck As Boolean Implements IMyTextBox.ZSpellCheck
        Get
            Return ControlLocalTextBox.ZSpellCheck
        End Get
        Set(ByVal value As Boolean)
            ControlLocalTextBox.ZSpellCheck = value
        End Set
    End Property

    ''' <summary>
    ''' Obtiene o establece el contenido de texto de TextBoxFilters.
    ''' </summary>
    ''' <command>Object.ZText = value</command>
    Public Property ZText As String Implements IMyTextBox.ZText
        Get
            ' The inner text box is a named child of the XAML; these guards give defaults before
            ' it exists.
            If ControlLocalTextBox Is Nothing Then Return String.Empty
            Return ControlLocalTextBox.Text
        End Get
        Set(ByVal value As String)
            If ControlLocalTextBox Is Nothing Then Exit Property
            ControlLocalTextBox.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Obtiene o establece un valor que indica si el texto del formulario se puede modificar o no.
    ''' </summary>
    ''' <command>Object.IsReadOnly = value</command>
    Public Property ZIsReadOnly As Boolean Implements IMyTextBox.ZIsReadOnly
        Get
            If ControlLocalTextBox Is Nothing Then Return False
            Return ControlLocalTextBox.IsReadOnly
        End Get
        Set(ByVal value As Boolean)
            If ControlLocalTextBox Is Nothing Then Exit Property
            ControlLocalTextBox.IsReadOnly = value
        End Set
    End Property

    ''' <summary>
    ''' Obtiene o establece el pincel utilizado para rellenar el fondo de un UserControlWidthControls.
    ''' </summary>
    ''' <command>Object.ZBackground = value</command>
    Public Property ZBackground As Media.Brush Implements IMyTextBox.ZBackground
        Get
            Return ControlLocalTextBox.Background
        End Get
        Set(ByVal value As Media.Brush)
            ControlLocalTextBox.Background = value
        End Set
    End Property

    ''' <summary>
    ''' Obtiene o establece el texto seleccionado en TextBoxFilters.
    ''' </summary>
    ''' <command>Object.ZSelectedText = value</command>
    Public Property ZSelectedText As String Implements IMyTextBox.ZSelectedText
        Get
            Return ControlLocalTextBox.SelectedText
        End Get
        Set(ByVal value As String)
            ControlLocalTextBox.SelectedText = value
        End Set
    End Property

    ''' <summary>
    ''' Obtiene o establece la posición del primer carácter seleccionado actualmente en TextBoxFilters.
    ''' </summary>
    ''' <command>Object.ZSelectionStart = value</command>
    Public Property ZSelectionStart As Integer Implements IMyTextBox.ZSelectionStart
        Get
            ' Nothing converts to 0 for an Integer return.
            If ControlLocalTextBox Is Nothing Then Return Nothing
            Return ControlLocalTextBox.SelectionStart
        End Get
        Set(ByVal value As Integer)
            ControlLocalTextBox.SelectionStart = value
        End Set
    End Property

    ''' <summary>
    ''' Obtiene o establece el número de caracteres seleccionados en TextBoxFilters.
    ''' </summary>
    ''' <command>Object.ZSelectionLength = value</command>
    Public Property ZSelectionLength As Integer Implements IMyTextBox.ZSelectionLength
        Get
            If ControlLocalTextBox Is Nothing Then Return Nothing
            Return ControlLocalTextBox.SelectionLength
        End Get
        Set(ByVal value As Integer)
            ControlLocalTextBox.SelectionLength = value
        End Set
    End Property

    ''' <summary>
    ''' Obtiene o establece un valor que indica si el texto se ajusta al tamaño de la ventana o si se amplía horizontalmente la ventana.
    ''' </summary>
    ''' <command>Object.ZTextWrapping = value</command>
    Public Property ZTextWrapping As TextWrapping Implements IMyTextBox.ZTextWrapping
        Get
            ' Nothing converts to the enum's zero value here, not to an unset state.
            If ControlLocalTextBox Is Nothing Then Return Nothing
            Return ControlLocalTextBox.ZTextWrapping
        End Get
        Set(ByVal value As TextWrapping)
            ControlLocalTextBox.ZTextWrapping = value
        End Set
    End Property

#End Region

#Region "CUSTOM METODOS IMytextbox"

    ''' <summary>
    ''' Desplaza el contenido del objeto UserControlWidthControls para mostrar la última línea. 
    ''' </summary>
    ''' <command>Object.ZScrollToEnd()</command>
    Public Sub ZScrollToEnd() Implements IMyTextBox.ZScrollToEnd
        If ControlLocalTextBox Is Nothing Then Exit Sub
        ControlLocalTextBox.ScrollToEnd()
    End Sub

    ''' <summary>
    ''' Borra el contenido actual de TextBoxFilters.
    ''' </summary>
    ''' <command>Object.ZClear()</command>
    Public Sub ZClear() Implements IMyTextBox.ZClear
        If ControlLocalTextBox Is Nothing Then Exit Sub
        ControlLocalTextBox.Clear()
    End Sub

    ''' <summary>
    ''' Copia todo el contenido actual de TextBoxFilters al Portapapeles.
    ''' </summary>
    Public Sub ZCopyAll() Implements IMyTextBox.ZCopyAll
        ControlLocalTextBox.ZCopyAll()
    End Sub

    ''' <summary>
    ''' Selecciona todo el contenido del UserControlWidthControls.
    ''' </summary>
    ''' <command>Object.ZSelectAll()</command>
    Public Sub ZSelectAll() Implements IMyTextBox.ZSelectAll
        If ControlLocalTextBox Is Nothing Then Exit Sub
        ControlLocalTextBox.ZSelectAll()
    End Sub

#Region "CUSTOM OPCIONES MENU CONTEXTUAL"

    ''' <summary>
    ''' Open stays enabled whenever the inner text box exists, whatever its contents.
    ''' </summary>
    Private Sub OpcionMenuSiempreSeEjecutaCmd_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        If ControlLocalTextBox Is Nothing Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If

        ' Marking CanExecute handled stops the query routing to ancestors, so this control alone
        ' decides the state.
        e.Handled = True
    End Sub

    Private Sub OpcionMenuDebeHaberAlgunTextoEnElTextBox_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        If ControlLocalTextBox Is Nothing Then
            e.CanExecute = False
        Else
            ' Delete is enabled by any text at all, whitespace included.
            If ControlLocalTextBox.ZText.Length > 0 Then
                e.CanExecute = True
            Else
                e.CanExecute = False
            End If

        End If

        e.Handled = True
    End Sub

    Private Sub MenuFicheroOpenCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' Starting is always raised before the dialog opens, and Completed after it closes,
        ' whether the user accepted or cancelled.
        OnZBotonShowDialogPulsadoStarting()

        ' Configura the OpenFileDialog
        Dim dialogoFichero = New OpenFileDialog With {
            .FileName = Me.UltimoNombreFicheroSeleccionado,
            .Filter = "Todos los ficheros (.*)|*.*"
        }

        ' The dialog already took the remembered name as its start file, so the field is cleared
        ' here. After a cancel it then holds the current text, or stays empty if the text is
        ' blank.
        Me.UltimoNombreFicheroSeleccionado = String.Empty

        ' Non-blank text wins over the remembered name as the file the dialog opens on.
        If Not String.IsNullOrWhiteSpace(ControlLocalTextBox.ZText) Then
            dialogoFichero.FileName = ControlLocalTextBox.ZText
            Me.UltimoNombreFicheroSeleccionado = ControlLocalTextBox.ZText
        End If

        ' call .ShowDialog before using dialogoFichero.FileName
        Dim resultadoDialogo = dialogoFichero.ShowDialog()

        ' ShowDialog returns a nullable Boolean. Only True matches here; False and Nothing (cancel
        ' or close) leave the text untouched.
        Select Case resultadoDialogo
            Case True
                ' Setting the text raises ZTextChanged before ZBotonShowDialogPulsadoCompleted is
                ' raised.
                ControlLocalTextBox.ZText = dialogoFichero.FileName
                Me.UltimoNombreFicheroSeleccionado = dialogoFichero.FileName
            Case Else
                'En el And ya estará en la variable UltimoNombreFicheroSeleccionado
        End Select

        OnZBotonShowDialogPulsadoCompleted()

        e.Handled = True
    End Sub

    Private Sub MenuEdicionDeleteCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' Clearing raises ZTextChanged before ZBotonBorrarPulsado, except when the box is already
        ' empty and nothing changes.
        ControlLocalTextBox.Clear()

        ' Forgetting the remembered name makes the next dialog open with no file preselected.
        Me.UltimoNombreFicheroSeleccionado = String.Empty

        OnZBotonBorrarPulsado()

        e.Handled = True
    End Sub

#End Region

#End Region

#Region "OTROS METODOS"

    Public Sub ZFromUnaUriVO(pObjVO As UnaUriVO)

        ' Nothing leaves the current text unchanged.
        If pObjVO Is Nothing Then Exit Sub

        ZText = pObjVO.ZUriGenerada

    End Sub

    ''' <summary>
    ''' Convierte el contenido del TextBox a un UnaUriVO para poder hacer comprobaciones, normalmente las hará la vista pero algunas veces la propia dll.
    ''' </summary>
    Public Function ZToUnaUriVO() As UnaUriVO

        ' Blank or whitespace-only text goes through CreateNew instead of Create.
        If String.IsNullOrWhiteSpace(ZText) Then
            Return UnaUriVO.CreateNew
        End If

        Return UnaUriVO.Create(ZText)

    End Function

    ''' <summary>
    ''' Hace una comprobación si el estado de los controles de la pantalla es normal o no (ahora mismo el TextBox).
    ''' </summary>
    Public Function ZIsEmpty() As Boolean

        Return String.IsNullOrWhiteSpace(ZText)

    End Function

    ''' <summary>
    ''' Aqui es el sitio para ajustarse como se ve el error que te devuelve. (es opcional, porque puedes devolver directamente el error en ZSetError)
    ''' </summary>
    Private Sub ButtonError_Click(sender As Object, e As RoutedEventArgs)
        ' The box shows the message passed to ZSetError, or an empty message after ZResetError.
        System.Windows.MessageBox.Show(DescripcionDelError, "ERROR", MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
        e.Handled = True
    End Sub

#End Region

#Region "MANEJO DE ERRORES"

    Private Property DescripcionDelError As String

    ''' <summary>
    ''' Obtiene si existe error(es) en el UC controlado.
    ''' </summary>
    ''' <command>Object.ZHayErrores = value</command>
    Public ReadOnly Property ZHayErrores As Boolean
        Get
            ' Errors are judged only by a non-blank description. A blank message passed to
            ' ZSetError still shows the button but leaves this False.
            Return Not String.IsNullOrWhiteSpace(DescripcionDelError)
        End Get
    End Property

    ''' <summary>
    ''' Pone un control en estado de error (enviado el parametro del mensaje de error enviado). Hay que emplearla por su cuenta, si hay una validación el UserControlWidthControls no es capaz de saber si hay que ponerlo en estado erroneo, no sabe el mensaje de error.
    ''' </summary>
    ''' <param name="mensaje">Mensaje de error detectado</param>
    ''' <command>Object.ZSetError(value)</command>
    Public Sub ZSetError(mensaje As String)

        DescripcionDelError = mensaje

        ButtonError.ToolTip = mensaje
        ButtonError.Visibility = Visibility.Visible
    End Sub

    Public Sub ZResetError()

        DescripcionDelError = String.Empty

        ' The tooltip is reset to a generic text while the button stays collapsed until the next
        ' ZSetError.
        ButtonError.ToolTip = "[Error] El nombre de fichero tiene algún error [Normalmente esta vacío]"
        ButtonError.Visibility = Visibility.Collapsed
    End Sub

    ''' <summary>
    ''' Marking the preview events handled keeps the inner text box from applying its own
    ''' drag-and-drop handling over this control.
    ''' </summary>
    Private Sub EventoPreviewDragOver(ByVal sender As System.Object, ByVal args As System.Windows.DragEventArgs)

        'https://msdn.microsoft.com/en-us/library/windows/desktop/ms648021(v=vs.85).aspx

        'Informamos que hemos tratado el evento
        args.Effects = If(String.IsNullOrWhiteSpace(GetFicheroArrastrado(args)), DragDropEffects.None, DragDropEffects.Copy)
        args.Handled = True
    End Sub

    Private Sub EventoPreviewDragEnter(ByVal sender As System.Object, ByVal args As System.Windows.DragEventArgs)

        'https://msdn.microsoft.com/en-us/library/windows/desktop/ms648021(v=vs.85).aspx
        'https://msdn.microsoft.com/en-us/library/windows/desktop/ms647260(v=vs.85).aspx

        'https://msdn.microsoft.com/en-us/library/ms648699(v=vs.85).aspx
        'https://msdn.microsoft.com/en-us/library/dd793982(v=vs.85).aspx
        'https://msdn.microsoft.com/en-us/library/ms632813(v=vs.85).aspx

        'Si lo que han arrastrado es un text y ese texto puede ser un directorio lo permitimos
        Dim FicheroArrastrado As String = GetFicheroArrastrado(args)
        If String.IsNullOrWhiteSpace(FicheroArrastrado) = False Then
            ' Copy is offered only when the dragged data resolves to an existing file; anything
            ' else shows the no-drop cursor.
            args.Effects = DragDropEffects.Copy
        Else
            args.Effects = DragDropEffects.None
        End If

        'Informamos que hemos tratado el evento
        args.Handled = True
    End Sub

    Private Sub EventoPreviewDrop(ByVal sender As System.Object, ByVal args As System.Windows.DragEventArgs)

        'https://msdn.microsoft.com/en-us/library/windows/desktop/ms648021(v=vs.85).aspx
        'https://msdn.microsoft.com/en-us/library/windows/desktop/ms647260(v=vs.85).aspx

        'https://msdn.microsoft.com/en-us/library/ms648699(v=vs.85).aspx
        'https://msdn.microsoft.com/en-us/library/dd793982(v=vs.85).aspx
        'https://msdn.microsoft.com/en-us/library/ms632813(v=vs.85).aspx

        'En esta van a llegar todos los elementos arrastrados vigilar que no puedan llegar "muchos" elementos arrastrados
        'https://msdn.microsoft.com/en-us/library/system.windows.dataobject(v=vs.110).aspx

        'https://msdn.microsoft.com/en-us/library/windows/desktop/ms646260(v=vs.85).aspx

        'Ponemos el fichero completamente leído en el control
        Dim FicheroArrastrado As String = GetFicheroArrastrado(args)
        If String.IsNullOrWhiteSpace(FicheroArrastrado) = False Then
            ' A drop that doesn't resolve to an existing file leaves the current text as it was.
            ZText = FicheroArrastrado
        End If

        'Informamos que hemos tratado el evento
        args.Handled = True

    End Sub

    ''' <summary>
    ''' Returns the full path of an existing file, or an empty string; drag-enter and drop both
    ''' depend on that contract.
    ''' </summary>
    Private Function GetFicheroArrastrado(ByVal args As System.Windows.DragEventArgs) As String
        Dim Resultado As String = String.Empty

        'Si lo que han arrastrado es un fichero los permitimos
        If args.Data.GetDataPresent(DataFormats.FileDrop, True) Then
            Dim objects = TryCast(args.Data.GetData(DataFormats.FileDrop, True), String())
            ' Only a single dropped file is taken. Two or more leave the result empty, so the text
            ' fallback below is tried.
            If objects.Length = 1 Then
                'Sólo se admite un único fichero arrastrado
                Resultado = objects(0)
            End If
        End If

        ' The text format is read only when the file list gave nothing usable. Either way the
        ' value must still name an existing file to be accepted.
        If String.IsNullOrWhiteSpace(Resultado) AndAlso args.Data.GetDataPresent(DataFormats.Text, True) Then
            'Si lo que han arrastrado es un texto completo (que es un directorio ¿ seguro ?), lo admitimos

            Resultado = TryCast(args.Data.GetData(DataFormats.Text, True), String)
        End If

        'Comprobaciones a los ficheros que llegan aqui
        Dim Resultado2 As String = AuxExtraerNombreFichero(Resultado)

        Return Resultado2
    End Function

    ''' <summary>
    ''' Recibe un texto en cualquier formato y te devuelve un texto completo del fichero al que hacer referencia. (No comapara el contenido no hace ninguna lectura)
    ''' </summary>
    Private Function AuxExtraerNombreFichero(textorecibido As String) As String

        Dim Resultado As String = String.Empty

        If String.IsNullOrWhiteSpace(textorecibido) Then
            Return Resultado
        End If

        ' FileInfo.Exists is False for a directory, so a dropped folder yields an empty result.
        ' FullName resolves relative text against the current directory: "a.txt" with current
        ' directory C:\w gives C:\w\a.txt. Text that is no valid path yields an empty result.
        Try
            Dim FicheroInfo As New FileInfo(textorecibido)
            ' Refresh makes Exists reflect the disk at this moment rather than earlier cached
            ' attributes.
            FicheroInfo.Refresh()
            If FicheroInfo.Exists = True Then
                Resultado = FicheroInfo.FullName
            End If
        Catch ex As ArgumentException
        Catch ex As NotSupportedException
        Catch ex As PathTooLongException
        End Try

        Return Resultado
    End Function

#End Region

#Region "COMPROBACION DE CAMPOS PARA GESTION DE ENTRADA DE FICHEROS"

    Public Function ZValidate() As ValidationResult

        ' When the inner text box doesn't exist yet, this returns a failed result instead of
        ' throwing.
        If ControlLocalTextBox Is Nothing Then Return New System.Windows.Controls.ValidationResult(False, "El control (ControlLocalTextBox) tiene un valor NULL")

        ' A new rule is created and disposed on every call.
        Using rule As New StringConvertToFileInfoValidationRule
            Dim Resultado As ValidationResult = rule.Validate(ControlLocalTextBox.ZText, System.Globalization.CultureInfo.CurrentCulture)

            Return Resultado
        End Using

    End Function

    Public ReadOnly Property ZIsValid As Boolean
        Get
            ' Each read runs the whole validation again; nothing is cached.
            Return ZValidate.IsValid
        End Get
    End Property

#End Region

End Class
