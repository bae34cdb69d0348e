Imports Dll_Wpf_UC_Libreria_2020.Util.UtilConverter
Imports Dll_Wpf_UC_Libreria_2020.Util.Command
Imports System.Windows

Namespace Util.Lanzar

Public NotInheritable Class WpfSendCorreo
    Implements IDisposable
#Region "Propiedades"

    ''' <summary>
    ''' Texto que será enviado, sin más miramiento
    ''' </summary>
    Public Property TextoQueSeEnviaPorCorreo As String = String.Empty
#End Region

#Region "Constructores"

    ''' <summary>
    ''' Constructor vacio
    ''' </summary>
    Protected Sub New()
    End Sub

    ''' <summary>
    ''' The parameterless constructor is Protected, so this is the way to get an empty instance from
    ''' outside the class.
    ''' </summary>
    Public Shared Function CreateNew() As WpfSendCorreo
        Return New WpfSendCorreo
    End Function

    Public Shared Function Create(paramTextoQueSeEnviaPorCorreo As String) As WpfSendCorreo
        Return New WpfSendCorreo() With {
        .TextoQueSeEnviaPorCorreo = paramTextoQueSeEnviaPorCorreo
        }
    End Function

    ''' <summary>
    ''' Constructor con parámetros
    ''' </summary>
    Public Sub New(ByVal paramTextoQueSeEnviaPorCorreo As String)
        'Esto lo dejamos para que quede documentado.
        Me.TextoQueSeEnviaPorCorreo = String.Empty

        'Recibimos el objeto que nos pasan
        Me.TextoQueSeEnviaPorCorreo = paramTextoQueSeEnviaPorCorreo

    End Sub
#End Region

#Region "Métodos Sub"

    ''' <summary>
    ''' Envía un correo electrónico
    ''' </summary>
    Public Sub SendMensajeCorreoEToGestorCorreos()
        Try
            ' Empty, whitespace-only or Nothing text opens nothing. After Dispose the text is
            ' Nothing, so a later call returns here.
            If String.IsNullOrWhiteSpace(Me.TextoQueSeEnviaPorCorreo) Then
                Return
            End If

            Dim auxDireccionCorreoElectronico As String = "mailto:falta@falta.falta"
            ' Local time, zero-padded to yyyy/MM/dd HH:mm:ss. Date.Now is read once, so every part
            ' comes from the same instant.
            Dim auxAhora As Date = Date.Now
            Dim auxTextoDelAsunto As String = $"Texto enviado a las: {auxAhora.Year,4:0000}/{auxAhora.Month,2:00}/{auxAhora.Day,2:00} {auxAhora.Hour,2:00}:{auxAhora.Minute,2:00}:{auxAhora.Second,2:00} "
            Dim auxTextoDelCuerpoMensaje As String = Me.TextoQueSeEnviaPorCorreo
            ' The body is percent-encoded before it goes into the URL.
            auxTextoDelCuerpoMensaje = Uri.EscapeDataString(auxTextoDelCuerpoMensaje)

            Dim auxUrlCompleta As String = String.Empty
            ' Subject and body go into the query percent-encoded, so an ampersand or question mark
            ' in the text stays part of its value.
            auxUrlCompleta = String.Format("{0}?subject={1}&body={2}", auxDireccionCorreoElectronico, Uri.EscapeDataString(auxTextoDelAsunto), auxTextoDelCuerpoMensaje)

            Using auxClaseLanzarCorrero As New InternetProcessStartUrlCommnad()
                auxClaseLanzarCorrero.Execute(auxUrlCompleta)
            End Using


        Catch ex As Exception
            ' Any failure, including one from the launcher, ends here. It is shown in a message
            ' box with ex.Message as the text and this title, and is not rethrown, so callers
            ' never see it.
            Dim auxTexto_Za_Mostrar_El_Texto As String = "Error al enviar un correo electrónico"
            Dim auxTexto_Z As String = ex.Message
            Dim auxBotonMensajeError As MessageBoxButton = MessageBoxButton.OK
            Dim auxIconoMensajeError As MessageBoxImage = MessageBoxImage.Asterisk
            Dim auxBotonPorDefectoMensajeError As MessageBoxResult = _
                MessageBoxResult.OK
            Dim auxOpcionesMensajeError As MessageBoxOptions = MessageBoxOptions.None

            Dim auxRespuestaMensaje = MessageBox.Show(auxTexto_Z,
                                                       auxTexto_Za_Mostrar_El_Texto,
                                                       auxBotonMensajeError,
                                                       auxIconoMensajeError,
                                                       auxBotonPorDefectoMensajeError,
                                                       auxOpcionesMensajeError)
        Finally

        End Try
        '
    End Sub
#End Region

#Region "Destructores y sus funciones"
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property


    Private campoDisposedValue As Boolean

    ' Para detectar llamadas redundantes
    Protected Sub Dispose(paramQuienMeLLama As Boolean)
        ' Runs once; later calls do nothing.
        If Not campoDisposedValue Then
            ' Libera todos los recursos administrados existentes cuando se llama a Dispose.
            ' Recibe el valor paraQuienMeLLama en true de un llamado a Dispose(), 
            ' o false de un llamado desde el finalizador. Sólo libera los recursos no adm.
            campoDisposedValue = True


            ' Si paramQuienMeLLama es True, se han liberado los mismos recursos que en el finalizador.
            If paramQuienMeLLama Then
            End If

            ' Aquí Libera los recursos que ha creado la clase.
            Me.TextoQueSeEnviaPorCorreo = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Método Destructor que también libera memoria
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código.  Ponga el código de limpieza en Dispose(paramQuienMeLLama As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

End Namespace
