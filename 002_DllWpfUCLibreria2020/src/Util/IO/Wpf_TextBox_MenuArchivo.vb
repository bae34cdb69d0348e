' Connects a WPF TextBox to file-menu actions: new, open, insert a file at the caret, save, save
' as, SOAP load and save, print and e-mail. The class inherits a file-name holder and keeps a
' saver and a loader pointed at the same FileInfo; a name change raised by either one is copied
' back through the overloaded NombreFicheroFileInfo. An unsaved flag is set by text edits and
' cleared after new, open and successful saves. The public TextChanged event is raised after each
' of these changes so the UI can refresh titles or menus.
Imports Dll_Wpf_UC_Libreria_2020.Util

Imports System.Windows.Controls
Imports System.Windows
Imports System.IO

Namespace Util.IO


Public Class Wpf_TextBox_MenuArchivo
    Inherits NomFic.NombreDeFichero2020

#Region "Para poder generar eventos cuando el contenido del textBox ref ha cambiado"
    'https://docs.microsoft.com/es-es/visualstudio/ide/reference/extends-option?view=vs-2019
    Public Event TextChanged As EventHandler(Of EventArgs)
    ''' <summary>
    ''' Forwards a TextBox event to subscribers and marks it handled so the routed event stops
    ''' there.
    ''' </summary>
    Protected Sub OnTextChanged(sender As Object, e As TextChangedEventArgs)
        RaiseEvent TextChanged(sender, e)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Version used internally after menu actions, with this object as sender and empty event data.
    ''' </summary>
    Protected Sub OnTextChanged()
        RaiseEvent TextChanged(Me, New EventArgs)
    End Sub

#End Region

#Region "Instancias"
    Private WithEvents CampoReferenciaTextBox As TextBox
    ''' <summary>
    ''' Any edit marks the text unsaved unless the box ends up empty. Programmatic Text changes in
    ''' this class also run this handler, which is why the menu methods reset the flag after
    ''' assigning Text.
    ''' </summary>
    Private Sub CampoReferenciaTextBox_TextChanged(sender As Object, e As TextChangedEventArgs) Handles CampoReferenciaTextBox.TextChanged
        campoPendienteDeGrabar = True
        If Not CampoReferenciaTextBox Is Nothing Then
            If CampoReferenciaTextBox.Text.Length = 0 Then
                campoPendienteDeGrabar = False
            End If
        End If

        'dispara el envento publico de  RaiseEvent TextChanged(Me, New EventArgs)
        OnTextChanged()

    End Sub

    ''' <summary>
    ''' The setter copies the name into the base class, the saver and the loader, so all three stay
    ''' in step.
    ''' </summary>
    Public Overloads Property NombreFicheroFileInfo As FileInfo
        Set(value As FileInfo)
            MyBase.NombreFicheroFileInfo = value
            ObjGrabador.NombreFicheroFileInfo = value
            ObjLector.NombreFicheroFileInfo = value
        End Set
        Get
            Return MyBase.NombreFicheroFileInfo
        End Get
    End Property

    ''' <summary>
    ''' When the saver changes its file name, the new name is copied into this object and the
    ''' loader.
    ''' </summary>
    Private Sub ObjGrabador_NombreFicheroChanged(sender As Object, e As EventArgs) Handles ObjGrabador.NombreFicheroChanged
        Me.NombreFicheroFileInfo = Me.ObjGrabador.NombreFicheroFileInfo
    End Sub

    ''' <summary>
    ''' When the loader changes its file name, the new name is copied into this object and the
    ''' saver.
    ''' </summary>
    Private Sub ObjLector_NombreFicheroChanged(sender As Object, e As EventArgs) Handles ObjLector.NombreFicheroChanged
        Me.NombreFicheroFileInfo = Me.ObjLector.NombreFicheroFileInfo
    End Sub

    ''' <summary>
    ''' Both helpers are created by field initializers, before the constructor body runs, so the
    ''' property setter can use them at any time.
    ''' </summary>
    Private WithEvents ObjGrabador As FileSaveTxtCqs2021 = FileSaveTxtCqs2021.CreateNew
    Private WithEvents ObjLector As FileLoadTxtCqs2021 = FileLoadTxtCqs2021.CreateNew

#End Region


