' A WPF user control for editing one author's details: name, company, personal web address, email,
' comments and author type. It moves them to and from an UnAutorVO value object. ZToVO builds a
' new VO from the fields and ZFromVO writes a VO back into them. Saving, copying to the clipboard,
' opening from a file and pasting all go through these two methods. Handlers for the New, Open,
' Save, Copy, Paste and Help commands each mark the event handled. Save and Copy are enabled only
' while the name field has text.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Dll_Wpf_UC_Libreria_2020.LayerModelo

''' <summary>
''' Representa a un autor de un libro. O a un coautor.
''' </summary>
Public Class Uc_Wpf_UnAutor
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Header texts for the group box, chosen by ZTipoDeAutor; TEXTO_NONE also covers any value
    ''' outside the four named cases.
    ''' </summary>
    Private Const TEXTO_NONE As String = "DatosPersonales"
    Private Const TEXTO_AUTOR As String = "Autor del documento"
    Private Const TEXTO_PUBLICADOR As String = "Publicador del documento"
    Private Const TEXTO_CONTRIBUTOR As String = "Ha contribuido en el documento"

    ''' <summary>
    ''' Backing field for ZTipoDeAutor, starting as Autor.
    ''' </summary>
    Private m_TipoDeAutor As EnumTipoAutor = EnumTipoAutor.Autor

    Sub New()

        ' Llamada necesaria para diseñador.
        InitializeComponent()

        ' Must run after InitializeComponent, because it fills ComboTipoDeAutor, which only exists
        ' once the XAML has been loaded.
        InicializarElComponente()

    End Sub

    Private Sub InicializarElComponente()

        ComboTipoDeAutor.Items.Clear()

        ' The combo items are the enum member names as strings, so the selection handler can turn
        ' the selected text back into the enum with Enum.Parse.
        Dim oList As Array = System.Enum.GetNames(GetType(EnumTipoAutor))
        For Each x As String In oList
            ComboTipoDeAutor.Items.Add(x)
        Next

        ComboTipoDeAutor.SelectedIndex = 0

        ' A non-editable combo keeps SelectedItem to one of the added enum names, which the
        ' Enum.Parse call in the selection handler depends on.
        ComboTipoDeAutor.IsEditable = False

    End Sub

#Region "Botones de comandos"

    Private Sub NewCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ' New empties the text fields and resets both address boxes, but leaves the author type
        ' unchanged.
        Reset()

        e.Handled = True

    End Sub

    Private Sub NewCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        e.CanExecute = True
        e.Handled = True

    End Sub

    '------------------------------------------------------

    Private Sub OpenCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        Using oAutor As UnAutorVO = UnAutorVO.CreateNew
            Try
                ' Loading fills a fresh VO, and its data is copied into the fields only when
                ' loading does not throw. The Using block disposes the VO on both paths.
                oAutor.XMLOpenFileDialog
            Catch ex As Exception
                ' A file that cannot be read, such as malformed XML, leaves the fields as they were.
                MessageBox.Show(ex.Message, "Abrir", MessageBoxButton.OK, MessageBoxImage.Error)
                e.Handled = True
                Return
            End Try
            ' ZFromVO also ignores an empty VO, so the fields then stay unchanged.
            ZFromVO(oAutor)
        End Using

        e.Handled = True

    End Sub

    Private Sub OpenCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        e.CanExecute = True
        e.Handled = True

    End Sub

    '------------------------------------------------------

    Private Sub SaveCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ' ZToVO hands back a new VO that this handler owns, so it is disposed once the save dialog
        ' returns.
        Dim oVO As UnAutorVO = Me.ZToVO
        oVO.XMLSaveFileDialog
        oVO.Dispose
        e.Handled = True

    End Sub

    Private Sub SaveCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        ' Save is enabled only when TieneDatos finds a non-empty name.
        e.CanExecute = TieneDatos()
        e.Handled = True

    End Sub

    '------------------------------------------------------

    Private Sub CopyCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        AccionBoton_Copiar()
        e.Handled = True

    End Sub

    Private Sub CopyCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        ' Copy follows the same name rule as Save, while Paste is always enabled and simply does
        ' nothing when the clipboard has no matching data.
        e.CanExecute = TieneDatos()
        e.Handled = True

    End Sub

    '------------------------------------------------------

    Private Sub PasteCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        AccionBoton_Pegar()
        e.Handled = True

    End Sub

    Private Sub PasteCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        e.CanExecute = True
        e.Handled = True

    End Sub

    '------------------------------------------------------

    Private Sub HelpCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        Dim oDialogo As New Uc_Wpf_Autor_WinAyudaDialog

        oDialogo.ShowDialog()
        oDialogo.Close()

        e.Handled = True

    End Sub

    Private Sub HelpCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        e.CanExecute = True
        e.Handled = True

    End Sub

