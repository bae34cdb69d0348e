Imports System
Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Input


'''UserControl PARA PODER INCLUIR LA UC DE ETIQUETA Y TEXTO EN PARALELO EN TODA LA 
'''APP. HABRÁ QUE VER DE REVISARLOS PARA INCLUIR NUEVOS CONTROLES DE TEXTO...
'''VALEN PARA PROYECTOS GRANDES...
Public Class UC_Wpf_LabelTextoMultilinea2020

    Public Event TextChanged As TextChangedEventHandler

    Private Sub TextBoxEntraDirectorio_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TextBoxEntraFichero.TextChanged
        ' Forwards the inner TextBox event, so the sender is the TextBox rather than this
        ' control. It also fires for drops and for the Text setter.
        RaiseEvent TextChanged(sender, e)
    End Sub

    '''''CONTROL PARA PODER INSERTAR NUEVOS CONTENT PARA LOS LABEL DE LA APP. VIENEN DE SERIE LOS TEXTOS
    '''ADAPTADOS AL INGLÉS PERO SE PUEDE MODIFICAR EL TEXTO DESDE BASE DE DATOS O DESDE DONDE SE DESEE SI SE CREAN LOS EVENTOS
    '''COMO EN LA CLASE 4 DE PROPIEDADES + BASE DE DATOS.
    Public Property ZLabelContent() As String
        Get
            ' The named elements are Nothing until InitializeComponent has run, so the getter
            ' returns an empty string then.
            If Me.labelDescripcion Is Nothing Then Return String.Empty

            Return CStr(Me.labelDescripcion.Content)
        End Get
        Set
            If Me.labelDescripcion Is Nothing Then Return

            Me.labelDescripcion.Content = Value
        End Set
    End Property


    '''LLAMADAS DESDE APP PARA REFERENCIAR LOS DIFERENTES CAMPOS DE OBJETOS...
    Public Property Text() As String
        Get
            If Me.TextBoxEntraFichero Is Nothing Then Return String.Empty

            Return Me.TextBoxEntraFichero.Text
        End Get
        Set
            Me.TextBoxEntraFichero.Text = Value
        End Set
    End Property

    Public Property ZPermitirModificacionesDelTexto() As Boolean
        Get
            If Me.TextBoxEntraFichero Is Nothing Then Return False

            ' Editable is the inverse of IsReadOnly.
            Return Not Me.TextBoxEntraFichero.IsReadOnly
        End Get
        Set
            If Me.TextBoxEntraFichero Is Nothing Then Return

            Me.TextBoxEntraFichero.IsReadOnly = Not Value
        End Set
    End Property
    '''''EVENTOS MENÚ CONTROLES ''''''
    Private Sub CutCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.TextBoxEntraFichero.Cut()
    End Sub

    Private Sub CutCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = AuxValidacionElTextBoxTieneTexto()
    End Sub

    Private Sub CopyCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.TextBoxEntraFichero.Copy()
    End Sub

    Private Sub CopyCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = AuxValidacionElTextBoxTieneTexto()
    End Sub

    Private Sub Copiar_TodoCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Selecting everything first makes Copy take the whole text. The selection stays in
        ' place afterwards.
        Me.TextBoxEntraFichero.SelectAll()
        Me.TextBoxEntraFichero.Copy()
    End Sub

    Private Sub Copiar_TodoCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = AuxValidacionElTextBoxTieneTexto()
    End Sub

    Private Sub PasteCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.TextBoxEntraFichero.Paste()
    End Sub

    Private Sub PasteCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = Me.TextBoxEntraFichero IsNot Nothing AndAlso Clipboard.ContainsText()
    End Sub

    Private Sub DeleteCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Clear removes the whole text, whatever is selected.
        Me.TextBoxEntraFichero.Clear()
    End Sub

    Private Sub DeleteCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = AuxValidacionElTextBoxTieneTexto()
    End Sub

    Private Sub SelectAllCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.TextBoxEntraFichero.SelectAll()
    End Sub

    Private Sub SelectAllCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = AuxValidacionElTextBoxTieneTexto()
    End Sub

    Private Sub PrintCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Throw New NotImplementedException("Falta el código imprimir")
    End Sub

    Private Sub PrintCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Always False, so the Print menu item stays disabled.
        e.CanExecute = False
    End Sub

    ''' <summary>
    ''' Returns True only when the TextBox exists and holds at least one character. Every menu
    ''' command except Print and Paste is enabled through this check.
    ''' </summary>
    Private Function AuxValidacionElTextBoxTieneTexto() As Boolean

        Dim ReturnValue As Boolean = False

        If Me.TextBoxEntraFichero IsNot Nothing Then
            If Me.TextBoxEntraFichero.Text.Length > 0 Then
                ReturnValue = True
            End If
        End If

        Return ReturnValue

    End Function

    Private Sub EventoPreviewDragOver(sender As Object, args As DragEventArgs)
        ' The effect is chosen again as on enter, and marking the drag as handled keeps the
        ' TextBox's own drag handling from replacing it.
        args.Effects = If(String.IsNullOrWhiteSpace(GetFicheroArrastrado(args)), DragDropEffects.None, DragDropEffects.Copy)
        args.Handled = True
    End Sub

    Private Sub EventoPreviewDragEnter(sender As Object, args As DragEventArgs)

        ' Copy shows the drop cursor only when a file path or text can be read; None shows the
        ' no-drop cursor.
        If Not String.IsNullOrWhiteSpace(GetFicheroArrastrado(args)) Then
            args.Effects = DragDropEffects.Copy
        Else
            args.Effects = DragDropEffects.None
        End If

        args.Handled = True

    End Sub

    Private Sub EventoPreviewDrop(sender As Object, args As DragEventArgs)

        Dim Fichero As String = GetFicheroArrastrado(args)

        ' An empty or whitespace-only drop leaves the current text as it is. Otherwise the
        ' whole text is replaced, not inserted at the caret.
        If Not String.IsNullOrWhiteSpace(Fichero) Then Me.TextBoxEntraFichero.Text = Fichero

        args.Handled = True

    End Sub

    Private Function GetFicheroArrastrado(args As DragEventArgs) As String
        Dim Fichero As String = String.Empty

        '''''VAMOS A COMPROBAR QUE NO HAY ERRORES AL COPIAR DE INTERNET MULTILINEAS SEGUIDAS CON SALTOS DE LINEA...
        If args.Data.GetDataPresent(DataFormats.FileDrop, True) Then
            Dim Ficheros As String() = TryCast(args.Data.GetData(DataFormats.FileDrop, True), String())
            ' Only a single dropped file is taken. With two or more files, Fichero stays empty
            ' and the plain-text fallback below is tried.
            If Ficheros.Length = 1 Then Fichero = Ficheros(0)
        End If

        ' Falls back to dragged text when no single file path was found.
        If String.IsNullOrWhiteSpace(Fichero) Then
            If args.Data.GetDataPresent(DataFormats.Text, True) Then Fichero = TryCast(args.Data.GetData(DataFormats.Text, True), String)
        End If

        Return Fichero
    End Function

End Class