#Region "Para poder distinguir los ficheros que siu esram en pantalla pero no se han grabado en el disco"
    Private campoPendienteDeGrabar As Boolean
    ''' <summary>
    ''' The base class's name at construction time; FileNew restores it.
    ''' </summary>
    Private ReadOnly nombreFicheroInicial As FileInfo
    Public ReadOnly Property PendienteDeGrabar As Boolean
        Get
            Return campoPendienteDeGrabar
        End Get
    End Property

#End Region


#Region "Contructor"
    ''' <summary>
    ''' Assigning the WithEvents field attaches the TextChanged handler to the given TextBox.
    ''' </summary>
    Public Sub New(paramReferenciaTextBox As TextBox)
        Me.CampoReferenciaTextBox = paramReferenciaTextBox
        nombreFicheroInicial = MyBase.NombreFicheroFileInfo

    End Sub

#End Region

#Region "Métodos públicos que corresponden 1*1 a las opciones de menú"


    ''' <summary>
    ''' Clear runs the edit handler, so the unsaved flag is reset afterwards and subscribers are
    ''' notified once more.
    ''' </summary>
    Public Sub FileNew()
        Me.CampoReferenciaTextBox.Clear()
        Me.NombreFicheroFileInfo = nombreFicheroInicial
        campoPendienteDeGrabar = False
        OnTextChanged()
    End Sub


    ''' <summary>
    ''' Reads a chosen file and inserts its text at the current selection, then restores the
    ''' previous name so a later save still targets the original file.
    ''' </summary>
    Public Sub FileInsertarFichero()

        Using DialogoObtenerNombreFile = New Util.NomFic.NombreDeFicheroOpenFileDialog2021()

            DialogoObtenerNombreFile.FullName = Me.ObjLector.NombreCompletoFicheroString
            If DialogoObtenerNombreFile.ShowDialog() = True Then

                Dim nombreAnterior As FileInfo = Me.NombreFicheroFileInfo
                ' The chosen file name is used only while reading; it is replaced again further
                ' down.
                Me.FullName = DialogoObtenerNombreFile.FullName
                Me.ObjLector.NombreCompletoFicheroString = DialogoObtenerNombreFile.FullName
                Me.ObjLector.ExecuteTrabajo()


                ' The file text replaces the current selection and the caret moves to the end of
                ' the inserted text.
                Me.CampoReferenciaTextBox.SelectedText = Me.ObjLector.TextoLeidoDelDisco
                Me.CampoReferenciaTextBox.CaretIndex = Me.CampoReferenciaTextBox.SelectionStart + (Me.CampoReferenciaTextBox.SelectedText.Length)
                Me.CampoReferenciaTextBox.SelectedText = String.Empty

                ' Restoring the name keeps the inserted file's name from becoming the document's
                ' name.
                Me.NombreFicheroFileInfo = nombreAnterior

                ' The merged text is not on disk yet, so it stays marked as unsaved unless the
                ' box is empty.
                campoPendienteDeGrabar = (Me.CampoReferenciaTextBox.Text.Length > 0)

                'dispara el envento publico de  RaiseEvent TextChanged(Me, New EventArgs)
                OnTextChanged()

            End If
        End Using

    End Sub


    ''' <summary>
    ''' Replaces the whole text with the chosen file's contents and adopts that file's name.
    ''' </summary>
    Public Sub FileOpen()

        Using DialogoObtenerNombreFile = New Util.NomFic.NombreDeFicheroOpenFileDialog2021()

            DialogoObtenerNombreFile.FullName = Me.ObjLector.NombreCompletoFicheroString
            If DialogoObtenerNombreFile.ShowDialog() = True Then

                Me.FullName = DialogoObtenerNombreFile.FullName
                Me.ObjLector.NombreCompletoFicheroString = DialogoObtenerNombreFile.FullName
                Me.ObjLector.ExecuteTrabajo()


                ' Assigning Text runs the edit handler and marks the text unsaved, so the flag is
                ' cleared below.
                Me.CampoReferenciaTextBox.Text = Me.ObjLector.TextoLeidoDelDisco

                Me.NombreFicheroFileInfo = Me.ObjLector.NombreFicheroFileInfo

                campoPendienteDeGrabar = False

                'dispara el envento publico de  RaiseEvent TextChanged(Me, New EventArgs)
                OnTextChanged()

            End If
        End Using
    End Sub

    ''' <summary>
    ''' Writes the text to the current file; when the inherited IsEmpty reports true, a save dialog
    ''' asks for a name first, and cancelling leaves the flag unchanged.
    ''' </summary>
    Public Sub FileSave()

        ObjGrabador.TextoQueSeGrabaEnDisco = Me.CampoReferenciaTextBox.Text
        ObjGrabador.NombreFicheroFileInfo = Me.NombreFicheroFileInfo

        If Me.IsEmpty Then
            Using NomFic = New Util.NomFic.NombreDeFicheroSaveFileDialog2021()

                If NomFic.ShowDialog() = True Then

                    Me.FullName = NomFic.FullName
                    ObjGrabador.NombreCompletoFicheroString = NomFic.FullName
                    ObjGrabador.ExecuteTrabajo()

                    campoPendienteDeGrabar = False

                    'dispara el envento publico de  RaiseEvent TextChanged(Me, New EventArgs)
                    OnTextChanged()
                End If
            End Using
        Else
            ObjGrabador.ExecuteTrabajo()

            campoPendienteDeGrabar = False

            'dispara el envento publico de  RaiseEvent TextChanged(Me, New EventArgs)
            OnTextChanged()

        End If

    End Sub


    ''' <summary>
    ''' Always asks for a file name, with the dialog pre-filled with the saver's current name; the
    ''' flag is cleared only if the user confirms.
    ''' </summary>
    Public Sub FileSaveAs()

        ObjGrabador.TextoQueSeGrabaEnDisco = Me.CampoReferenciaTextBox.Text
        ObjGrabador.NombreFicheroFileInfo = Me.NombreFicheroFileInfo

        Using NomFic = New Util.NomFic.NombreDeFicheroSaveFileDialog2021()
            NomFic.FullName = ObjGrabador.NombreCompletoFicheroString


            If NomFic.ShowDialog() = True Then

                Me.FullName = NomFic.FullName
                ObjGrabador.NombreCompletoFicheroString = NomFic.FullName
                ObjGrabador.ExecuteTrabajo()
                campoPendienteDeGrabar = False
                OnTextChanged()
            End If
        End Using

    End Sub


    ''' <summary>
    ''' Passes the current text to the SOAP loader and shows its result; on any failure an error
    ''' report replaces the box contents, which marks the text unsaved.
    ''' </summary>
    Public Sub FileLoadAsSoap()

        Try

            Using GestorDeserializa = New IO.Soap.DialogDeserializaSoapCqs
                GestorDeserializa.ObjetoQueSeDeserializa = Me.CampoReferenciaTextBox.Text
                GestorDeserializa.ExecuteTrabajo()
                Me.CampoReferenciaTextBox.Text = GestorDeserializa.ObjetoQueSeDeserializa
            End Using

        Catch ex As Exception
            Using strWriter = New System.IO.StringWriter
                strWriter.WriteLine("Error en el proceso de lectura de un fichero en formato SOAP")
                strWriter.WriteLine("Mensaje del sistema")
                strWriter.WriteLine(ex.Message)
                strWriter.WriteLine("/Eof")
                strWriter.Flush()
                Me.CampoReferenciaTextBox.Text = strWriter.ToString
            End Using

        End Try

    End Sub

    ''' <summary>
    ''' Serializes the current text through the SOAP saver; the unsaved flag and the file name stay
    ''' as they were.
    ''' </summary>
    Public Sub FileSaveAsSoap()
        Using GestorSerializa = New IO.Soap.DialogSerializaSoapCqs
            GestorSerializa.ObjetoQueSeSerializa = Me.CampoReferenciaTextBox.Text
            GestorSerializa.ExecuteTrabajo()
        End Using
    End Sub

    ''' <summary>
    ''' Blank text makes the printer only beep, without showing a print dialog.
    ''' </summary>
    Public Sub FilePrint()
        Using ElImpresor = Printer.Wpf_ImpresionFlowDocument.CreateNew
            ElImpresor.TextoParaImprimir = Me.CampoReferenciaTextBox.Text 'este es el contenido del textbox de la interfaz 
            ElImpresor.PrintDialog()
        End Using

    End Sub

    ''' <summary>
    ''' Hands the current text to the mail helper, which is disposed as soon as the send call
    ''' returns.
    ''' </summary>
    Public Sub FileSendEmail()

        Using SendMail = Lanzar.WpfSendCorreo.CreateNew
            SendMail.TextoQueSeEnviaPorCorreo = Me.CampoReferenciaTextBox.Text
            SendMail.SendMensajeCorreoEToGestorCorreos()
        End Using
    End Sub

#End Region
End Class

End Namespace