#End Region

    Private Function TieneDatos() As Boolean

        ' Returns False when TextBoxNombre has not been created yet, which guards against
        ' CanExecute being queried before the XAML fields exist.
        If Me.TextBoxNombre Is Nothing Then Return False

        ' Only the name counts, so a record with company and comments but no name still disables
        ' Save and Copy.
        If Me.TextBoxNombre.ZText.Length = 0 Then Return False

        Return True

    End Function

    Private Sub Reset()

        Me.TextBoxNombre.ZText = String.Empty
        Me.TextBoxCompanyia.ZText = String.Empty
        Me.TextBoxWebPersonal.ZReset()
        Me.TextBoxCorreoE.ZReset()
        Me.TextBoxComentarios.ZText = String.Empty

    End Sub

    ''' <summary>
    ''' Setting the type updates the field, the header text and the combo selection together; any
    ''' value outside the four handled cases falls back to the None header and combo value.
    ''' </summary>
    Public Property ZTipoDeAutor() As Dll_Wpf_UC_Libreria_2020.LayerModelo.EnumTipoAutor
        Get
            Return m_TipoDeAutor
        End Get
        Set(value As Dll_Wpf_UC_Libreria_2020.LayerModelo.EnumTipoAutor)

            m_TipoDeAutor = value

            Select Case value

                Case EnumTipoAutor.None
                    Me.GroupBoxDatosPersonales.Header = TEXTO_NONE
                    Me.ComboTipoDeAutor.ZValorEnumeracion = EnumTipoAutor.None

                Case EnumTipoAutor.Autor
                    Me.GroupBoxDatosPersonales.Header = TEXTO_AUTOR
                    Me.ComboTipoDeAutor.ZValorEnumeracion = EnumTipoAutor.Autor

                Case EnumTipoAutor.Publicador
                    Me.GroupBoxDatosPersonales.Header = TEXTO_PUBLICADOR
                    Me.ComboTipoDeAutor.ZValorEnumeracion = EnumTipoAutor.Publicador

                Case EnumTipoAutor.Colaborador
                    Me.GroupBoxDatosPersonales.Header = TEXTO_CONTRIBUTOR
                    Me.ComboTipoDeAutor.ZValorEnumeracion = EnumTipoAutor.Colaborador

                Case Else
                    Me.GroupBoxDatosPersonales.Header = TEXTO_NONE
                    Me.ComboTipoDeAutor.ZValorEnumeracion = EnumTipoAutor.None

            End Select

        End Set
    End Property

    '------------------------------------------------------

    Private Sub ComboTipoDeAutor_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)

        If Me.ComboTipoDeAutor Is Nothing Then Exit Sub
        ' The implicit conversion works because every item is a String added from the enum names.
        Dim sTextoCombo As String = Me.ComboTipoDeAutor.SelectedItem
        If sTextoCombo Is Nothing Then Exit Sub

        Dim oTipoDeAutor As EnumTipoAutor = Nothing
        ' For example, picking "Publicador" parses to EnumTipoAutor.Publicador, and the property
        ' then sets the header to TEXTO_PUBLICADOR.
        oTipoDeAutor = System.Enum.Parse(oTipoDeAutor.GetType(), sTextoCombo)

        Me.ZTipoDeAutor = oTipoDeAutor

    End Sub

    ''' <summary>
    ''' Only a missing name makes the result invalid. An empty company or comments, or an address
    ''' box whose IsValid is False, adds an "[Aviso]" line to the message without changing validity.
    ''' For example, a filled name with every other field empty gives a valid result carrying four
    ''' warning lines.
    ''' </summary>
    Friend Function Validate() As ValidationResult

        Using sWriter = New StringWriter()

            Dim sMessage As String = String.Empty
            Dim bValido As Boolean = True

            If Me.TextBoxNombre.ZText.Length = 0 Then

                sWriter.WriteLine("[Error] Falta el nombre ")
                bValido = False

            End If

            If Me.TextBoxCompanyia.ZText.Length = 0 Then

                sWriter.WriteLine("[Aviso] Falta la compañía ")

            End If

            If Me.TextBoxWebPersonal.IsValid = False Then

                sWriter.WriteLine("[Aviso] Falta la Web personal ")

            End If

            If Me.TextBoxCorreoE.IsValid = False Then

                sWriter.WriteLine("[Aviso] Falta el correo electrónico ")

            End If

            If Me.TextBoxComentarios.ZText.Length = 0 Then

                sWriter.WriteLine("[Aviso] Faltan los comentarios ")

            End If

            sWriter.Flush()
            ' The message holds one line per problem, each ending in a newline, and is empty when
            ' nothing is missing.
            sMessage = sWriter.ToString

            Return New ValidationResult(bValido, sMessage)

        End Using

    End Function

    Public ReadOnly Property IsValid() As Boolean
        Get
            ' Runs the whole Validate on each read, so it reflects the current fields and ignores
            ' the warnings.
            Return Validate.IsValid
        End Get
    End Property

    Protected Sub AccionBoton_Copiar()

        ' GetDataFormat looks up or registers the named format; Paste uses the same name, so the
        ' two strings must stay identical.
        Dim oFormato As DataFormat = DataFormats.GetDataFormat("UnAutorVO")

        Dim oVO As UnAutorVO = Me.ZToVO
        ' An empty VO is not put on the clipboard, so whatever was copied before stays available;
        ' the VO is disposed either way.
        If oVO.IsEmpty = False Then
            Dim oData As DataObject = New DataObject(oFormato.Name, oVO)
            Clipboard.SetDataObject(oData)
        End If
        oVO.Dispose()

    End Sub

    Protected Sub AccionBoton_Pegar()

        Dim oFormato As System.Windows.DataFormat = DataFormats.GetDataFormat("UnAutorVO")

        ' Only data stored under this format name is read, and anything else on the clipboard is
        ' ignored.
        If Clipboard.ContainsData(oFormato.Name) = True Then
            Dim oData As Object = Clipboard.GetData(oFormato.Name)
            Dim oVO As UnAutorVO = oData
            Me.ZFromVO(oVO)
        End If

    End Sub

    ''' <summary>
    ''' Address boxes receive their generated URI as Text plus their three settings, in the same
    ''' pairing that ZToVO reads back. The type goes to the combo rather than to ZTipoDeAutor.
    ''' </summary>
    Public Sub ZFromVO(pObjVO As Dll_Wpf_UC_Libreria_2020.LayerModelo.UnAutorVO)

        If pObjVO Is Nothing Then Exit Sub
        If pObjVO.IsEmpty = True Then Exit Sub

        Me.TextBoxNombre.ZText = pObjVO.Nombre
        Me.TextBoxCompanyia.ZText = pObjVO.Companyia
        Me.TextBoxWebPersonal.Text = pObjVO.WebPersonal.ZUriGenerada
        Me.TextBoxWebPersonal.ZDireccionllegada = pObjVO.WebPersonal.ZDireccionLlegada
        Me.TextBoxWebPersonal.ZDireccionSalida = pObjVO.WebPersonal.ZDireccionSalida
        Me.TextBoxWebPersonal.ZTipoDireccionQueSeGenera = pObjVO.WebPersonal.ZTipoDireccionQueSeGenera

        Me.TextBoxCorreoE.Text = pObjVO.CorreoE.ZUriGenerada
        Me.TextBoxCorreoE.ZDireccionllegada = pObjVO.CorreoE.ZDireccionLlegada
        Me.TextBoxCorreoE.ZDireccionSalida = pObjVO.CorreoE.ZDireccionSalida
        Me.TextBoxCorreoE.ZTipoDireccionQueSeGenera = pObjVO.CorreoE.ZTipoDireccionQueSeGenera

        Me.TextBoxComentarios.ZText = pObjVO.Comentarios
        Me.ComboTipoDeAutor.ZValorEnumeracion = pObjVO.TipoDeAutor

    End Sub

    Public Function ZToVO() As Dll_Wpf_UC_Libreria_2020.LayerModelo.UnAutorVO

        ' Each call returns a new VO, which the Save and Copy handlers dispose after use.
        Dim oVO As UnAutorVO = UnAutorVO.CreateNew

        oVO.Nombre = Me.TextBoxNombre.ZText
        oVO.Companyia = Me.TextBoxCompanyia.ZText

        oVO.WebPersonal.ZUriGenerada = Me.TextBoxWebPersonal.Text
        oVO.WebPersonal.ZDireccionLlegada = Me.TextBoxWebPersonal.ZDireccionllegada
        oVO.WebPersonal.ZDireccionSalida = Me.TextBoxWebPersonal.ZDireccionSalida
        oVO.WebPersonal.ZTipoDireccionQueSeGenera = Me.TextBoxWebPersonal.ZTipoDireccionQueSeGenera

        oVO.CorreoE.ZUriGenerada = Me.TextBoxCorreoE.Text
        oVO.CorreoE.ZDireccionLlegada = Me.TextBoxCorreoE.ZDireccionllegada
        oVO.CorreoE.ZDireccionSalida = Me.TextBoxCorreoE.ZDireccionSalida
        oVO.CorreoE.ZTipoDireccionQueSeGenera = Me.TextBoxCorreoE.ZTipoDireccionQueSeGenera

        oVO.Comentarios = Me.TextBoxComentarios.ZText
        ' The type is read from the combo, not from m_TipoDeAutor, so the saved value is whatever
        ' the combo currently shows.
        oVO.TipoDeAutor = Me.ComboTipoDeAutor.ZValorEnumeracion

        Return oVO

    End Function
End Class
